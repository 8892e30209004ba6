Imports Rendalor.Instrument
Imports Rendalor.Instrument.SpectrumAnalyzer

Public Class SpectrumAnalyzerFactoryTests
    <Fact>
    Public Sub FactoryCreatesAnalyzerByModelThatWorksInSimulation()
        Dim factory As IInstrumentFactory = New SpectrumAnalyzerFactory()
        Dim analyzer = factory.CreateIInstrument("ms2830a", InstrumentObject.HWInterfaceType.Gpib, "18")
        Assert.IsType(Of Rendalor_MS2830x)(analyzer)
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "18"))

        analyzer.OpenSession(simulate:=True)
        Dim startFreq As Decimal = DirectCast(analyzer, ISpectrumAnalyzer).GetStartFreq()
        Assert.InRange(startFreq, 3D, 50000000000D)
        analyzer.CloseSession()
    End Sub
End Class
