Imports Rendalor.Instrument
Imports Rendalor.Instrument.WaveformGenerator

Public Class WaveformGeneratorTests
    <Fact>
    Public Sub SimulatedGeneratorTakesCommandsAndAnswersQueries()
        ' CreateIInstrument returns IInstrument, and the cast to IWaveformGenerator exposes
        ' SetFreq and GetSyncState.
        Dim generator = CType(New WaveformGeneratorFactory().CreateIInstrument("33220A", InstrumentObject.HWInterfaceType.Gpib, "10"), IWaveformGenerator)
        Assert.IsType(Of Agilent_33220A)(generator)
        generator.OpenSession(, True)
        generator.SetFreq(1000D)
        ' In simulation GetSyncState parses this reply, so "ON" must map to State.ON.
        generator.SimulationStringResponse = "ON"
        Assert.Equal(InstrumentObject.State.ON, generator.GetSyncState())
        generator.CloseSession()
    End Sub
End Class
