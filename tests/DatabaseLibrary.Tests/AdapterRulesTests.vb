Imports System.IO
Imports System.Reflection
Imports Rendalor.DatabaseLibrary

''' <summary>
''' The Adapter's rules that need no database: uncertainty formulas, option codes and the
''' product-status filter.
''' </summary>
Public Class AdapterRulesTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file, so the path exists from the start.
    ''' </summary>
    Private ReadOnly _file As String = Path.GetTempFileName()
    Private ReadOnly _adapter As Adapter
    ''' <summary>
    ''' Collects every AdapterError message so a test can count them.
    ''' </summary>
    Private ReadOnly _errors As New List(Of String)

    Public Sub New()
        ' An Access adapter only needs its file to exist until a query is made.
        _adapter = New Adapter(Transaction.TransactionType.Access, _file)
        ' Each test gets its own instance, so each test starts with an empty list and its own
        ' file.
        AddHandler _adapter.AdapterError, Sub(message) _errors.Add(message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test and removes that test's temporary file.
        File.Delete(_file)
    End Sub

    Private Shared Function UncertaintyTable() As DataTable
        ' Columns the uncertainty calculation reads: the formula text, the measurement link, and
        ' the values that bracketed names refer to.
        Dim table As New DataTable
        table.Columns.Add("Uncertainty", GetType(String))
        table.Columns.Add("MeasurementID", GetType(Long))
        table.Columns.Add("Result", GetType(Double))
        table.Columns.Add("Span", GetType(Double))
        Return table
    End Function

    <Fact>
    Public Sub CalculateUncertaintyFormula_EvaluatesVBScriptFormulasWithColumnValues()
        Dim table = UncertaintyTable()
        ' 12.5*0.01+0.002 gives 0.127.
        table.Rows.Add("=[Result]*0.01+0.002", 1, 12.5, 0)
        ' Sqr(3^2+4^2)/10 = 5/10 = 0.5. The spaces inside [ Span ] still resolve to the Span
        ' column.
        table.Rows.Add("=Sqr([Result]^2 + [ Span ]^2) / 10", 2, 3, 4)
        table.Rows.Add("0.05", 3, 1, 0)                  ' plain text is kept
        table.Rows.Add("=[Result]*2", DBNull.Value, 1, 0) ' no measurement: kept

        Assert.True(_adapter.CalculateUncertaintyFormula(table))

        ' The result is stored as text, so it is parsed and compared to 10 decimal places.
        Assert.Equal(0.127, Double.Parse(CStr(table.Rows(0)("Uncertainty"))), 10)
        Assert.Equal("0.5", table.Rows(1)("Uncertainty"))
        Assert.Equal("0.05", table.Rows(2)("Uncertainty"))
        Assert.Equal("=[Result]*2", table.Rows(3)("Uncertainty"))
    End Sub

    <Fact>
    Public Sub CalculateUncertaintyFormula_BadFormulaReportsErrorAndReturnsFalse()
        Dim table = UncertaintyTable()
        ' An incomplete expression raises exactly one AdapterError and makes the call return
        ' False.
        table.Rows.Add("=[Result]*", 1, 2, 0)

        Assert.False(_adapter.CalculateUncertaintyFormula(table))
        Assert.Single(_errors)
    End Sub

    <Fact>
    Public Sub FormatResultToUncertaintyPrecision_KeepsOneDigitBelowTheUncertaintysFirst()
        Assert.Equal("12.35", _adapter.FormatResultToUncertaintyPrecision(12.3456, "0.02"))
        Assert.Equal("1230", _adapter.FormatResultToUncertaintyPrecision(1234, "300"))
        ' An uncertainty of "0" leaves the value as it is.
        Assert.Equal("1.23", _adapter.FormatResultToUncertaintyPrecision(1.23, "0"))
        ' Exponent notation gives the same result as "0.02".
        Assert.Equal("12.35", _adapter.FormatResultToUncertaintyPrecision(12.3456, "2e-02"))
    End Sub

    ''' <summary>The option-code rules (Friend module), as the spec filters call them.</summary>
    Private Shared Function HasValidOptionCode(productOptions As String(), optionCode As String) As Boolean
        ' The module is Friend, so it is found by its full name through reflection. True makes a
        ' missing type throw instead of returning Nothing.
        Dim processor As Type = GetType(Adapter).Assembly.GetType("Rendalor.DatabaseLibrary.OptionCodeProcessor", True)
        Dim method As MethodInfo = processor.GetMethod("DoesTestHaveValidOptionCode")
        Try
            ' The target is Nothing because module members are Shared. The options are passed as a
            ' List(Of String).
            Return CBool(method.Invoke(Nothing, New Object() {New List(Of String)(productOptions), optionCode}))
        Catch ex As TargetInvocationException
            ' Rethrowing the inner exception lets Assert.Throws see the method's own exception
            ' instead of the reflection wrapper.
            Throw ex.InnerException
        End Try
    End Function

    <Fact>
    Public Sub OptionCodes_FollowOrAndNotAndGrouping()
        Dim options = {"2", "10A"}
        Assert.True(HasValidOptionCode(options, "0"))                 ' every product
        Assert.False(HasValidOptionCode(options, " "))                ' only products without options
        Assert.True(HasValidOptionCode(New String() {}, ""))
        Assert.True(HasValidOptionCode(options, "5;7,10A"))           ' ; binds tighter than ,
        ' This needs 2 and also 5 or 7. Neither 5 nor 7 is present, so the result is False.
        Assert.False(HasValidOptionCode(options, "2;(5,7)"))
        Assert.True(HasValidOptionCode(options, "-5;2"))
        ' This means not (2 or 5). 2 is present, so the result is False.
        Assert.False(HasValidOptionCode(options, "-(2,5)"))
        ' A trailing ";" or an unclosed "(" throws a plain Exception, which is the exact type
        ' Assert.Throws(Of Exception) requires.
        Assert.Throws(Of Exception)(Function() HasValidOptionCode(options, "2;"))
        Assert.Throws(Of Exception)(Function() HasValidOptionCode(options, "(2,5"))
    End Sub

    <Fact>
    Public Sub GetSQLProductStatus_ListsEveryStatusSharingABit()
        Dim where = Adapter.GetSQLProductStatus(Adapter.ProductStatus.PreCal Or Adapter.ProductStatus.PostCal)
        ' A clause such as "(ProductStatus IN (8, 32))" is parsed this way. IndexOf from position
        ' 1 skips the outer "(", the closing parens are trimmed, and the rest is split into
        ' integers.
        Dim listed = where.Substring(where.IndexOf("(", 1) + 1).TrimEnd(")"c).Split(","c).Select(Function(s) CInt(s.Trim())).Distinct().ToList()

        Assert.StartsWith("(ProductStatus IN (", where)
        Assert.Contains(8, listed)
        Assert.Contains(32, listed)
        Assert.DoesNotContain(2, listed)
        Assert.DoesNotContain(16, listed)
        ' A mask of 0 gives no clause at all.
        Assert.Equal(String.Empty, Adapter.GetSQLProductStatus(0))
    End Sub
End Class
