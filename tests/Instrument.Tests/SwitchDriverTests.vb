Imports Rendalor.Instrument
Imports Rendalor.Instrument.SwitchDriver

Public Class SwitchDriverTests
    <Fact>
    Public Sub FactoryCreatesDriverByModelAndNothingForUnknown()
        ' Model lookup ignores case, since "mn63a" yields the MN63A driver, and an unknown model
        ' returns Nothing rather than throwing.
        Dim factory As IInstrumentFactory = New SwitchDriverFactory()
        Assert.IsType(Of Rendalor_MN63A)(factory.CreateIInstrument("mn63a", InstrumentObject.HWInterfaceType.Gpib, "5"))
        Assert.IsType(Of Agilent_11713x)(factory.CreateIInstrument("11713B", InstrumentObject.HWInterfaceType.Gpib, "5"))
        Assert.Null(factory.CreateIInstrument("XYZ", InstrumentObject.HWInterfaceType.Gpib, "5"))
    End Sub

    <Fact>
    Public Sub SimulatedDriverAnswersItsOwnIdentityAndReadings()
        Dim rows As New List(Of List(Of Object)) From {New List(Of Object) From {"MN63A", "Gpib", "5"}}
        ' GetSwitchDrivers takes rows of model, interface type name and address.
        Dim driver = CType(SwitchDriverFactory.GetSwitchDrivers(rows)(0), Rendalor_MN63A)
        driver.OpenSession(, True)
        Dim idn As String = Nothing
        driver.IdentityQuery(idn)
        ' In simulation this driver answers a fixed identity that names a different model from its
        ' own.
        Assert.Equal("Agilent,11713B,12345678,V0.00", idn)
        driver.SetAttenuationLevel(30.0F)
        ' The reply has spaces around the number and must still parse as 30.
        driver.SimulationStringResponse = " 30 "
        Assert.Equal(30, driver.GetAttenuationLevel())
        driver.CloseSession()
    End Sub
End Class
