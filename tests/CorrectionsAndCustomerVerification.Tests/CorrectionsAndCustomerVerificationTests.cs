using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using PowerRFAux.Tests;
using Xunit;
using AssetDetails = Rendalor.TestLibrary.Common.Rendalor.Services.AssetDetails;

namespace CorrectionsAndCustomerVerification.Tests
{
    /// <summary>
    /// One test method of the corrections library and one of the customer-verification library, run
    /// in Simulation mode the way the executive runs a DB test row (the library loaded from the program
    /// folder, the class by name, the three-argument constructor, the parameterless method, Dispose).
    /// </summary>
    public class CorrectionsAndCustomerVerificationTests : IDisposable
    {
        private const string Corrections = "Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary";
        private const string CustomerVerification = "Rendalor.TestLibrary.BenchtopVNACustomerVerificationTestLibrary";
        private readonly Station _station = new Station();

        public void Dispose() => _station.Dispose();

        /// <summary>An IEEE 488.2 definite-length block of comma-separated values, as the analyser sends trace data.</summary>
        private static string Block(params double[] values)
        {
            string data = string.Join(",", values.Select(v => v.ToString("R", CultureInfo.InvariantCulture)));
            return "#" + data.Length.ToString(CultureInfo.InvariantCulture).Length + data.Length + data;
        }

        /// <summary>A production test row of the station's model with its spec (limits, 1-3 GHz band) and its prompts.</summary>
        private long AddTest(long testID, string measurement, string stimulas, double lower, double upper, params string[] prompts)
        {
            _station.Insert("Tests", "TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupID,TestListModID,TestFlowID,ResultTypeID,Stimulas",
                testID + ",'" + measurement + "','" + measurement + "','Verification','" + measurement + " measurement',1,1,1,1,'" + stimulas + "'");
            _station.Insert("Specifications", "SpecsID,TestID,TestSpecUpperLimit,TestSpecLowerLimit,SpecUnits,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,SParameter",
                testID + "," + testID + "," + upper + "," + lower + ",'dB',1000,'MHz',3000,'MHz','S11'");
            _station.Insert("ModelSpecsJoin", "ModelID,SpecsID,ProductionTest,ProductionSequence", "1," + testID + ",True," + testID);
            for (int i = 0; i < prompts.Length; i++)
            {
                long setupID = testID * 10 + i;
                _station.Insert("TestSetup", "SetupID,SetupDescription,Prompt", setupID + ",'Setup','" + prompts[i] + "'");
                _station.Insert("TestSetupJoin", "TestID,SetupID,SetupSequence", testID + "," + setupID + "," + (i + 1));
                _station.Executive.Assets[setupID] = new List<AssetDetails>();   // the setup needs no station asset
            }
            return testID;
        }

        [Fact]
        public void Corrections_RawDirSourceMatch_PassesOnTheInBandDirectivity()
        {
            // Directivity over source match at 1, 2, 3 and 4 GHz: 40, 60, 34 and 20 dB. The 4 GHz
            // point lies outside the spec band (1-3 GHz) and is not judged.
            _station.Dut.Answers[":SENSe1:CORRection:STATe?"] = q => "1";
            _station.Dut.Answers[":SENS1:FREQ:DATA?"] = q => Block(1e9, 2e9, 3e9, 4e9);
            _station.Dut.Answers[":SENS1:CORR:COEF? ED1"] = q => Block(0.01, 0, 0.001, 0, 0.02, 0, 0.1, 0);
            _station.Dut.Answers[":SENS1:CORR:COEF? ES1"] = q => Block(1, 0, 1, 0, 1, 0, 1, 0);
            long test = AddTest(401, "Raw Directivity", @"4,0,0,ED1,ES1,C:\Cal,Factory.chx,0,0", 30, 60);

            int result = _station.Invoke(Corrections + ".dll", Corrections + ".Verification", "RawDirSourceMatch", test);

            Assert.True(result == -1, _station.Executive.ActivityText);   // PASS (NoErrorCode)
            Assert.Contains("Verification (Raw Directivity measurement)", _station.Executive.Charts);
            Assert.DoesNotContain("out of tolerance", _station.Executive.ActivityText);
        }

        [Fact]
        public void Corrections_SmartCalibration4Port_KeepsTheStimulusOrientation()
        {
            _station.Dut.Answers[":SENSe1:CORRection:COLLect:METHod?"] = q => "SMAR4";
            _station.Dut.Answers[":SENSe1:CORRection:COLLect:METHod:TYPE?"] = q => "FULL4";
            _station.Dut.Answers[":SENSe1:CORRection:COLLect:ECAL:ORI?"] = q => "A2B1,D3C4";
            _station.Dut.Answers[":SENSe1:CORRection:COLLect:ECAL:STATus?"] = q => "4";   // module lost: the cal ends
            long test = AddTest(402, "SmartCal", @"3,1000,0,0,A2B1,D3C4,False,C:\Cal,REPLACEME.chx,0,0", 0, 0, "Connect the SmartCal module");
            _station.Executive.Assets[test * 10].Add(new AssetDetails { ModelNumber = "MS46524B", InterfaceType = 6, Address = "127.0.0.1" });

            _station.Invoke(Corrections + ".dll", Corrections + ".CalibrationAutoBot", "SmartCalibration_4Port", test);

            Assert.Equal(":SENSe1:CORRection:COLLect:ECAL:ORI A2B1,D3C4",
                _station.Dut.Commands.Last(c => c.StartsWith(":SENSe1:CORRection:COLLect:ECAL:ORI ")));
        }

        [Fact]
        public void CustomerVerification_DeviceMeasurement_RecordsTheLargestTraceValue()
        {
            _station.Dut.Answers[":SENSe1:CORRection:STATe?"] = q => "1";
            _station.Dut.Answers[":SENSe1:SWEep:TYP?"] = q => "LIN";
            _station.Dut.Answers[":SENSe1:SWEep:POINt?"] = q => "3";
            // Linear magnitude and phase pairs of the active trace at 1, 2 and 3 GHz.
            _station.Dut.Answers[":CALCulate1:DATA:FDATa?"] = q => Block(0.5, 10, -0.9, 20, 0.2, 30);
            long test = AddTest(901, "S21 Mag", @"3,-10,10,0,5,1000,12,C:\Cal\Kit.chx,2", -999, 999,
                "Connect the verification standard", "Press OK to measure");
            _station.Insert("TestPointSet", "SetID,TestID", "1," + test);
            for (int i = 1; i <= 3; i++)
                _station.Insert("TestPoints", "TestPointID,SetID,TestPointSequence,Reported,IsCurrent,Parameter1,Parameter1Unit", i + ",1," + i + ",True,True," + i * 1000 + ",'MHz'");

            int result = _station.Invoke(CustomerVerification + ".dll", CustomerVerification + ".Verification", "DeviceMeasurement", test);

            Assert.True(result == -1, _station.Executive.ActivityText);   // PASS (TestPass)
            Assert.Equal(new[] { "Connect the verification standard", "Press OK to measure" }, _station.Executive.Prompts.ToArray());
            Assert.Contains(":DISPlay:WINDow1:SPLit R2C2", _station.Dut.CommandText);          // 2 rows and 2 columns
            Assert.Contains(":CALCulate1:PARameter1:FORMat LINPH", _station.Dut.CommandText);   // linear magnitude and phase
            Assert.Contains(":SENSe1:HOLD:FUNCtion SING", _station.Dut.CommandText);            // single sweep
            Assert.Contains("Verification (S21 Mag measurement)", _station.Executive.Charts);
        }
    }
}
