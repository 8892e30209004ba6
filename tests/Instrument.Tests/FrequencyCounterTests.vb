Imports Rendalor.Instrument.FrequencyCounter

Public Class FrequencyCounterTests
    <Fact>
    Public Sub SimulatedCounterFromRowsMeasuresWithinItsBounds()
        ' The test libraries take the counter this way and cast it to the MF2400x driver.
        Dim rows As New List(Of List(Of Object)) From {New List(Of Object) From {"MF2412C", "Gpib", "3"}}
        Dim counter = CType(FrequencyCounterFactory.GetFrequencyCounters(rows, 1)(0), Rendalor_MF2400x)
        counter.OpenSession(, True)
        Dim idn As String = Nothing
        counter.IdentityQuery(idn)
        Assert.StartsWith("Rendalor,MF2412C,", idn)
        Dim freq As Decimal = counter.GetMeasuredFreq()
        Assert.InRange(freq, 10D, 20000000000D)
        counter.CloseSession()
    End Sub
End Class
