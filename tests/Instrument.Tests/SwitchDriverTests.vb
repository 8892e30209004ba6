Imports Rendalor.Instrument
Imports Rendalor.Instrument.SwitchDriver

Public Class SwitchDriverTests
    <Fact>
    Public Sub FactoryCreatesDriverByModelAndNothingForUnknown()
        Dim factory As IInstrumentFactory = New SwitchDriverFactory()
        Assert.IsType(Of Rendalor_MN63A)(factory.CreateIInstrument("mn63a", InstrumentObject.HWInterfaceType.Gpib, "5"))
        Assert.IsType(Of Agilent_11713x)(factory.CreateIInstrument("11713B", InstrumentObject.HWInterfaceType.Gpib, "5"))
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "5"))
    End Sub
End Class
