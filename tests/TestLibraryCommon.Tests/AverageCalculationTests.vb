Imports Rendalor.DatabaseLibrary
Imports Rendalor.TestLibrary.Common

''' <summary>
''' A test class whose history reader fills one frequency point (the latest S21 and two earlier
''' runs), as the generic CalculateAverage expects a derived class to do.
''' </summary>
Public Class AverageHistoryTest
    Inherits GenericTestClass

    Public Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As Adapter, ByVal pipeName As String)
        MyBase.New(selectedTestID, databaseAdapter, pipeName)
    End Sub

    Protected Overrides Sub ReadSpecsAndGetMsmHistory(ByRef tblMeasuremntHistory As DataTable, ByRef sigma As Short, ByRef freqUnit As String,
                                                      ByVal historyProdStatus As Adapter.ProductStatus)
        For Each name As String In {"Frequency", "Latest", "Aggregate", "Upper Limit", "Lower Limit", "Run1", "Run2"}
            tblMeasuremntHistory.Columns.Add(name)
        Next
        tblMeasuremntHistory.Columns("Latest").Caption = "S21"
        tblMeasuremntHistory.Rows.Add("1000000000", "-1.5", Nothing, Nothing, Nothing, "-1.4", "-1.6")
        sigma = 3
        freqUnit = "Hz"
    End Sub
End Class

''' <summary>The generic CalculateAverage run as the executive runs a test method, on a station's Access main DB.</summary>
Public Class AverageCalculationTests

    <Fact>
    Public Sub CalculateAverage_IsAnExceptionWhenTheTestHasNoSpecification()
        Using station As New PowerRFAux.Tests.Station()
            Dim result As Integer = station.Invoke(IO.Path.GetFileName(GetType(AverageHistoryTest).Assembly.Location),
                                                   GetType(AverageHistoryTest).FullName, "CalculateAverage", 41)

            Assert.True(result = -3, station.Executive.ActivityText)   ' EXCEPTION, not PASS
        End Using
    End Sub

End Class
