using System;
using PowerSensorWrapper;
using Xunit;

public class RendalorSensorsTests
{
    // The native sensor driver (rendalorsensors_32.dll) does not exist here: opening a sensor reaches it and fails to load it.
    [Fact]
    public void OpeningASensorCallsTheNativeDriver()
    {
        Assert.Throws<DllNotFoundException>(() => new rendalorsensors("USB0::0x0B5B::0xFFE0::123::INSTR", true, false));
    }
}
