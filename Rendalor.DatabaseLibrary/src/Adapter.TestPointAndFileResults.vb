' Builds SQL queries that fetch a product's test point results, measurement files and test
' results, runs them through QueryDB, and turns stored measurement files into DataTable rows. Each
' query method inserts numeric IDs into the SQL as they are and doubles single quotes in string
' arguments, then reports progress with SendUpdate. The two file methods read rows that carry a
' MeasurementFile column and turn it into text with ConvertMeasurementFileToString. They split
' that text into lines on carriage returns and into fields on commas, and add one output row for
' each line whose first two fields are numeric. Those methods add their own columns to the table
' they are given, so it must not already contain columns with those names.
Partial Public Class Adapter

#Region "GetProductTestPointResults"
    ''' <summary>
    ''' Builds one query that returns every current test point result for the product at the given
    ''' station, together with its specification, its optional uncertainty attributes and its
    ''' optional extension columns, ordered by measurement and test point. It returns False only
    ''' when the serial number lookup fails; otherwise it returns QueryDB's result.
    ''' </summary>
    Public Function GetProductTestPointResultsServiceWithExtension(ByRef table As DataTable, ByVal productID As Long, ByVal station As StationType, _
                                                        Optional ByVal fields As String = "TestPoints.*, Specifications.*, TestPointResults.*, Uncertainty.TestValue As Uncertainty, UncertaintyUnit.TestValue As UncertaintyUnit", _
                                                        Optional ByVal isReportedOnly As Boolean = False) As Boolean


        Dim sqlCmd As String
        ' An empty field list falls back to "*", which already includes the extension tables. Any
        ' explicit list gets the two extension wildcards added, so callers never need to name
        ' them. A value such as " * " trims to "*" and is left unchanged.
        If String.IsNullOrEmpty(fields) = True Then fields = "*"
        If Not fields.Trim.Equals("*") Then
            fields = fields & ", TestPointSetExtension.*, TestPointsExtension.*"
        End If
        Dim SerialNumber As String = String.Empty
        Dim table_SerialNumber As New DataTable
        ' Reads the product's serial number and passes it through GetExtSNFilterCriteria. The
        ' result later becomes the final WHERE condition through DBExtSNFilterCriteria. If this
        ' lookup query fails, the method stops before running the main query.
        If QueryDB(table_SerialNumber, "select SerialNumber from Products where productID = " & productID, True) Then
            SerialNumber = GetExtSNFilterCriteria(table_SerialNumber.Rows(0).Item(0))
        Else
            Return False
        End If

        ' The joins are nested in parentheses, one pair per join, as Access-style SQL requires.
        ' The Uncertainty and UncertaintyUnit subqueries keep only TestAttributes rows for this
        ' product's model and are left-joined, so tests without those attributes still appear with
        ' nulls. The station name forms a column name, so a station whose ToString is "Final"
        ' filters on FinalTest. A Strength equal to TestPointSequence attaches a point-specific
        ' uncertainty, while a null Strength applies to every point.
        sqlCmd = "SELECT " & fields & " FROM (((((((((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
                        "INNER JOIN Products ON Measurements.ProductID = Products.ProductID) " & vbCrLf & _
                        "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
                        "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" & vbCrLf & _
                        "INNER JOIN ModelSpecsFilter on ModelSpecsFilter.FilterID = ModelSpecsJoin.filterid)" & vbCrLf & _
                        " INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
                        " INNER JOIN TestPoints ON TestPoints.TestPointID = TestPointResults.TestPointID) " & vbCrLf & _
                        " LEFT JOIN  TestPointSet ON Specifications.TestID = TestPointSet.TestID ) " & vbCrLf & _
                        "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
                        "WHERE TestAttributes.TestKey = 'Uncertainty' AND Products.ProductID = " & productID & ") AS Uncertainty ON Tests.TestID = Uncertainty.TestID )" & vbCrLf & _
                        "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
                        "WHERE TestAttributes.TestKey = 'UncertaintyUnit' AND Products.ProductID = " & productID & ") AS UncertaintyUnit ON Tests.TestID = UncertaintyUnit.TestID " & vbCrLf &
                        ") LEFT JOIN TestPointSetExtension on TestPointSetExtension.SetID = TestPointSet.SetID " & vbCrLf &
                        ") LEFT JOIN TestPointsExtension on TestPointsExtension.TestPointID=TestPoints.TestPointID " & vbCrLf &
                        "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.ProductID = " & productID & " AND " & station.ToString & "Test = " & DBBool(True) & " AND MoreTesting=" & DBBool(False) & " AND Products.ModelID = ModelSpecsJoin.ModelID " &
                        " AND (Uncertainty.Strength =TestPoints.TestPointSequence OR Uncertainty.Strength Is NULL ) AND " & DBExtSNFilterCriteria(SerialNumber)
        'If only want to get the reported points
        If (isReportedOnly = True) Or (Not ColumnExists("TestPointResults", "PassFlag")) Then
            ' When TestPointResults has no PassFlag column, only reported points can be selected,
            ' because the other branch refers to that column.
            sqlCmd = sqlCmd & " AND TestPoints.Reported = " & DBBool(True)
        Else
            ' Otherwise unreported points are also included once they carry a PassFlag that is
            ' neither null nor -1.
            sqlCmd = sqlCmd & " AND (TestPoints.Reported = " & DBBool(True) &
                " OR (NOT TestPointResults.PassFlag is null AND NOT TestPointResults.PassFlag = -1)) "
        End If
        ' Rows are grouped by measurement and then ordered by test point, so callers can walk each
        ' measurement's points in sequence.
        sqlCmd = sqlCmd & " ORDER BY Measurements.MeasurementID, TestPointResults.TestPointID"

        SendUpdate("Querying Test Point Results (for ProductID = " & productID.ToString & ")...")
        Return Me.QueryDB(table, sqlCmd)

    End Function
