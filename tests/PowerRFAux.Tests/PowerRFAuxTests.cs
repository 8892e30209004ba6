using System;
using System.Linq;
using Xunit;

namespace PowerRFAux.Tests
{
    /// <summary>
    /// One test method of each library (power, RF performance, aux features) run in Simulation mode
    /// the way the executive runs a DB test row.
    /// </summary>
    public class PowerRFAuxTests : IDisposable
    {
        private readonly Station _station = new Station();

        public void Dispose() => _station.Dispose();

        [Fact]
        public void Power_VCOCalibration_WaitsForTemperatureTriggersTheCalibrationAndPasses()
        {
            _station.Dut.Answers[":SYSTem:INTernal:TEMperature?"] = q => "41.5";
            long test = _station.AddTest(101, "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.Calibration", "VCOCalibration", "40,1", null, "Let the DUT warm up");

            int result = _station.Invoke("Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.Calibration", "VCOCalibration", test);

            Assert.True(result == -1, _station.Executive.ActivityText);   // PASS
            Assert.Equal(new[] { "Let the DUT warm up" }, _station.Executive.Prompts.ToArray());
            Assert.Contains("SYSTem:VCOCalibration:TRIGger", _station.Dut.Commands);
            Assert.Contains("DUT is at required temperature", _station.Executive.ActivityText);
        }

        [Fact]
        public void AuxFeatures_SelfTest_FailsOnTheErrorCountTheAnalyserReports()
        {
            _station.Dut.Answers["*TST?"] = q => "3";
            long test = _station.AddTest(301, "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification", "SelfTest", "", null);

            int result = _station.Invoke("Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification", "SelfTest", test);

            Assert.True(result == 0, _station.Executive.ActivityText);    // FAIL
            Assert.Contains(":SYSTem:PRESet", _station.Dut.Commands);
            Assert.Contains("*TST?", _station.Dut.Commands);
        }
    }
}
