Imports Rendalor.Instrument
Imports HW = Rendalor.Instrument.InstrumentObject.HWInterfaceType

' The GPIB wait pumps Mono's WinForms (Application.DoEvents) and the tree nodes set WinForms colours:
' one test at a time, as in the other WinForms test assemblies.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests in this assembly run one at a time, so the process-wide VISANS_RESOURCES variable set by
''' one test here is never seen by another test running alongside it.
''' </summary>
Public Class InstrumentObjectTests

    ''' <summary>
    ''' With True as the second argument the session opens without any device, and the identity
    ''' query answers the fixed text SIMULATION.
    ''' </summary>
    <Fact>
    Public Sub SimulatedSessionOnBaseObjectAnswersAndCloses()
        ' The executive opens plain instrument objects this way in its Simulation mode.
        Dim inst As New InstrumentObject(HW.Gpib, "7")
        ' The omitted first argument is the one other tests pass as 2000 or 60000.
        inst.OpenSession(, True)
        Assert.True(inst.IsSessionOpen)
        Dim response As String = Nothing
        inst.SendQueryCommand("*IDN?", response)
        Assert.Equal("SIMULATION", response)
        inst.CloseSession()
        Assert.False(inst.IsSessionOpen)
        ' Dispose follows CloseSession; the assertion just above checks that closing alone already
        ' clears IsSessionOpen.
        inst.Dispose()
    End Sub

    <Fact>
    Public Sub SocketSessionParsesIdentityAndQueries()
        ' The FakeInstrument listens on a local port, and "host::port" is the address form that
        ' TcpipSocket turns into a TCPIP0::host::port::SOCKET resource.
        Using device As New FakeInstrument()
            Dim inst As New InstrumentObject(HW.TcpipSocket, "127.0.0.1::" & device.Port)
            ' Nothing below sends *IDN?, yet the identity fields and OPCSupported are checked, so
            ' opening a real session queries and parses the identity itself.
            inst.OpenSession(2000)
            ' Try/Finally closes the session even when an assertion fails, before Using disposes
            ' the device.
            Try
                Assert.True(inst.OPCSupported)
                ' The expected values are the FakeInstrument's default identity reply split at its
                ' commas.
                Assert.Equal({"Maker", "MODEL9", "SN123", "1.0"}, {inst.Manufacturer, inst.ModelNumber, inst.SerialNumber, inst.Version})
                Dim response As String = Nothing
                inst.SendQueryCommand("FREQ?", response)
                Assert.Equal("12345", response)
            Finally
                inst.CloseSession()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FindInstrumentListsVisaStandInResourcesAndSessionsTalkOverTcp()
        Using device As New FakeInstrument()
            Dim socketName As String = "TCPIP0::127.0.0.1::" & device.Port & "::SOCKET"
            ' Entries are resourceName=host:port, separated by semicolons. Both entries point at
            ' the same FakeInstrument, so the GPIB and TCP/IP sessions below talk to one socket.
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", "GPIB0::7::INSTR=127.0.0.1:" & device.Port & ";" & socketName & "=127.0.0.1:" & device.Port)
            Try
                Dim names As String() = Nothing
                ' FindInstrument filters the listed names by interface type. Gpib yields only the
                ' GPIB name, Tcpip only the socket name, and Usb returns False because no USB
                ' resource is listed.
                Assert.True(InstrumentObject.FindInstrument(HW.Gpib, names))
                Assert.Equal({"GPIB0::7::INSTR"}, names)
                Assert.True(InstrumentObject.FindInstrument(HW.Tcpip, names))
                Assert.Equal({socketName}, names)
                Assert.False(InstrumentObject.FindInstrument(HW.Usb, names))

                ' A GPIB instrument, and a VISA socket resource (its session sets SuppresEndEn).
                For Each inst As InstrumentObject In {New InstrumentObject("GPIB0::7::INSTR"), New InstrumentObject(HW.Tcpip, "127.0.0.1::" & device.Port)}
                    ' The first object is built from a full resource name and the second from a
                    ' type plus an address, and both must open through the mapping above.
                    inst.OpenSession(2000)
                    Try
                        Assert.True(inst.OPCSupported)
                        Assert.Equal("MODEL9", inst.ModelNumber)
                        inst.SendWriteCommand("OUTP ON")
                        Dim response As String = Nothing
                        inst.SendQueryCommand("FREQ?", response)
                        Assert.Equal("12345", response)
                        ' On GPIB this waits for the service request of the reply.
                        inst.SendQueryMAVCommand("FREQ?", response)
                        Assert.Equal("12345", response)
                    Finally
                        inst.CloseSession()
                    End Try
                Next
                ' Received holds every write the device got from either session, so a single match
                ' is enough here.
                Assert.Contains("OUTP ON", device.Received)
            Finally
                ' Clearing the variable in Finally keeps the mapping from reaching later tests in
                ' this process.
                Environment.SetEnvironmentVariable("VISANS_RESOURCES", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ResourceNamesRoundTripAndUnsupportedTypesThrow()
        ' Each case is (type, address, resource name). Construct builds the third from the first
        ' two, and Deconstruct must give them back. For example, (Serial, "12") becomes
        ' "ASRL12::INSTR" and then Serial, "12" again, so port numbers with two digits survive the
        ' round trip.
        Dim cases = {(HW.Gpib, "10", "GPIB0::10::INSTR"),
                     (HW.TcpipSocket, "host::5025", "TCPIP0::host::5025::SOCKET"),
                     (HW.Usb, "0x1::0x2::SN1", "USB0::0x1::0x2::SN1::INSTR"),
                     (HW.Serial, "3", "ASRL3::INSTR"),
                     (HW.Serial, "12", "ASRL12::INSTR")}
        For Each c In cases
            Assert.Equal(c.Item3, InstrumentObject.ConstructResourceName(c.Item1, c.Item2))
            Dim type As HW
            Dim address As String = Nothing
            InstrumentObject.DeconstructResourceName(c.Item3, type, address)
            Assert.Equal((c.Item1, c.Item2), (type, address))
        Next
        ' A TCP/IP address carrying a port names a socket resource.
        Assert.Equal("TCPIP0::host::5025::SOCKET", InstrumentObject.ConstructResourceName(HW.Tcpip, "host::5025"))
        ' Pxi has no resource-name form here, so ConstructResourceName throws ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() InstrumentObject.ConstructResourceName(HW.Pxi, "1"))
    End Sub

    <Fact>
    Public Sub ParseIdnSplitsFieldsAndLeavesAllEmptyWithoutCommas()
        Dim m, model, sn, ver As String
        ' Fields are trimmed, quotes are dropped and text from a slash onward is cut. So "
        ' MODEL9/B " gives "MODEL9", """SN1""" gives "SN1" and " 2.0/" gives "2.0".
        InstrumentObject.ParseIDNResponse("Maker, MODEL9/B ,""SN1"", 2.0/", m, model, sn, ver)
        Assert.Equal({"Maker", "MODEL9", "SN1", "2.0"}, {m, model, sn, ver})
        ' A reply without commas sets all four outputs to Nothing, overwriting the values left by
        ' the call above.
        InstrumentObject.ParseIDNResponse("SIMULATION", m, model, sn, ver)
        Assert.Equal(New String() {Nothing, Nothing, Nothing, Nothing}, {m, model, sn, ver})
    End Sub
End Class