#End Region

#Region "GetProductMeasurementFiles"
    ''' <summary>
    ''' Returns one row for each numeric data line in the newest measurement file of each
    ''' result-type-3 test for the product at the station. Uncertainty is cleaned and evaluated
    ''' first, and limits come either from the specification or, for specs marked with
    ''' SL:/SU:/TL:/TU:, from columns inside the file.
    ''' </summary>
    Public Function GetProductMeasurementFiles(ByRef table As DataTable, ByVal productID As Long, ByVal station As StationType
                                               ) As Boolean

        Dim fields As String = String.Empty
        ' On SQL Server the file column is cast to VarChar(Max) so it arrives as text. For other
        ' transaction types it is read as stored, and ConvertMeasurementFileToString decodes it
        ' later.
        If (TransactionType = Transaction.TransactionType.SQL) Then
            fields = " CAST(MeasurementFile AS VarChar(Max)) AS MeasurementFile "
        Else
            fields = " MeasurementFile "
        End If

        Dim sqlCmd As String
        ' ExtReportID attributes are matched to ExtReportDetail with LIKE, so the stored ID acts
        ' as a pattern. Uncertainty and its unit come from model attributes for this product. The
        ' DateRevised subquery keeps only the most recently revised measurement for each
        ' specification of the product.
        sqlCmd = "SELECT ExtReportDetail.GroupTitle, ExtReportDetail.TestTitle, ExtReportDetail.MeasurementTitle, Measurements.MeasurementID," &
            " Specifications.TestSpecUpperLimit, Specifications.TestSpecLowerLimit, SpecDescription, Specifications.SalesSpecUpperLimit, " &
            "Specifications.SalesSpecLowerLimit, Uncertainty, UncertaintyUnit, Tests.TestID, Specifications.SpecsID, Result, " & fields &
            "FROM ( (((((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
            " INNER JOIN Specifications ON Tests.TestID = Specifications.TestID) " & 'Specifications
            " INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & 'ModelSpecsJoin
            " INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID) " & 'Models
            " LEFT JOIN (select TestAttributes.* from TestAttributes inner join Products " &
               " on TestAttributes.ModelID=Products.ModelID where TestKey = 'ExtReportID' and Products.ProductID=" & productID.ToString & " ) as TA on Tests.TestID=TA.TestID)" &
            " LEFT JOIN ExtReportDetail on TA.TestValue like ExtreportDetail.ExtReportID ) " &
             " LEFT JOIN (Select TestAttributes.TestID, TestAttributes.TestValue As Uncertainty, TestAttributes.ModelID from TestAttributes " &
               " inner join Products " &
               " on TestAttributes.ModelID=Products.ModelID where TestKey = 'Uncertainty' and Products.ProductID= " & productID.ToString & " ) as Unc on Tests.TestID=Unc.TestID) " &
               " LEFT JOIN (Select TestAttributes.TestID, TestAttributes.TestValue As UncertaintyUnit, TestAttributes.ModelID from TestAttributes " &
               " inner join Products " &
               " on TestAttributes.ModelID=Products.ModelID where TestKey = 'UncertaintyUnit' and Products.ProductID= " & productID.ToString & " ) as UncUnit on Tests.TestID=UncUnit.TestID)" &
               " INNER JOIN (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID)  ON Models.ModelID = Products.ModelID" &
               " WHERE  ModelSpecsJoin.SpecsID=Measurements.SpecsID" &
                " AND Measurements.ProductID = " & productID & " AND " & station.ToString & "Test=" & DBBool(True) & " AND MoreTesting =" & DBBool(False) &
               " AND Products.ProductID=Measurements.ProductID AND Tests.ResultTypeID = 3 AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE " &
               "  ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID)                "
        SendUpdate("Querying Measurement Files (for ProductID = " & productID.ToString & ")...")

        Dim measurements As New DataTable
        ' The query result is kept as the return value, and processing continues with whatever
        ' rows were read.
        Dim ret As Boolean = QueryDB(measurements, sqlCmd)

        ' Duplicates are removed before formulas are evaluated, so each Uncertainty value is
        ' computed once per measurement row. Either failure aborts the whole method.
        If Not RemoveUncertaintyDuplicate(measurements) Then
            SendError("Failed to remove duplicates in 'Uncertainty' column!")
            Return False
        End If
        If Not CalculateUncertaintyFormula(measurements) Then
            SendError("Failed to calculate formula in 'Uncertainty' column!")
            Return False
        End If

        ' Output layout: the two leading numeric file columns become Parameter1 and Parameter2,
        ' and the limits and uncertainty are stored as Double.
        table.Columns.Add(New DataColumn("GroupTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("TestTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("MeasurementTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("MeasurementID", System.Type.GetType("System.Int32")))
        table.Columns.Add(New DataColumn("Parameter1", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("Parameter2", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("TestSpecUpperLimit", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("TestSpecLowerLimit", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("SalesSpecUpperLimit", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("SalesSpecLowerLimit", System.Type.GetType("System.Double")))
        table.Columns.Add(New DataColumn("Uncertainty", System.Type.GetType("System.Double")))

        table.Columns.Add(New DataColumn("Parameter1Description", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("Parameter2Description", System.Type.GetType("System.String")))
        For Each row As DataRow In measurements.Rows

            ' The file is split on carriage returns only, and each resulting line is then split on
            ' commas.
            Dim measurementFileLine() As String = Split(ConvertMeasurementFileToString(row("MeasurementFile")), vbCr, , vbBinaryCompare)
            Dim title_array As String()
            ' Frequency multiplier for Parameter1. It is reset to 1 for every measurement file and
            ' changed whenever a line's first field mentions a frequency unit.
            Dim title_pos As Integer = 1    'convert Units & Freq to real value (xx, GHz -> xx)
            Dim value_array As String()
            Dim Start_Value As Boolean = False
            ' The first two header fields become the parameter descriptions on every output row of
            ' this file.
            Dim description() As String = measurementFileLine(0).Split(New Char() {","c})
            Dim Sort_Para1 As Integer = -1
            Dim Sort_Para2 As Integer = -1
            Dim SpecDescription As String = String.Empty
            If Not IsDBNull(row("SpecDescription")) Then
                SpecDescription = row("SpecDescription").ToString.ToUpper
            End If
            ' When the spec description contains a limit marker, sales limits are read per line
            ' from file columns. The last header containing both SALE and UPPER gives the upper
            ' column, and the last containing SALE and LOWER gives the lower one. For a header
            ' "Freq (GHz),Level,Sales Lower,Sales Upper", Sort_Para1 is 2 and Sort_Para2 is 3.
            If (SpecDescription.Contains("SL:") Or SpecDescription.Contains("SU:") Or SpecDescription.Contains("TL:") Or SpecDescription.Contains("TU:")) Then
                Start_Value = True
                title_array = measurementFileLine(0).Split(New Char() {","c})
                For i = 0 To title_array.Length - 1
                    If (title_array(i).ToUpper.Contains("SALE") And title_array(i).ToUpper.Contains("UPPER")) Then
                        Sort_Para2 = i
                    End If
                    If (title_array(i).ToUpper.Contains("SALE") And title_array(i).ToUpper.Contains("LOWER")) Then
                        Sort_Para1 = i
                    End If
                Next
            End If



            ' Every line is examined, including the header. Header and text lines drop out at the
            ' numeric test below.
            For Each line As String In measurementFileLine


                ' Check for data
                If InStr(line, ",") > 0 Then
                    value_array = Split(line, ",", , vbBinaryCompare)

                    ' A line counts as data only when its first two fields are numeric. The comma
                    ' test above guarantees that at least two fields exist.
                    If IsNumeric(value_array(0)) And IsNumeric(value_array(1)) Then
                        ' Entry creation time...
                        Dim newRow As DataRow = table.NewRow
                        newRow.Item("GroupTitle") = row("GroupTitle").ToString.Trim
                        newRow.Item("TestTitle") = row("TestTitle").ToString.Trim
                        newRow.Item("MeasurementTitle") = row("MeasurementTitle").ToString.Trim
                        newRow.Item("MeasurementID") = CInt(row("MeasurementID").ToString.Trim)

                        newRow.Item("Parameter1") = value_array(0).Trim
                        ' The value is scaled by the current multiplier. For example, "2.5" read
                        ' after a "Freq (GHz)" header becomes 2500000000.
                        newRow.Item("Parameter1") = newRow.Item("Parameter1") * title_pos
                        newRow.Item("Parameter2") = value_array(1).Trim
                        ' When the header has fewer than two fields, both descriptions are left
                        ' empty.
                        If description.Length > 1 Then
                            newRow.Item("Parameter1Description") = description(0)
                            newRow.Item("Parameter2Description") = description(1)
                        Else
                            newRow.Item("Parameter1Description") = String.Empty
                            newRow.Item("Parameter2Description") = String.Empty
                        End If
                        ' In the marker case, only the sales limits are filled, taken from this
                        ' line's own columns. The test limits and uncertainty from the query are
                        ' not copied.
                        If (Start_Value = True) Then
                            If (Sort_Para1 >= 0) Then
                                newRow.Item("SalesSpecLowerLimit") = CDbl(value_array(Sort_Para1).Trim)
                            End If
                            If (Sort_Para2 >= 0) Then
                                newRow.Item("SalesSpecUpperLimit") = CDbl(value_array(Sort_Para2).Trim)
                            End If
                        Else
                            ' Otherwise each specification limit is copied only when the database
                            ' value is not null, leaving the output cell null as well.
                            If Not IsDBNull(row("TestSpecUpperLimit")) Then
                                newRow.Item("TestSpecUpperLimit") = CDbl(row("TestSpecUpperLimit").ToString.Trim)
                            End If
                            If Not IsDBNull(row("TestSpecLowerLimit")) Then
                                newRow.Item("TestSpecLowerLimit") = CDbl(row("TestSpecLowerLimit").ToString.Trim)
                            End If
                            If Not IsDBNull(row("SalesSpecUpperLimit")) Then
                                newRow.Item("SalesSpecUpperLimit") = CDbl(row("SalesSpecUpperLimit").ToString.Trim)
                            End If
                            If Not IsDBNull(row("SalesSpecLowerLimit")) Then
                                newRow.Item("SalesSpecLowerLimit") = CDbl(row("SalesSpecLowerLimit").ToString.Trim)
                            End If
                            ' Uncertainty is copied only when it is numeric after formula
                            ' evaluation, so a leftover formula or unit text is dropped.
                            If Not IsDBNull(row("Uncertainty")) And IsNumeric(row("Uncertainty").ToString.Trim) Then
                                newRow.Item("Uncertainty") = CDbl(row("Uncertainty").ToString.Trim)
                            End If
                        End If
                        table.Rows.Add(newRow)
                    ElseIf value_array(0).ToLower.Contains("freq") Then

                        ' A non-numeric first field containing "freq" sets the multiplier for the
                        ' lines that follow. kHz is checked before MHz, and MHz before GHz. A
                        ' frequency title with none of these units resets the multiplier to 1.
                        If value_array(0).ToLower.Contains("khz") Then
                            title_pos = 1000
                        ElseIf value_array(0).ToLower.Contains("mhz") Then
                            title_pos = 1000000
                        ElseIf value_array(0).ToLower.Contains("ghz") Then
                            title_pos = 1000000000
                        Else
                            title_pos = 1
                        End If
                    End If
                End If
            Next
        Next

        ' Returns the query's success flag, not whether any rows were produced.
        Return ret

    End Function
    ''' <summary>
    ''' Returns one wide row for each numeric data line in the newest result-type-6 measurement file
    ''' of the product at the station. Each file column is spread across title, value and unit
    ''' columns, numbered from 1 up to the widest header found.
    ''' </summary>
    Public Function GetProductMeasurementFileMultiCols(ByRef table As DataTable, ByVal productID As Long, ByVal station As StationType
                                               ) As Boolean

        Dim fields As String = String.Empty
        If (TransactionType = Transaction.TransactionType.SQL) Then
            fields = " CAST(MeasurementFile AS VarChar(Max)) AS MeasurementFile "
        Else
            fields = " MeasurementFile "
        End If

        Dim sqlCmd As String
        ' Same join pattern as GetProductMeasurementFiles, but without the uncertainty subqueries.
        ' The condition Products.ModelID = TA.ModelID discards rows whose left-joined ExtReportID
        ' attribute is missing, so only tests with that attribute are returned.
        sqlCmd = "SELECT ExtReportDetail.GroupTitle, ExtReportDetail.TestTitle, ExtReportDetail.MeasurementTitle, Measurements.MeasurementID," &
            " Specifications.TestSpecUpperLimit, Specifications.TestSpecLowerLimit, Specifications.SalesSpecUpperLimit, " &
            "Specifications.SalesSpecLowerLimit, " & fields &
            "FROM ((((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " &
            " INNER JOIN Specifications ON Tests.TestID = Specifications.TestID) " & 'Specifications
            " INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & 'ModelSpecsJoin
            " INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID) " & 'Models
            " LEFT JOIN (select TestAttributes.* from TestAttributes inner join Products " &
               " on TestAttributes.ModelID=Products.ModelID where TestKey = 'ExtReportID' and Products.ProductID=" & productID.ToString & " ) as TA on Tests.TestID=TA.TestID)" &
            " LEFT JOIN ExtReportDetail on TA.TestValue like ExtreportDetail.ExtReportID )" &
            " INNER JOIN (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID)  ON Models.ModelID = Products.ModelID" &
            " WHERE  ModelSpecsJoin.SpecsID=Measurements.SpecsID" &
            " AND Measurements.ProductID = " & productID & " AND Products.ModelID = TA.ModelID AND " & station.ToString & "Test=" & DBBool(True) & " AND MoreTesting =" & DBBool(False) &
            " AND Products.ProductID=Measurements.ProductID AND Tests.ResultTypeID = 6 AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE " &
            "  ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID)                "
        SendUpdate("Querying Measurement Files (for ProductID = " & productID.ToString & ")...")

        Dim measurements As New DataTable
        Dim ret As Boolean = QueryDB(measurements, sqlCmd)

        table.Columns.Add(New DataColumn("GroupTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("TestTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("MeasurementTitle", System.Type.GetType("System.String")))
        table.Columns.Add(New DataColumn("MeasurementID", System.Type.GetType("System.Int32")))


        ' The widest first line across all files fixes the number of column triplets. A header
        ' "Freq (GHz),Gain (dB),Phase" gives 3, which creates nine columns.
        Dim maxCol As Object = 0
        For Each row As DataRow In measurements.Rows
            Dim measurementFileLine() As String = Split(ConvertMeasurementFileToString(row("MeasurementFile")), vbCr, , vbBinaryCompare)

            ' Files whose first line has no comma do not affect the column count.
            If InStr((measurementFileLine(0)), ",") > 0 Then

                Dim value_array As String() = Split((measurementFileLine(0)), ",", , vbBinaryCompare)

                maxCol = Math.Max(value_array.Length, maxCol)
            End If
        Next

        ' When no file has a comma in its first line, maxCol stays 0 and no Column columns are
        ' created.
        For i As Integer = 1 To maxCol
            table.Columns.Add(New DataColumn(String.Format("Column{0}Title", CStr(i)), System.Type.GetType("System.String")))
            table.Columns.Add(New DataColumn(String.Format("Column{0}Value", CStr(i)), System.Type.GetType("System.String")))
            table.Columns.Add(New DataColumn(String.Format("Column{0}Unit", CStr(i)), System.Type.GetType("System.String")))
        Next

        For Each row As DataRow In measurements.Rows


            Dim measurementFileLine() As String = Split(ConvertMeasurementFileToString(row("MeasurementFile")), vbCr, , vbBinaryCompare)
            ' The first line of each file supplies the titles and units for that file's data
            ' lines.
            Dim Headers() As String = Split((measurementFileLine(0)), ",", , vbBinaryCompare)


            For Each line As String In measurementFileLine


                ' Check for data
                If InStr(line, ",") > 0 Then
                    Dim data_array As String() = Split(line, ",", , vbBinaryCompare)

                    ' The same numeric test on the first two fields separates data lines from
                    ' headers.
                    If IsNumeric(data_array(0)) And IsNumeric(data_array(1)) Then
                        ' Entry creation time...
                        Dim newRow As DataRow = table.NewRow
                        newRow.Item("GroupTitle") = row("GroupTitle").ToString.Trim
                        newRow.Item("TestTitle") = row("TestTitle").ToString.Trim
                        newRow.Item("MeasurementTitle") = row("MeasurementTitle").ToString.Trim
                        newRow.Item("MeasurementID") = CInt(row("MeasurementID").ToString.Trim)
                        ' Each data field is paired with the header at the same index, so a data
                        ' line must not have more fields than its header. "Gain (dB)" becomes
                        ' title "Gain" and unit "dB". A header that starts with "(", such as
                        ' "(dB)", or that lacks a closing ")", is kept whole as the title with an
                        ' empty unit.
                        For i = 0 To data_array.Length - 1
                            Dim temp As String = Headers(i)
                            If temp.LastIndexOf("(") > 0 And temp.EndsWith(")") Then
                                newRow.Item(String.Format("Column{0}Title", CStr(i + 1))) = temp.Substring(0, temp.LastIndexOf("(")).Trim
                                newRow.Item(String.Format("Column{0}Unit", CStr(i + 1))) = temp.Substring(temp.LastIndexOf("(") + 1, temp.LastIndexOf(")") - temp.LastIndexOf("(") - 1).Trim
                            Else
                                newRow.Item(String.Format("Column{0}Title", CStr(i + 1))) = Headers(i).Trim
                                newRow.Item(String.Format("Column{0}Unit", CStr(i + 1))) = String.Empty
                            End If
                            newRow.Item(String.Format("Column{0}Value", CStr(i + 1))) = data_array(i).Trim


                        Next


                        table.Rows.Add(newRow)

                    End If
                End If
            Next
        Next

        Return ret

    End Function

    ''' <summary>
    ''' Under MS Access the file column arrives as a byte array and is decoded as ASCII. Other
    ''' transaction types are converted with ToString, which on SQL Server yields the text produced
    ''' by the cast in the query.
    ''' </summary>
    Private Function ConvertMeasurementFileToString(ByVal o As Object) As String
        If (TransactionType = Transaction.TransactionType.MSAccess) Then
            Return System.Text.Encoding.ASCII.GetString(CType(o, Byte()))
        End If
        Return o.ToString
    End Function


#End Region

#Region "GetProductTestResult"
    ''' <summary>
    ''' Returns the requested measurement fields for one product, identified by serial number and
    ''' model description and filtered by product status. The default field list is also used when
    ''' fields is empty.
    ''' </summary>
    Public Function GetMeasurementResult(ByRef table As DataTable, ByVal serialNumber As String, _
                                         ByVal productModel As String, _
                                         Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                         Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        ' In Visual Basic, comparing a string to Nothing is also true for an empty string, so an
        ' empty serial number or model returns False without querying.
        If serialNumber = Nothing Or productModel = Nothing Then Return False
        If String.IsNullOrEmpty(fields) Then fields = "Test,Measurement,Result,Passed"

        Dim sqlCmd As String
        ' The session join chain uses inner joins throughout, so a measurement appears only if its
        ' station, library, tester, program and firmware rows all exist. Single quotes in the
        ' model and serial number are doubled before being placed in the literals.
        sqlCmd = "SELECT " & fields & " FROM (((Measurements INNER JOIN " &
            " (((((SessionDetail INNER JOIN StationList ON SessionDetail.StationID=StationList.StationID) " &
                " INNER JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " &
                " INNER JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " &
                " INNER JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " &
                " INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " &
             "  ON Measurements.SessionID=SessionDetail.SessionID) INNER JOIN (Products INNER JOIN Models ON Products.ModelID = Models.ModelID) " &
             " ON Products.ProductID=Measurements.ProductID) INNER JOIN (ModelSpecsJoin INNER JOIN  " &
             " (Specifications INNER JOIN (Tests INNER JOIN TestGroup " &
             "  ON TestGroup.GroupID=Tests.GroupID) ON Tests.TestID=Specifications.TestID)  " &
             "  ON ModelSpecsJoin.SpecsID = Specifications.SpecsID) ON Measurements.SpecsID = ModelSpecsJoin.SpecsID)" &
             " WHERE ModelDescription='" & productModel.Replace("'", "''") & "' AND Products.SerialNumber='" & serialNumber.Replace("'", "''") & "' AND " & _
             GetSQLProductStatus(status) & " AND Products.ModelID = ModelSpecsJoin.ModelID"

        SendUpdate("Querying Measurements for test results...")
        Return QueryDB(table, sqlCmd)

    End Function
#End Region

#Region "GetTestPointResultForTest"
    ''' <summary>
    ''' Returns test point results for a named group, test and measurement across one or more
    ''' models, ordered by revision date. Extension limit columns are added only when the
    ''' TestPointsExtension table exists.
    ''' </summary>
    Public Function GetTestPointResultForTest(ByRef table As DataTable, ByVal productModel As String, _
                                              ByVal groupDescription As String, ByVal testName As String, _
                                              ByVal measurementName As String, _
                                         Optional ByVal fields As String = "", _
                                         Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        ' ProductStatus is combined as bit flags. Any status containing the Engineering_RD,
        ' Quarantine, Repair or Evaluation bit is rejected, even when other bits are also set.
        If (status And ProductStatus.Engineering_RD) Or _
           (status And ProductStatus.Quarantine) Or _
           (status And ProductStatus.Repair) Or _
           (status And ProductStatus.Evaluation) Then
            SendError("Invalid Product Status " & status.ToString & " detected when getting measurement results.")
            Return False
        End If

        ' A Nothing or empty model returns False.
        If productModel = Nothing Then Return False
        Dim Where_Model As String = ""

        ' A comma-separated model list becomes an OR group. "A, B" produces "(ModelDescription='A'
        ' OR ModelDescription='B' )" after the trailing "OR " is removed.
        If InStr(productModel, ",") = 0 Then
            Where_Model = "ModelDescription='" & productModel.Replace("'", "''") & "'"
        Else
            Dim Model_Array As String() = Split(productModel, ",", , vbBinaryCompare)
            Where_Model = "("
            For Each Model_Item As String In Model_Array
                Where_Model = Where_Model & "ModelDescription='" & Model_Item.Trim.Replace("'", "''") & "' OR "
            Next
            Where_Model = Where_Model.Remove(Where_Model.LastIndexOf("OR "), 3)
            Where_Model = Where_Model & ")"
        End If
        ' The extension limit fields are requested only when the table exists, matching the
        ' conditional LEFT JOIN below. Otherwise the query would name columns it does not join.
        If String.IsNullOrEmpty(fields) = True Then
            fields = " Measurements.MeasurementID, TestPoints.Parameter1, " &
                "TestPointResults.Result, TestPointSequence, TestSpecUpperLimit, TestSpecLowerLimit"
            If TableExists("TestPointsExtension") Then
                fields = fields & ", TestPointTestSpecUpperLimit, TestPointTestSpecLowerLimit"
            End If
        End If


        Dim sqlCmd As String
        ' TestPointResults is inner-joined, so only measurements with point results are returned.
        ' TestPoints is left-joined, so a result without a test point row still appears with null
        ' point fields.
        sqlCmd = "SELECT " & fields & " FROM (((Products INNER JOIN Models ON Products.ModelID = Models.ModelID)" &
                 " INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID)" &
                 " INNER JOIN (Specifications INNER JOIN (Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" &
                 " ON Specifications.TestID = Tests.TestID) ON Measurements.SpecsID = Specifications.SpecsID)" &
                 " INNER JOIN TestPointResults on Measurements.MeasurementID=TestPointResults.MeasurementID" &
                " LEFT JOIN TestPoints on TestPointResults.TestPointID=TestPoints.TestPointID "

        If TableExists("TestPointsExtension") Then
        sqlCmd = sqlCmd & " LEFT JOIN TestPointsExtension on TestPoints.TestPointID=TestPointsExtension.TestPointID "
        End If

        ' Null group, test or measurement names are treated as empty strings before quote
        ' escaping, so they match only empty values. Rows come back oldest revision first.
        sqlCmd = sqlCmd &
             "WHERE " & Where_Model & _
             " AND " & GetSQLProductStatus(status) & _
             "AND TestGroup.GroupDescription='" & If(groupDescription, "").Replace("'", "''") & "' " & _
             "AND Tests.Test='" & If(testName, "").Replace("'", "''") & "' AND Tests.Measurement='" & If(measurementName, "").Replace("'", "''") & _
             "' ORDER BY DateRevised"

        SendUpdate("Querying Measurements for test results...")
        Return QueryDB(table, sqlCmd)

    End Function
#End Region

End Class
