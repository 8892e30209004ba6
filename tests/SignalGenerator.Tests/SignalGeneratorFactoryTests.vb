Imports Rendalor.Instrument
Imports Rendalor.Instrument.SignalGenerator

Public Class SignalGeneratorFactoryTests
    <Fact>
    Public Sub FactoryCreatesGeneratorByModelThatWorksInSimulation()
        Dim factory As IInstrumentFactory = New SignalGeneratorFactory()
        ' The model string is given in lower case and must still map to Rendalor_MG36200x. An
        ' unknown model such as XYZ gives Nothing rather than an exception.
        Dim generator = factory.CreateIInstrument("mg36221a", InstrumentObject.HWInterfaceType.Gpib, "5")
        Assert.IsType(Of Rendalor_MG36200x)(generator)
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "5"))

        ' simulate:=True opens a session with no hardware behind it. The identity reply checked
        ' below is the one the simulation answers with.
        generator.OpenSession(simulate:=True)
        Dim response As String = Nothing
        generator.IdentityQuery(response)
        Assert.Equal("Rendalor,MG36221A,12345678,V1.00", response)
        ' SetFreq is reached through ISignalGenerator, not through the type CreateIInstrument
        ' returns, hence the cast. In simulation the call only has to complete without throwing.
        DirectCast(generator, ISignalGenerator).SetFreq(2.5D, InstrumentObject.FrequencyUnit.GHz)
        generator.CloseSession()
    End Sub

    <Fact>
    Public Sub VectorFactoryCreatesGeneratorByModelThatWorksInSimulation()
        Dim factory As IInstrumentFactory = New VectorSignalGeneratorFactory()
        ' The vector factory maps this upper-case model text to the MG3700x driver, just as the
        ' other factory maps lower-case text.
        Dim generator = factory.CreateIInstrument("MG3700A", InstrumentObject.HWInterfaceType.Gpib, "5")
        Assert.IsType(Of Rendalor_MG3700x)(generator)

        generator.OpenSession(simulate:=True)
        DirectCast(generator, IVectorSignalGenerator).SetRFOutputOn()
        generator.CloseSession()
    End Sub

    <Fact>
    Public Sub HandheldWithFirmwareBefore178GetsItsOwnDriver()
        ' FakeInstrument answers the identity query with this text, whose firmware field is V1.77.
        ' The asserted driver class depends on that reply as well as on the model given, so
        ' editing the identity string can change which class the factory returns.
        Using device As New FakeInstrument("Rendalor,MT8221B,SN1,V1.77")
            Dim factory As IInstrumentFactory = New SignalGeneratorFactory()
            Assert.IsType(Of Rendalor_Handheld_MT822xB_Pre1_78)(factory.CreateIInstrument("MT8221B", InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port))
        End Using
    End Sub

    <Fact>
    Public Sub DigitalModulationStateGoesOutAsOnOrOff()
        Using device As New FakeInstrument("Rendalor,MG3700A,SN1,V1.00")
            ' This Create overload takes the ModelNumber enum rather than model text. The address
            ' joins the loopback host and the fake device's port with a double colon.
            Dim generator = VectorSignalGeneratorFactory.Create(VectorSignalGeneratorFactory.ModelNumber.Rendalor_MG3700x, InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port)
            ' The session is closed in Finally so the fake device is released even when one of the
            ' writes throws.
            generator.OpenSession(2000)
            Try
                generator.SetDigitalModState(InstrumentObject.State._ON)
                generator.SetDigitalModState(InstrumentObject.State._OFF)
            Finally
                generator.CloseSession()
            End Try
            ' Each setter appends ;*OPC? to its command, so the exact strings, suffix included,
            ' are what the device must have received. ON and OFF are spelled out rather than sent
            ' as numbers.
            Assert.Contains("DMOD ON;*OPC?", device.Received)
            Assert.Contains("DMOD OFF;*OPC?", device.Received)
        End Using
    End Sub

    <Fact>
    Public Sub FrequencyAndPowerGoOutWithDecimalPointUnderCommaCulture()
        Using device As New FakeInstrument("Rendalor,MG3700A,SN1,V1.00")
            Dim generator = VectorSignalGeneratorFactory.Create(VectorSignalGeneratorFactory.ModelNumber.Rendalor_MG3700x, InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port)
            ' The culture is saved before the switch and restored in Finally. If de-DE were left
            ' on the thread, a comma decimal separator could reach later tests on the same thread.
            Dim oldCulture = Threading.Thread.CurrentThread.CurrentCulture
            generator.OpenSession(2000)
            Try
                ' de-DE writes 1.5 as 1,5. The assertions below require the driver to format with
                ' a decimal point whatever the thread's culture is.
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                generator.SetFreq(1.5D, InstrumentObject.FrequencyUnit.MHz)
                generator.SetPower(-10.5)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = oldCulture
                generator.CloseSession()
            End Try
            ' The unit follows the number with no space, MHz for frequency and DBM for power, and
            ' a negative power keeps its minus sign.
            Assert.Contains("FREQ 1.5MHz;*OPC?", device.Received)
            Assert.Contains("OLVL -10.5DBM;*OPC?", device.Received)
        End Using
    End Sub

    ' A pattern whose load never reports EXIST ends in a timeout after the session timeout.
    <Fact>
    Public Sub PatternLoadThatNeverExistsTimesOut()
        Using device As New FakeInstrument("Rendalor,MG3700A,SN1,V1.00")
            ' The pattern query is answered with ENABLE and never with EXIST, so the driver's wait
            ' for the load can only end in its timeout.
            device.Replies("LDPAT? WMA,'PKG','PAT'") = "ENABLE"
            Dim generator = VectorSignalGeneratorFactory.Create(VectorSignalGeneratorFactory.ModelNumber.Rendalor_MG3700x, InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port)
            generator.OpenSession(2000)
            ' The load runs on a worker task so that Wait(20000) can bound it, and the test cannot
            ' hang if the driver never gives up.
            Dim load = Threading.Tasks.Task.Run(Sub() generator.SetModulationPattern(New VectorSignalGenerator_Base.PatternParameter With {.MemorySource = "WMA", .PackageName = "PKG", .PatternName = "PAT"}))
            ' Wait wraps the task's exception in an AggregateException. If Wait instead returned
            ' False after 20 seconds, nothing would be thrown and Assert.Throws would fail.
            Dim ex = Assert.Throws(Of AggregateException)(Function() load.Wait(20000))
            Assert.IsType(Of InstrumentTimeoutException)(ex.InnerException)
            generator.CloseSession()
        End Using
    End Sub

    <Fact>
    Public Sub HandheldSetsLmrPatternByName()
        Using device As New FakeInstrument("Rendalor,S412E,SN1,V2.00")
            ' The list reply pairs an index with each name. Selecting 16QAM must send its index,
            ' 2, not the name.
            device.Replies(":SOURce:DM:PATTern:LIST?") = "1: QPSK,2: 16QAM"
            Dim generator As New Rendalor_Handheld_SH(InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port)
            generator.OpenSession(2000)
            Try
                generator.LMR_SetModulationPattern("16QAM")
            Finally
                generator.CloseSession()
            End Try
            Assert.Contains(":SOURce:DM:PATTern 2", device.Received)
        End Using
    End Sub

    ' The DRO initialisation state as the generator spells it: "Closing Loops" and its numbers.
    <Fact>
    Public Sub DroInitializationStatusReadsClosingLoops()
        Using device As New FakeInstrument("Rendalor,MG36221A,SN1,V1.00")
            ' The asserted result is tied to this exact reply text, so changing the text means
            ' changing the expected value too.
            device.Replies("sour:rosc:lno:init:stat?") = "Closing Loops 1 2 3 4 5"
            ' The cast to Rendalor_MG36200x is what makes GetDROInitializationStatus reachable on
            ' the created generator.
            Dim generator = CType(SignalGeneratorFactory.Create(SignalGeneratorFactory.ModelNumber.Rendalor_MG36200x, InstrumentObject.HWInterfaceType.TcpipSocket, "127.0.0.1::" & device.Port), Rendalor_MG36200x)
            generator.OpenSession(2000)
            Try
                ' 4S is a Short literal.
                Assert.Equal(4S, generator.GetDROInitializationStatus())
            Finally
                generator.CloseSession()
            End Try
        End Using
    End Sub
End Class
