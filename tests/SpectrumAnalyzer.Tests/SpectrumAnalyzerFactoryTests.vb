Imports Rendalor.Instrument
Imports Rendalor.Instrument.SpectrumAnalyzer

Public Class SpectrumAnalyzerFactoryTests
    <Fact>
    Public Sub FactoryCreatesAnalyzerByModelThatWorksInSimulation()
        Dim factory As IInstrumentFactory = New SpectrumAnalyzerFactory()
        ' The lower-case model text must still map to Rendalor_MS2830x, and unknown text gives
        ' Nothing.
        Dim analyzer = factory.CreateIInstrument("ms2830a", InstrumentObject.HWInterfaceType.Gpib, "18")
        Assert.IsType(Of Rendalor_MS2830x)(analyzer)
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "18"))

        analyzer.OpenSession(simulate:=True)
        ' The simulated start frequency is not pinned. It only has to fall between 3 and
        ' 50000000000 as a Decimal.
        Dim startFreq As Decimal = DirectCast(analyzer, ISpectrumAnalyzer).GetStartFreq()
        Assert.InRange(startFreq, 3D, 50000000000D)
        analyzer.CloseSession()
    End Sub

    ''' <summary>An MS266xx whose completion-waited writes are kept.</summary>
    Private Class RecordingMS266xx
        Inherits Rendalor_MS266xx
        ''' <summary>
        ''' Commands are appended in call order, so Last() is the most recent one sent.
        ''' </summary>
        Public ReadOnly Sent As New List(Of String)
        Public Sub New()
            MyBase.New(InstrumentObject.HWInterfaceType.Gpib, "18")
        End Sub
        ''' <summary>
        ''' This override replaces the device write entirely, so the analyzer works without an open
        ''' session and nothing leaves the process.
        ''' </summary>
        Protected Overrides Sub WriteOPC(ByVal command As String, Optional ByVal timeoutInSeconds As Integer = 60)
            Sent.Add(command)
        End Sub
    End Class

    <Fact>
    Public Sub TriggerSweepStartsASingleSweep()
        Dim analyzer As New RecordingMS266xx()
        ' Single sweep mode is set first. Only the last command is asserted, so what SetSweepMode
        ' itself sends is left unchecked.
        analyzer.SetSweepMode(SpectrumAnalyzer_Base.SweepModeEnum.Single_Sweep)
        analyzer.TriggerSweep()
        ' TriggerSweep must end by sending :INITiate:IMMediate through WriteOPC. A command sent
        ' through any other write method would not appear in Sent.
        Assert.Equal(":INITiate:IMMediate", analyzer.Sent.Last())
    End Sub
End Class

Public Class HandheldSpectrumAnalyzerTests
    ''' <summary>A handheld whose queries are answered from a table and whose writes are kept.</summary>
    Private Class ScriptedHandHeld
        Inherits Rendalor_HandHeld_SH
        ''' <summary>
        ''' Keys must match the driver's query text exactly. A command without a key makes the
        ''' dictionary throw KeyNotFoundException, so a changed query string surfaces at once.
        ''' </summary>
        Public ReadOnly Replies As New Dictionary(Of String, String)
        Public ReadOnly Sent As New List(Of String)
        Public Sub New()
            MyBase.New(InstrumentObject.HWInterfaceType.Gpib, "18")
        End Sub
        ''' <summary>
        ''' With Write and Query both overridden, the handheld methods run without any session.
        ''' </summary>
        Protected Overrides Sub Write(ByVal command As String)
            Sent.Add(command)
        End Sub
        Protected Overrides Sub Query(ByVal command As String, ByRef responseString As String)
            responseString = Replies(command)
        End Sub
    End Class

    <Fact>
    Public Sub SimulatedTraceHasTheRequestedPointCount()
        Dim analyzer As New Rendalor_Handheld(InstrumentObject.HWInterfaceType.Gpib, "18")
        analyzer.OpenSession(simulate:=True)
        ' The returned array must hold exactly the 5 points requested.
        Assert.Equal(5, analyzer.GetTraceDataParsed("TRACE1", 5).Length)
        analyzer.CloseSession()
    End Sub

    <Fact>
    Public Sub SpuriousEmissionReadsEveryEntry()
        Dim analyzer As New ScriptedHandHeld()
        Dim entries As New List(Of String)
        ' Each of the eight entries has four fields: level -50-j, frequency 1000+j, a 0, and a
        ' verdict. Only j=5 gets FAIL. For j=7 that gives level -57 and frequency 1007.
        For j As Integer = 0 To 7
            entries.Add(String.Join(",", -50 - j, 1000 + j, 0, If(j = 5, "FAIL", "PASS")))
        Next
        ' The reply is one flat list of 32 comma-separated fields, which the driver has to regroup
        ' into entries of four.
        analyzer.Replies(":FETCh:RF:EMISsion?") = String.Join(",", entries)
        Dim result = analyzer.EVDO_GetSpuriousEmission()
        ' Index 7 is the last entry, so a parse that stops early or misaligns a group fails here.
        Assert.Equal(-57D, result.Level(7))
        Assert.Equal(1007D, result.Frequency(7))
        ' A single FAIL among the eight entries must make the overall verdict false.
        Assert.False(result.OverallPass)
    End Sub

    <Fact>
    Public Sub BatteryInfoReportsEachBatterysCharge()
        Dim analyzer As New ScriptedHandHeld()
        ' Counting comma-separated fields, with the <PW> tag sharing the first, the charges 80 and
        ' 40 asserted below are the fifth and ninth.
        analyzer.Replies(":SENSe:BASe:BATTeryinfo?") = "<PW> 1, 1, 0, 0, 80, 1, 0, 0, 40"
        Dim info As New Rendalor_HandHeld_SH.BatteryInformationSonic()
        ' GetBatteryInfoSonic fills the object passed in and returns True when it succeeds.
        Assert.True(analyzer.GetBatteryInfoSonic(info))
        Assert.Equal(80, info.PercentChargeRemaining1)
        Assert.Equal(40, info.PercentChargeRemaining2)
    End Sub

    <Fact>
    Public Sub PimSensorTemperatureIsQueried()
        Dim analyzer As New ScriptedHandHeld()
        ' The sensor number follows the query after a space, so sensor 2 is asked for as
        ' TEMPerature:SENSor? 2.
        analyzer.Replies("SENSe:PIManalyzer:TEMPerature:SENSor? 2") = "31.5"
        Assert.Equal(31.5, analyzer.PIM_GetSensorTemperature(2))
    End Sub
End Class
