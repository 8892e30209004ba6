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

    ' The statistics wait ends on the operation summary bits even when another status bit is set.
    <Fact>
    Public Sub StatisticWaitIgnoresOtherStatusBits()
        Using device As New FakeInstrument("Agilent,53181A,SN1,1.0")
            device.Replies("*STB?") = "196"
            device.Replies(":CALC3:DATA?") = "1000.5"
            Dim counter = FrequencyCounterFactory.Create(FrequencyCounterFactory.ModelNumber.Agilent_53181x, Rendalor.Instrument.InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port)
            counter.OpenSession(2000)
            Dim read = Threading.Tasks.Task.Run(Function() counter.GetStatisticalMax())
            Assert.True(read.Wait(10000))
            Assert.Equal(1000.5D, read.Result)
            counter.CloseSession()
        End Using
    End Sub
End Class
