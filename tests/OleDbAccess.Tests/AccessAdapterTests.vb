Imports System.Text.RegularExpressions
Imports Rendalor.DatabaseLibrary

''' <summary>
''' The Adapter on an Access database (the program's Access mode and its backup file): the main database's
''' schema laid down in an .mdb through a Transaction, then the jobs a test run makes.
''' </summary>
Public Class AccessAdapterTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own .mdb under a GUID name,
    ''' and Dispose deletes it.
    ''' </summary>
    Private ReadOnly _file As String = Path.Combine(Path.GetTempPath(), "OleDbAccess.Tests." & Guid.NewGuid().ToString("N") & ".mdb")
    ''' <summary>
    ''' Collects AdapterError messages so that failed assertions can show them.
    ''' </summary>
    Private ReadOnly _errors As New List(Of String)

    ''' <summary>Runs statements on the file, as the project's Transaction subclasses do.</summary>
    Private Class SchemaTransaction
        Inherits Transaction
        ''' <summary>
        ''' Exists only to expose the inherited NonQuery, so the constructor can run schema
        ''' statements one at a time.
        ''' </summary>
        Public Sub New(file As String)
            MyBase.New(file)
        End Sub
        Public Sub Run(statement As String)
            NonQuery(statement)
        End Sub
    End Class

    ''' <summary>
    ''' Creates an empty .mdb and then lays the main schema down from Rendalor.sql in the output
    ''' folder.
    ''' </summary>
    Public Sub New()
        Dim builder As New Builder
        Assert.True(builder.CreateAccessDBFromDataset(New DataSet, _file))
        Dim schema As New SchemaTransaction(_file)
        Dim script = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rendalor.sql"))
        ' Batches break at lines holding only GO.
        For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline)
            ' Comment lines starting with -- are blanked before splitting.
            Dim text = Regex.Replace(batch, "^\s*--.*$", "", RegexOptions.Multiline).Trim()
            ' The lookahead keeps each keyword at the start of its piece, so "CREATE TABLE A
            ' (...)\nINSERT INTO A ..." becomes two statements. Pieces that are blank after
            ' trimming are skipped.
            For Each statement In Regex.Split(text, "\n(?=INSERT |CREATE |ALTER )")
                If statement.Trim().Length > 0 Then schema.Run(statement)
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_file)
    End Sub

    ''' <summary>
    ''' Inserts one row and then takes MAX of the id column as that row's id. This relies on ids
    ''' only growing and on nothing else inserting in between.
    ''' </summary>
    Private Function Insert(trans As Transaction, table As String, fields As String, values As String, idColumn As String) As Long
        trans.InsertRecordToTable(table, fields, values)
        Dim id As New DataTable
        trans.QueryRecordFromTable(id, "SELECT MAX(" & idColumn & ") FROM " & table)
        Return CLng(id.Rows(0)(0))
    End Function

    <Fact>
    Public Sub ProductAndMeasurement_AreSavedAndReadBackAsTheLatest()
        Dim trans As New Transaction(_file)
        Dim modelID = Insert(trans, "Models", "ModelDescription", "'MS46122B'", "ModelID")
        Dim testID = Insert(trans, "Tests", "Test,Measurement,TestListModID,TestFlowID,ResultTypeID", "'Return Loss','Port 1',1,1,2", "TestID")
        Dim specsID = Insert(trans, "Specifications", "TestID,TestSpecUpperLimit,SpecUnits", testID & ",-10,'dB'", "SpecsID")
        ' Links the model to the spec as production test 1. The latest-result query below reaches
        ' the measurement through the serial number and the model.
        trans.InsertRecordToTable("ModelSpecsJoin", "ModelID,SpecsID,Revision,ProductionTest,ProductionSequence", modelID & "," & specsID & ",1,True,1")
        Dim adapter As New Adapter(Transaction.TransactionType.MSAccess, _file)
        AddHandler adapter.AdapterError, Sub(message) _errors.Add(message)

        Dim products As New DataTable
        ' GetTableColumnSchema fills the empty table with the Products columns, so the new row
        ' carries the right fields and types.
        Assert.True(adapter.GetTableColumnSchema(products, "Products"))
        products.Rows.Add(products.NewRow())
        products.Rows(0)("ModelID") = modelID
        products.Rows(0)("SerialNumber") = "SN1001"
        products.Rows(0)("ProductStatus") = Adapter.ProductStatus.Production
        Assert.True(adapter.AddProducts(products), String.Join(vbLf, _errors))
        Dim productID As Long
        ' The lookup passes "sn1001" and still finds the product saved as "SN1001".
        Assert.True(adapter.GetProductID(productID, "sn1001", modelID))   ' Access compares text without case

        Dim measurements As New DataTable
        Assert.True(adapter.GetTableColumnSchema(measurements, "Measurements"))
        Dim row = measurements.NewRow()
        row("ProductID") = productID
        row("SpecsID") = specsID
        row("DateRevised") = New Date(2024, 5, 6, 7, 8, 9)
        row("Passed") = True
        row("MoreTesting") = False
        row("Result") = -21.5
        row("MeasurementFile") = New Byte() {0, 1, 250}
        measurements.Rows.Add(row)
        Assert.True(adapter.AddMeasurements(measurements, New DataTable), String.Join(vbLf, _errors))

        Dim latest As New DataTable
        ' The last argument lists the columns returned. The asserts check that text, number,
        ' boolean, date and byte-array values come back unchanged.
        Assert.True(adapter.GetMeasurementResultLatest(latest, "SN1001", "MS46122B", Adapter.StationType.Production, "Test,Result,Passed,DateRevised,MeasurementFile"), String.Join(vbLf, _errors))
        Assert.Equal("Return Loss", latest.Rows.Cast(Of DataRow).Single()("Test"))
        Assert.Equal(-21.5, latest.Rows(0)("Result"))
        Assert.Equal(True, latest.Rows(0)("Passed"))
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), latest.Rows(0)("DateRevised"))
        Assert.Equal(New Byte() {0, 1, 250}, latest.Rows(0)("MeasurementFile"))
    End Sub
End Class
