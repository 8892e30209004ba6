Imports Rendalor.Instrument
Imports Rendalor.Instrument.VectorNetworkAnalyzer

Public Class VectorNetworkAnalyzerTests
    ' A benchtop model through the factory, opened in simulation; the base form without a channel
    ' (SetSweepPoint) binds on an MS46000x, and a simulated query answers.
    <Fact>
    Public Sub FactoryCreatesMS46000xByModelAndItRunsSimulated()
        Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
        Dim vna = Assert.IsType(Of Rendalor_MS46000x)(factory.CreateIInstrument("MS46122B", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::5001"))
        vna.OpenSession(, True)
        vna.SetSweepPoint(201)
        Assert.Equal("0.00", vna.GetSoftwareVersion())
        vna.CloseSession()
    End Sub

    ' Patterns are tried in order: a part number that matches the MS46000x group is not taken by
    ' the later "2000-*" (MS46131A) group; an unknown model gives Nothing.
    <Fact>
    Public Sub FactoryMatchesModelsInOrder()
        Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
        Assert.IsType(Of Rendalor_MS46000x)(factory.CreateIInstrument("2000-82134", InstrumentObject.HWInterfaceType.Usb, "1"))
        Assert.IsType(Of Rendalor_MS46131A)(factory.CreateIInstrument("2000-1", InstrumentObject.HWInterfaceType.Usb, "1"))
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Usb, "1"))
    End Sub

    ' The MS4640x driver is the native VNA driver (InstrumentDrivers): creating it opens a native session,
    ' which cannot load here.
    <Fact>
    Public Sub FactoryMS4640xOpensTheNativeDriver()
        Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
        Assert.Throws(Of DllNotFoundException)(Function() factory.CreateIInstrument("MS4642B", InstrumentObject.HWInterfaceType.Tcpip, "127.0.0.1"))
    End Sub

    ' The 37000x answers CHX? with "CH<n>"; the driver returns n.
    <Fact>
    Public Sub Factory37000xReturnsTheActiveChannelTheAnalyserReports()
        Using device As New FakeInstrument("Rendalor,37369C,SN1,1.0")
            Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
            Dim vna = Assert.IsType(Of Rendalor_37000x)(factory.CreateIInstrument("37369C", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port))
            vna.OpenSession(2000)
            Try
                device.Replies("CHX?") = "CH3"
                Assert.Equal(3, vna.GetActiveChannel())
                device.Replies("CHX?") = "CH1"
                Assert.Equal(1, vna.GetActiveChannel())
            Finally
                vna.CloseSession()
            End Try
        End Using
    End Sub

    ' An S331L is a handheld whose firmware picks the driver: before 1.04 the pre-1.04 one.
    <Fact>
    Public Sub FactoryPicksTheS331LDriverByItsFirmware()
        Using device As New FakeInstrument("Rendalor,S331L,SN1,V1.03")
            Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
            Assert.IsType(Of Rendalor_HandHeld_L_Pre1_04)(factory.CreateIInstrument("S331L", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port))
        End Using
    End Sub

    ' The analyser answers a format query with the short code it is set with (MLOG for log magnitude).
    <Fact>
    Public Sub TraceFormatIsReadBackFromTheShortCode()
        Using device As New FakeInstrument("Rendalor,MS46122B,SN1,1.0")
            Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
            Dim vna = Assert.IsType(Of Rendalor_MS46000x)(factory.CreateIInstrument("MS46122B", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port))
            vna.OpenSession(2000)
            Try
                device.Replies(":CALC1:FORM?") = "MLOG"
                Assert.Equal(VectorNetworkAnalyzer_Base.DisplayType.LogMag, DirectCast(vna, IVectorNetworkAnalyzer).GetTraceFormat(1))
                device.Replies(":CALCulate1:PARameter2:FORMat?") = "MLOG"
                Assert.Equal(VectorNetworkAnalyzer_Base.DisplayType.LogMag, vna.GetTraceFormat(1, 2))
            Finally
                vna.CloseSession()
            End Try
        End Using
    End Sub

    ' The analyser answers the multi-source state query with 1 or 0.
    <Fact>
    Public Sub MultiSourceStateReadsANumericAnswer()
        Using device As New FakeInstrument("Rendalor,MS46122B,SN1,1.0")
            Dim factory As IInstrumentFactory = New VectorNetworkAnalyzerFactory()
            Dim vna = Assert.IsType(Of Rendalor_MS46000x)(factory.CreateIInstrument("MS46122B", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port))
            vna.OpenSession(2000)
            Try
                device.Replies(":SENS1:OFFS?") = "1"
                Assert.Equal(InstrumentObject.State.On, vna.GetMultiSourceState(1))
                device.Replies(":SENS1:OFFS?") = "0"
                Assert.Equal(InstrumentObject.State.Off, vna.GetMultiSourceState(1))
            Finally
                vna.CloseSession()
            End Try
        End Using
    End Sub
End Class
