/*
 * Runs one test method from each test library against a scripted analyser. Each test first tells
 * the station's DUT how to answer queries, adds the test's database rows, and invokes the method
 * on the DUT's thread. It then checks the returned code (-1 pass, 0 fail) and what the executive
 * and the DUT recorded. The executive's activity text is each assertion's message, so a failure
 * shows the log.
 */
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
        /// <summary>
        /// xunit builds a new class instance for each test, so each test has its own station,
        /// database file and service port.
        /// </summary>
        private readonly Station _station = new Station();

        public void Dispose() => _station.Dispose();

        [Fact]
        public void Power_VCOCalibration_WaitsForTemperatureTriggersTheCalibrationAndPasses()
        {
            // This is the temperature the library reads when it polls; the test expects it to be
            // reported as the required temperature.
            _station.Dut.Answers[":SYSTem:INTernal:TEMperature?"] = q => "41.5";
            // No sweep fields are given, so the spec row gets only limits and units. One prompt
            // gives one setup.
            long test = _station.AddTest(101, "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.Calibration", "VCOCalibration", "40,1", null, "Let the DUT warm up");

            int result = _station.Invoke("Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary.Calibration", "VCOCalibration", test);

            Assert.True(result == -1, _station.Executive.ActivityText);   // PASS
            // The single setup prompt was shown exactly once.
            Assert.Equal(new[] { "Let the DUT warm up" }, _station.Executive.Prompts.ToArray());
            Assert.Contains("SYSTem:VCOCalibration:TRIGger", _station.Dut.Commands);
            Assert.Contains("DUT is at required temperature", _station.Executive.ActivityText);
        }

        [Fact]
        public void AuxFeatures_SelfTest_FailsOnTheErrorCountTheAnalyserReports()
        {
            // The self-test query returns an error count of 3, which must turn the result into
            // FAIL.
            _station.Dut.Answers["*TST?"] = q => "3";
            long test = _station.AddTest(301, "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification", "SelfTest", "", null);

            int result = _station.Invoke("Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll",
                "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification", "SelfTest", test);

            Assert.True(result == 0, _station.Executive.ActivityText);    // FAIL
            Assert.Contains(":SYSTem:PRESet", _station.Dut.Commands);
            Assert.Contains("*TST?", _station.Dut.Commands);
        }

        /// <summary>An SCPI block of comma-separated values with its #-header, as the analyser sends one.</summary>
        private static string Block(params string[] values)
        {
            // Example: the values "1" and "2" give the data "1,2", which has length 3.
            string data = string.Join(",", values);
            // This is the IEEE 488.2 definite-length form: '#', the number of digits in the
            // length, the length, then the data. For "1,2" that is "#1", "3", then the data:
            // "#131,2". The factory-cal test's three frequencies join to 31 characters and so get
            // the header "#231".
            return "#" + data.Length.ToString().Length + data.Length + data;
        }

        /// <summary>
        /// The analyser as the list-mode tests drive it: a 1 MHz to 8 GHz span, discrete list mode after
        /// FRC/DFQ/DFD, and one sweep giving these frequencies (Hz) and trace values.
        /// </summary>
        private void ListModeAnalyser(string[] frequenciesHz, string[] trace)
        {
            // The lambda captures this state across commands: the count of DFQ points since the
            // last FRC, and whether DFD has switched on list mode.
            int points = 0;
            bool listMode = false;
            _station.Dut.Responder = command =>
            {
                // FRC clears the list, each "DFQ ..." adds a point and DFD turns list mode on.
                // After that, the sweep type and point count queries answer FSEGM and the DFQ
                // count instead of LIN and 201.
                if (command == "FRC") { points = 0; listMode = false; }
                else if (command.StartsWith("DFQ ")) points++;
                else if (command == "DFD") listMode = true;
                else if (command.Contains(":SWEep:TYP?")) return listMode ? "FSEGM" : "LIN";
                else if (command.Contains(":SWEep:POINt?")) return listMode ? points.ToString() : "201";
                // Every other command gets null from this responder.
                return null;
            };
            // Both the ":SENSe" and ":SENSe1" forms are answered with a 1 MHz start and an 8 GHz
            // stop.
            foreach (string channel in new[] { "", "1" })
            {
                _station.Dut.Answers[":SENSe" + channel + ":FREQuency:STARt?"] = q => "1000000";
                _station.Dut.Answers[":SENSe" + channel + ":FREQuency:STOP?"] = q => "8000000000";
            }
            // The frequency list and the formatted trace come back as blocks, one value per test
            // point, in order.
            _station.Dut.Answers[":SENS1:FREQ:DATA?"] = q => Block(frequenciesHz);
            _station.Dut.Answers[":CALCulate1:DATA:FDATa?"] = q => Block(trace);
        }

        [Fact]
        public void RFPerformance_VerifyVNAFactoryCal_SweepsTheTestPointListAndChecksTheTraceAgainstItsLimits()
        {
            // Against the -40 to -10 limits, -21.5 and -18.25 pass, while -3.5 at 5 GHz lies above
            // the upper limit.
            ListModeAnalyser(new[] { "100000000", "1000000000", "5000000000" }, new[] { "-21.5", "-18.25", "-3.5" });
            const string library = "Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary.dll";
            const string className = "Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary.Verification";
            long test = _station.AddTest(201, library, className, "VerifyVNAFactoryCal", "1,10,0,5,1000,0", "1,'MHz',8000,'MHz','S11'", "Connect the factory cal kit");
            _station.AddTestPoints(test, "MHz", new[] { 100.0, 1000.0, 5000.0 }, upper: -10, lower: -40);

            int result = _station.Invoke(library, className, "VerifyVNAFactoryCal", test);

            Assert.True(result == 0, _station.Executive.ActivityText);   // FAIL: 5 GHz lies above the -10 dB limit
            // The test points, in MHz, are each sent as one DFQ in sequence order.
            Assert.Equal(new[] { "DFQ 100 MHZ", "DFQ 1000 MHZ", "DFQ 5000 MHZ" }, _station.Dut.Commands.Where(c => c.StartsWith("DFQ")).ToArray());
            Assert.Contains("5000 MHz data point is out of tolerance on upper limit", _station.Executive.ActivityText);
            Assert.DoesNotContain("1000 MHz data point is out of tolerance", _station.Executive.ActivityText);
        }

        [Fact]
        public void AuxFeatures_MechanicalStabilityComplexLimits_FailsOnlyOnThePointOutsideItsLimits()
        {
            // With limits of ±0.5, 0.12 at 1 GHz passes and 0.9 at 2 GHz lies above the upper
            // limit, so exactly one point is out.
            ListModeAnalyser(new[] { "1000000000", "2000000000" }, new[] { "0.12", "0.9" });
            _station.Executive.PromptAnswer = 6;   // Yes: the limits are predefined
            const string library = "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll";
            const string className = "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification";
            // scales, reference, IFBW, REFL, CONT, 1 port, trace 1, no wait, 0.5 dB / 10 deg segments over 1-9 GHz
            long test = _station.AddTest(302, library, className, "MechanicalStabilityComplexLimits", "1,5,0,5,1000,REFL,CONT,1,1,0,0.5,1:9,10,1:9",
                "1,'MHz',8000,'MHz','S11'", "Connect the cable", "Flex the cable");
            _station.AddTestPoints(test, "MHz", new[] { 1000.0, 2000.0 }, upper: 0.5, lower: -0.5);

            int result = _station.Invoke(library, className, "MechanicalStabilityComplexLimits", test);

            string activity = _station.Executive.ActivityText;
            Assert.True(result == 0, activity);   // FAIL
            Assert.Contains("2000 MHz data point is out of tolerance on upper limit", activity);
            Assert.DoesNotContain("1000 MHz data point is out of tolerance", activity);
            Assert.Contains("Total number of frequency points which are out of tolerance = 1", activity);
        }

        [Fact]
        public void AuxFeatures_DriftComplexLimits_SkipsATestPointAboveTheMaximumTestFrequencyAndPasses()
        {
            _station.Dut.Answers[":SYSTem:INTernal:TEMperature?"] = q => "41.5";
            ListModeAnalyser(new[] { "1000000000", "2000000000" }, new[] { "0.12", "0.2" });
            const string library = "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.dll";
            const string className = "Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary.Verification";
            // scales, reference, IFBW, no smoothing, REFL, CONT, 1 port, trace 1 (magnitude) / 2 (phase), no waits, 0.5 dB / 10 deg over 1-9 GHz, no phase compensation
            const string stimulas = "1,5,0,5,1000,0,REFL,CONT,1,{0},0,0,0,0,0.5,1:9,10,1:9,false";
            // The two rows share one stimulus template and differ only in the trace number filled
            // in at {0}. Only the magnitude test has a prompt.
            long magnitude = _station.AddTest(303, library, className, "DriftComplexLimits", string.Format(stimulas, 1), "1,'MHz',8000,'MHz','S11'", "Connect the short");
            long phase = _station.AddTest(304, library, className, "DriftComplexLimits", string.Format(stimulas, 2), "1,'MHz',8000,'MHz','S11'");
            _station.AddTestPoints(magnitude, "MHz", new[] { 1000.0, 2000.0 }, upper: 0.5, lower: -0.5);
            // Initialize sets the sweep up from the first test's points (two); the second test lists a 9 GHz point, above the 8 GHz stop, between them
            _station.AddTestPoints(phase, "MHz", new[] { 1000.0, 9000.0, 2000.0 }, upper: 0.5, lower: -0.5);

            // Both test IDs go to a single invocation, so one call of the method runs both tests.
            int result = _station.Invoke(library, className, "DriftComplexLimits", magnitude, phase);

            string activity = _station.Executive.ActivityText;
            Assert.True(result == -1, activity);   // PASS
            // Both tests report 0.2 at 2000 MHz as their worst case (0.12 and 0.2 both lie within
            // ±0.5), so the line appears twice.
            Assert.Equal(2, activity.Split('\n').Count(l => l.StartsWith("Worst case result = 0.2 (deg), at 2000 MHz")));
            // The 9 GHz point produces no line of its own.
            Assert.DoesNotContain("9000 MHz data point", activity);
        }
    }
}
