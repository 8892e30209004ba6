using System;
using InstrumentDrivers;
using Xunit;

public class NorneliaTests
{
    // The native VNA driver (nornelia_32.dll) does not exist here: opening a session reaches it and fails to load it.
    [Fact]
    public void OpeningASessionCallsTheNativeDriver()
    {
        Assert.Throws<DllNotFoundException>(() => new nornelia("TCPIP0::127.0.0.1::INSTR", true, false));
    }
}
