Imports Rendalor.Instrument
Imports Rendalor.Instrument.PowerMeter

Public Class PowerMeterTests
    <Fact>
    Public Sub FactoryCreatesMeterByModelAndReadsInSimulation()
        Dim factory As IInstrumentFactory = New PowerMeterFactory()
        ' An unknown model gives Nothing, not an exception.
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "13"))
        ' The lower-case model string resolves to the family driver Rendalor_ML2400x, so lookup
        ' ignores case and covers a model family.
        Dim meter As IPowerMeter = factory.CreateIInstrument("ml2438a", InstrumentObject.HWInterfaceType.Gpib, "13")
        Assert.IsType(Of Rendalor_ML2400x)(meter)
        meter.OpenSession(60000, True)
        Dim reading As Decimal = meter.GetChannelReading(PowerMeter_Base.ChannelNumber.Channel1)
        ' The simulated reading falls between -50 and 20.
        Assert.InRange(reading, -50D, 20D)
        meter.CloseSession()
    End Sub

    <Fact>
    Public Sub UsbSensorPassesStartCheckAndReadsInSimulation()
        Dim factory As IInstrumentFactory = New USBSensorFactory()
        ' A full resource name is given here as the address, while other calls pass just "1"; both
        ' are accepted when the driver is created.
        Dim sensor As IUSBSensor = factory.CreateIInstrument("MA24106A", InstrumentObject.HWInterfaceType.Usb, "USB0::0x0B5B::0xFFF9::1234::0::INSTR")
        sensor.OpenSession(60000, True)
        Assert.True(sensor.IsSessionOpen)
        ' In simulation GetChannelReading parses this reply as its reading.
        sensor.SimulationStringResponse = "-12.34"
        Assert.Equal(-12.34D, sensor.GetChannelReading())
        sensor.CloseSession()
    End Sub

    <Fact>
    Public Sub SensorAliasNamesMapToTheSharedDriver()
        Dim factory As IInstrumentFactory = New USBSensorFactory()
        ' Alias model names resolve to shared driver classes, matched without regard to case.
        Assert.IsType(Of Rendalor_MA24106A)(factory.CreateIInstrument("NI USB-5680", InstrumentObject.HWInterfaceType.Usb, "1"))
        Assert.IsType(Of Rendalor_MA24340A)(factory.CreateIInstrument("mps1040", InstrumentObject.HWInterfaceType.Usb, "1"))
        Assert.IsType(Of RS_NRP_Z5x)(factory.CreateIInstrument("NRP-Z57", InstrumentObject.HWInterfaceType.Usb, "1"))
    End Sub

    <Fact>
    Public Sub ElvaMeterReadsDotDecimalRepliesUnderCommaCulture()
        Dim culture = System.Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, but the "-12.5 dBm" reply must still read as -12.5.
        ' So parsing does not follow the thread culture and the unit is dropped.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
        Try
            Dim meter As New ELVA_DPM(InstrumentObject.HWInterfaceType.Gpib, "13")
            meter.OpenSession(60000, True)
            meter.SimulationStringResponse = "-12.5 dBm"
            Assert.Equal(-12.5D, meter.GetChannelReading())
            meter.SimulationStringResponse = "1.5"
            ' The reply "1.5" is scaled by 10^9, giving 1,500,000,000.
            Assert.Equal(1500000000L, meter.GetCalFactorFreq())
            meter.CloseSession()
        Finally
            ' Restored in Finally, so a failed assertion still leaves the thread's culture as it
            ' was.
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' A two-channel reading is one reply, "forward,reverse".
    <Fact>
    Public Sub UsbSensorSplitsForwardAndReverseFromOneReading()
        ' One reply, "-12.5,-30.25", feeds both getters, and reverse is asked first to show each
        ' getter takes its own field.
        Dim sensor As New Rendalor_MA24208A(InstrumentObject.HWInterfaceType.Usb, "USB0::0x0B5B::0xFFF9::1234::0::INSTR")
        sensor.OpenSession(60000, True)
        sensor.SimulationStringResponse = "-12.5,-30.25"
        Assert.Equal(-30.25D, sensor.GetReverseChannelReading())
        Assert.Equal(-12.5D, sensor.GetForwardChannelReading())
        sensor.CloseSession()
    End Sub

    <Fact>
    Public Sub UsbSensorOpensAgainAfterClose()
        ' The second OpenSession must succeed on the same object after CloseSession.
        Dim sensor As IUSBSensor = New USBSensorFactory().CreateIInstrument("MA24106A", InstrumentObject.HWInterfaceType.Usb, "USB0::0x0B5B::0xFFF9::1234::0::INSTR")
        sensor.OpenSession(60000, True)
        sensor.CloseSession()
        sensor.OpenSession(60000, True)
        Assert.True(sensor.IsSessionOpen)
        sensor.CloseSession()
    End Sub
End Class
