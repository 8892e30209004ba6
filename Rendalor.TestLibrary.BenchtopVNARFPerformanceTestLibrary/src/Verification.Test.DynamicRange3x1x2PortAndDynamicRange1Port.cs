/*
 * Measures transmission dynamic range on a network analyzer. An initialize step recalls a
 * calibrated setup, averages several triggered sweeps per trace into an RMS floor in dB, and
 * appends the frequency array and the dynamic range values to args. The 2-port iterate step reads
 * those two entries back, keeps the band set by the spec row's start and stop frequencies, finds
 * the lowest dynamic range, and passes or fails it against the lower limit before saving and
 * reporting the data. The 1-port entry point goes through MultipleMeasurements, and its initialize
 * repeats the setup and averaging on one trace, with an optional timed pre-conditioning wait. Both
 * initialize methods and the iterate method read a comma-separated Stimulas field by position, so
 * the field order is shared between them.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Reflection;
using System.Data;
using System.IO;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using Rendalor.Instrument;
using Rendalor.TestLibrary.Common;
using Rendalor.Instrument.VectorNetworkAnalyzer;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification : Common
    {
        #region 3.0x1.x Dynamic Range
        /// <summary>
        /// Returns a ReturnCode as int. It is TestPassed only after every step finishes and both
        /// entries are appended to args. Any other exception is reported and becomes
        /// ConfigurationError, and the finally block hands the instrument to cleanup whatever
        /// happens.
        /// </summary>
        public int DynamicRange3x1x_2Port_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode retCode = ReturnCode.TestFailError;
            // Declared outside the try so the finally block can pass it to cleanup; it is still
            // null if a failure happens before the factory call.
            Rendalor_MS46000x myVNA = null;

            try
            {
                ProgressBar = 1;

                DataRow specDataRow = this.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription," +
                    "MeasurementDescription,GroupDescription,Stimulas,SParameter");

                // A missing spec row is turned into an exception so the shared catch reports it
                // like every other setup failure.
                if (specDataRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // Fields are read by position. Fields 0-2 are used below as accepted sweep point
                // counts, then 3 Y scale, 4 reference level, 5 reference position, 6 measurement
                // IF bandwidth, 7 power in dBm, 8 sweep count, and 9 and 10 the folder and file to
                // recall. Field 11 is read by the iterate step and field 12 is an optional flag.
                // Fewer than 11 fields, or a non-numeric one, throws and ends as a configuration
                // error.
                string[] conditions = Strings.Split(specDataRow["Stimulas"].ToString(), ",");

                Int64 startFreq = Convert.ToInt64(conditions[0].Trim());
                Int64 stopFreq = Convert.ToInt64(conditions[1].Trim());
                Int64 ifbw = Convert.ToInt64(conditions[2].Trim());
                float yScale = Convert.ToSingle(conditions[3].Trim());
                float refLevel = Convert.ToSingle(conditions[4].Trim());
                int refPos = Convert.ToInt32(conditions[5].Trim());
                Int64 dtIfbw = Convert.ToInt64(conditions[6].Trim());
                double powerLevelDbm = Convert.ToDouble(conditions[7].Trim());
                int dtSweeps = Convert.ToInt32(conditions[8].Trim());
                string dutCalPath = Convert.ToString(conditions[9].Trim());
                string dutCalFile = Convert.ToString(conditions[10].Trim());
                int conditionsLength = conditions.Length;
                // An empty SParameter falls back to S12; the value is only used in the power
                // branch, where S43 selects ports 3 and 4.
                string sParam = specDataRow["SParameter"].ToString().Trim();

                if (sParam == null || sParam == string.Empty)
                {
                    sParam = "S12";
                }
                ProgressBar += 3;

                // Cancelling the connection prompt stops before any instrument is touched; the
                // OperationCanceledException lands in the general catch and returns
                // ConfigurationError.
                if (base.ShowTestPrompt((uint)VNAWarningDialogType.ShowDynamicRangeConnection, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // Create an new VNA object instance
                VectorNetworkAnalyzerFactory.ModelNumber modelNum = default;
                // The revision is stripped before the lookup, and an unrecognized model throws.
                // The factory result is cast to the analyzer type this test drives, so a different
                // type would throw InvalidCastException.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), ref modelNum))
                {
                    myVNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNum, (VectorNetworkAnalyzer_Base.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                ReportActivity("Opening DUT session...");
                // The session must be open before any instrument call below.
                myVNA.OpenSession();

                ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                // Preset, then high isolation and phase compensation off, give a known baseline
                // before the saved state is recalled on top of it.
                myVNA.Preset(false);

                ReportActivity("Turning off High Isolation Mode...");
                myVNA.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity("Turning off Phase Compensation...");
                myVNA.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                // If field 10 is an absolute path, Path.Combine returns it and ignores field 9.
                string testSetupFileFullPath = Path.Combine(dutCalPath, dutCalFile);
                ReportActivity("Recall instrument state from file " + testSetupFileFullPath + " .");
                myVNA.RecallCalibrationFile(testSetupFileFullPath);

                // Only when a 13th field exists and equals HS must the recalled state have high
                // isolation on; otherwise the mode is not checked.
                if (conditionsLength > 12)
                {
                    if (conditions[12].Trim() == "HS")
                    {
                        ReportActivity("Checking DUT if High Isolation mode is ON...");
                        InstrumentObject.State highIsoModeState = myVNA.GetHighIsolationState(1);
                        if (highIsoModeState == InstrumentObject.State.OFF)
                        {
                            // The operator sees the message first, then the exception ends the run
                            // as a configuration error.
                            this.ShowExecMessage("DUT reported High Isolation OFF. Please check if transmission calibration has been run or setup properly", MsgBoxStyle.OkOnly, 0);
                            throw new OperationCanceledException("High Isolation Mode is OFF, please make sure to run transmission with High Isolation Mode ON");
                        }
                    }
                }

                ReportActivity("Checking Calibration Status...");
                // Calibration on channel 1 must report ON; any other state stops the test.
                InstrumentObject.State calState = myVNA.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + calState.ToString().Remove(0, 1) + "...");
                ProgressBar += 10;

                if (calState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + testSetupFileFullPath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    this.ShowExecMessage("DUT reported calibration state as OFF. Please make sure the transmission Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied please run transmission Calibration(s) on this instrument");
                }

                // Check if recalled calibration points match number of sweep points
                long sweepPoint = 0;

                // When fields 1 and 2 are both zero or less, field 0 is taken as the point count
                // without asking the instrument. Otherwise the instrument's count must equal one
                // of the three fields; for example, fields 201, 401 and 0 accept 201 or 401 points
                // and reject 1601.
                if (stopFreq > 0 || ifbw > 0)
                {
                    sweepPoint = myVNA.GetSweepPoint();
                    if (sweepPoint != startFreq && sweepPoint != stopFreq && sweepPoint != ifbw)
                    {
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine +
                            "Expected: " + startFreq + ", or " + stopFreq + ", or " + ifbw + " points, DUT returned: " + sweepPoint);
                    }
                }
                else
                {
                    sweepPoint = startFreq;
                }

                ProgressBar += 10;

                // Check if dut has segment, step and distribute sweep type and get segment count
                bool sweepType = false;
                ReportActivity("Checking Dut Sweep Type...");
                // Segmented sweeps need IF bandwidth set per segment, so this flag picks the
                // branch both when setting and when restoring bandwidth.
                if (myVNA.GetSweepType(1) == Rendalor_MS46000x.SweepType.Segment)
                {
                    sweepType = true;
                }

                // Get a list with string value of SParameter
                string[] sParamArray = { "S12", "S21" };

                // Create trace count based on the returned selected sParam values 
                ReportActivity("Setting DUT Trace count to " + sParamArray.Length + " ...");
                myVNA.SetTraceCount(1, sParamArray.Length);

                // Set Trace Display Layout
                ReportActivity("Setting DUT Trace Display format to 2 rows and 1 columnm...");
                myVNA.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R2C1);

                for (int traceIndex = 0; traceIndex < sParamArray.Length; traceIndex++)
                {
                    ReportActivity("Setting Trace " + (traceIndex + 1) + " SParameter type to " + sParamArray[traceIndex] + "...");

                    // Instrument trace numbers are 1-based, hence traceIndex + 1. Each string must
                    // match a MeasurementParameter member or Enum.Parse throws.
                    myVNA.SetMeasurementParameter(1, traceIndex + 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParamArray[traceIndex]));
                }
                ReportActivity("For each trace, Set Y Scale to " + yScale + " dB, Ref Level to " + refLevel + " dB, Ref Position to " + refPos + " dB...");
                // Scale, reference level and reference position are applied identically to traces
                // 1 and 2.
                for (int traceCount = 1; traceCount < (sParamArray.Length + 1); traceCount++)
                {
                    myVNA.SetTracePerDivScale(1, traceCount, yScale);
                    myVNA.SetTraceReferenceLevel(1, traceCount, refLevel);
                    myVNA.SetTraceReferencePosition(1, traceCount, refPos);
                }
                ProgressBar += 5;

                // Power is chosen three ways. A value IsPowerLevelLowHighOption accepts goes to
                // SetDUTPowerState; -999 keeps the default ALC setting; any other value is set in
                // dBm on both ports of the pair chosen by SParameter. The checks use the value
                // truncated to int, so -999.5 also counts as -999, while the port setting gets the
                // unrounded double.
                if (IsPowerLevelLowHighOption((int)powerLevelDbm))
                {
                    SetDUTPowerState(myVNA, (int)powerLevelDbm);
                }
                else if ((int)powerLevelDbm != -999)
                {
                    if (sParam == "S43")
                    {
                        ReportActivity("Setting DUT Port3 Power to " + powerLevelDbm + " dBm...");
                        myVNA.SetPortPower(1, 3, powerLevelDbm);
                        ReportActivity("Setting DUT Port4 Power to " + powerLevelDbm + " dBm...");
                        myVNA.SetPortPower(1, 4, powerLevelDbm);
                    }
                    else
                    {
                        ReportActivity("Setting DUT Port1 Power to " + powerLevelDbm + " dBm...");
                        myVNA.SetPortPower(1, 1, powerLevelDbm);
                        ReportActivity("Setting DUT Port2 Power to " + powerLevelDbm + " dBm...");
                        myVNA.SetPortPower(1, 2, powerLevelDbm);
                    }
                }
                else
                {
                    ReportActivity("Dynamic Range will be run at default ALC setting...");
                }
                ProgressBar += 3;

                // Get Frequency Segment Counts
                int segmentCount = myVNA.GetFrequencySegmentCount(1);

                // The count was read for both sweep types but only the segmented branch uses it;
                // segments are 1-based, and a count of zero sets nothing.
                if (sweepType == true)
                {
                    for (int segCount = 1; segCount < (segmentCount + 1); segCount++)
                    {
                        ReportActivity("Setting Segment " + segCount + " IF Bandwidth to " + dtIfbw.ToString(locale) + " Hz...");
                        myVNA.SetIFBW(1, segCount, dtIfbw);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + dtIfbw.ToString(locale) + " Hz...");
                    myVNA.SetIFBW(1, dtIfbw);
                }

                ReportActivity("Setting DUT to Sweep mode to Hold...");
                // With the channel on hold, sweeps are started only by TriggerSweep in the loop
                // below.
                myVNA.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);

                ProgressBar += 3;
                // Frequencies are read once, and their index matches the second index of both data
                // arrays. allSweepData starts at zero and accumulates linear power across sweeps.
                double[] frequency = myVNA.GetSweepFrequencyValues(1, (int)sweepPoint);
                double[,] allSweepData = new double[sParamArray.Length, sweepPoint];
                double[,] dynamicRangeData = new double[sParamArray.Length, sweepPoint];

                // Trigger single sweep based on ifbw
                for (int sweep = 0; sweep < dtSweeps; sweep++)
                {
                    // Each pass triggers one sweep and adds, for each trace and point, the squared
                    // linear magnitude of the dB reading; dtSweeps of zero or less runs no sweep.
                    ReportActivity("Triggering Sweep " + (sweep + 1) + " of " + dtSweeps + ". Sweep will take a while..");
                    myVNA.TriggerSweep();
                    Thread.Sleep(500);
                    for (int traceNumber = 0; traceNumber < sParamArray.Length; traceNumber++)
                    {
                        ReportActivity("Retrieving trace " + (traceNumber + 1) + " raw data, and post processing to create sum-of-squares");

                        // Each trace is made active before GetTraceData, which is called with the
                        // same arguments for both traces.
                        myVNA.SetActiveTrace(1, traceNumber + 1);
                        string actualUnits = "";
                        double[] sweepData = myVNA.GetTraceData(1, (int)sweepPoint, ref actualUnits);
                        for (int freqIndex = 0; freqIndex < sweepPoint; freqIndex++)
                        {
                            // Converts dB to linear magnitude with 10^(dB/20), and squaring gives
                            // 10^(dB/10); for example, -100 dB gives 1e-5 and adds 1e-10.
                            double mag = Math.Pow(10, sweepData[freqIndex] / 20);
                            allSweepData[traceNumber, freqIndex] = allSweepData[traceNumber, freqIndex] + Math.Pow(mag, 2);
                        }
                    }
                    ProgressBar += 8;
                }

                ReportActivity("Compute final result for each trace point, find square root of sum of squares, convert to log...");
                for (int traceNumber = 0; traceNumber < sParamArray.Length; traceNumber++)
                {
                    for (int freqIndex = 0; freqIndex < sweepPoint; freqIndex++)
                    {
                        // Takes the RMS over sweeps, converts back to dB and drops the sign, so a
                        // -100 dB floor is reported as 100 dB. For two sweeps at -90 and -110 dB:
                        // 1e-9 + 1e-10 = 1.1e-9, /2 = 5.5e-10, sqrt = 2.35e-5, 20·log10 = -92.6,
                        // giving 92.6 dB, so the louder sweep dominates.
                        double vv = Math.Sqrt((allSweepData[traceNumber, freqIndex]) / dtSweeps);

                        double vvv = Math.Abs(20.0 * Math.Log10(vv));

                        dynamicRangeData[traceNumber, freqIndex] = vvv;
                    }
                }

                // Reset the IF bandwidth back to 1000 Hz
                if (sweepType == true)
                {
                    // Uses the same per-segment or whole-channel choice as the earlier setting, so
                    // every segment changed there is restored.
                    for (int segCount = 1; segCount < (segmentCount + 1); segCount++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to 1000 Hz...");
                        myVNA.SetIFBW(1, segCount, 1000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to 1000 Hz...");
                    myVNA.SetIFBW(1, 1000);
                }
                ReportActivity("Setting DUT to continuous sweep mode...");
                // The finally block also passes the instrument to
                // ReturnVNAToContinuousSweepCloseDUTSession, so that cleanup runs even when a step
                // above throws.
                myVNA.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Run);
                ProgressBar += 3;

                // The iterate step reads these by position: args[0] is the frequency array and
                // args[1] the [trace, point] dynamic range in dB. Since they are appended, args
                // must be empty on entry for those positions to hold.
                args.Add(frequency);
                args.Add(dynamicRangeData);

                retCode = ReturnCode.TestPassed;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // An aborted thread returns TestFailError with no message. Every other exception,
                // including the cancellations above, is reported and mapped to ConfigurationError.
                retCode = ReturnCode.TestFailError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retCode = ReturnCode.ConfigurationError;
            }
            finally
            {
                // Runs on success and on failure; myVNA is passed by ref and may still be null if
                // setup failed before creation.
                ReturnVNAToContinuousSweepCloseDUTSession(ref myVNA);
                ProgressBar = 0;
            }

            return (int)retCode;
        }

        public int DynamicRange3x1x_2Port_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode retCode = ReturnCode.TestFailError;

            // These casts sit before the try, so if the initialize entries are missing or of
            // another type the exception leaves this method uncaught.
            double[] frequency = (double[])args[0];
            double[,] dynamicRangeData = (double[,])args[1];

            try
            {
                ProgressBar = 5;

                // Get need measurement spec from Lib_Config db
                DataRow specDataRow = this.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription," +
                    "MeasurementDescription,Stimulas,SParameter");

                if (specDataRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // From Stimulas get take Lib_Config db's test spec and dutTrace to be used for acccessing dynamic range data
                string[] conditions = Strings.Split(specDataRow["Stimulas"].ToString(), ",");
                // Field 11 is a 1-based trace number into the first dimension of the data; with
                // the 2-port initialize order, 1 picks S12 and 2 picks S21. A value outside that
                // range throws in the loop below and becomes a configuration error.
                int dutTrace = Convert.ToInt32(conditions[11].Trim());

                double lowerLimit = Convert.ToDouble(specDataRow["LowerLimit"]);

                decimal startFrequency = new decimal();
                // Only the returned values are used, compared directly against the sweep
                // frequencies below.
                decimal startFreq = GetFrequencyInHertz(ref startFrequency, specDataRow, "StartFreq");

                decimal stopFrequency = new decimal();
                decimal stopFreq = GetFrequencyInHertz(ref stopFrequency, specDataRow, "StopFreq");
                ProgressBar += 3;

                // Retrieve Measurement and TestDescription spec names
                string title = specDataRow["TestDescription"].ToString();
                string traceY = specDataRow["MeasurementDescription"].ToString();
                ProgressBar += 10;

                // Calculating the worst-case limits from the frequency and power level range
                double worstCasePoint = double.MaxValue;
                double worstCaseFrequency = 0;
                // Advanced for every point, in band or not, so it stays equal to the foreach
                // position and indexes both arrays correctly.
                int freqPointIndex = 0;
                ProgressBar += 5;

                // Generate concatenated list of Frequency and Dynamic Range values
                List<double> fillFrequency = new List<double>();
                List<double> worstCaseDr = new List<double>();
                List<double> lowerLimitList = new List<double>();

                ReportActivity("Generating band SDR data and determining worst case point...");
                ProgressBar += 10;
                foreach (double freqPoint in frequency)
                {
                    double tempFreqPoint = (double)freqPoint;
                    // Band edges are inclusive. Frequencies are reported in MHz rounded to 6
                    // places, for example 1500000000 becomes 1500, and dynamic range is rounded to
                    // 2 places.
                    if (startFreq <= (decimal)tempFreqPoint && stopFreq >= (decimal)tempFreqPoint)
                    {
                        fillFrequency.Add(Math.Round((double)(frequency[freqPointIndex] / 1.0E6), 6));
                        worstCaseDr.Add(Math.Round((double)(dynamicRangeData[dutTrace - 1, freqPointIndex]), 2));
                        lowerLimitList.Add(lowerLimit);
                        // The worst case is the smallest dynamic range in band; the comparison
                        // uses the unrounded value, but the stored value is rounded.
                        if (dynamicRangeData[dutTrace - 1, freqPointIndex] < worstCasePoint)
                        {
                            worstCasePoint = Math.Round((double)(dynamicRangeData[dutTrace - 1, freqPointIndex]), 2);
                            worstCaseFrequency = Math.Round((double)(tempFreqPoint / 1.0E6), 6);
                        }
                    }
                    ++freqPointIndex;
                }
                ProgressBar += 10;

                ReportActivity("Storing Trace data to measurement file...");
                // The lower limit array fills both limit columns of the measurement file.
                this.SaveTraceToText(measurementFileName, "Frequency (MHz)", fillFrequency.ToArray(), "Dynamic Range (dB)", worstCaseDr.ToArray(), "Fake Upper Spec", lowerLimitList.ToArray(), "LowerLimit", lowerLimitList.ToArray());

                string extraheaderinfo1 = "";
                string extraheaderinfo2 = "";

                // Call another overloaded function to report test data
                this.ReportData(title + " (" + traceY + ")", fillFrequency.ToArray(), worstCaseDr.ToArray(), lowerLimitList.ToArray(), lowerLimitList.ToArray(), extraheaderinfo1, extraheaderinfo2);

                // The worst case dynamic range has to be at or above the lower limit to pass
                if (worstCasePoint >= lowerLimit)
                {
                    retCode = ReturnCode.TestPassed;
                }
                else
                {
                    retCode = ReturnCode.TestFailed;
                }

                ProgressBar = 95;

                DataTable dbLimits = null;

                // The worst value and its frequency are saved both as numbers and as text with
                // units, together with the measurement file name.
                SaveResultsIntoDatabase(Convert.ToBoolean(retCode), worstCasePoint, worstCasePoint + " dB", worstCaseFrequency, worstCaseFrequency + " MHz", measurementFileName, ref dbLimits);

                Thread.Sleep(2000);
            }
            catch (System.Threading.ThreadAbortException)
            {
                retCode = ReturnCode.TestFailError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retCode = ReturnCode.ConfigurationError;
            }
            finally
            {
                // Progress ends at 100 whether the test passed, failed or threw.
                ProgressBar = 100;
            }

            return (int)retCode;
        }

        /// <summary>
        /// Only sets progress and returns TestPassed; the instrument was already handed to cleanup
        /// in the initialize step's finally block.
        /// </summary>
        public int DynamicRange3x1x_2Port_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode retCode = ReturnCode.TestFailError;

            try
            {
                ProgressBar = 98;
                retCode = ReturnCode.TestPassed;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retCode = ReturnCode.TestFailError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retCode = ReturnCode.ConfigurationError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retCode;
        }
        #endregion

        #region Running Multiple Measurements out of One Dynamic Range Initial
        /// <summary>
        /// Passes this object and its own method name to MultipleMeasurements.
        /// MethodBase.GetCurrentMethod().Name yields the literal name, so renaming this method
        /// changes the string passed, and the initialize method below carries the same name plus a
        /// suffix.
        /// </summary>
        public int DynamicRangeMS46121x_1Port()
        {
            object refObject = this;
            return MultipleMeasurements(ref refObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Follows the 2-port initialize but measures a single trace set from SParameter, appends a
        /// one-dimensional dynamic range array, and can wait a pre-conditioning period before
        /// sweeping.
        /// </summary>
        public int DynamicRangeMS46121x_1Port_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode retCode = ReturnCode.TestFailError;
            Rendalor_MS46000x myVNA = null;

            try
            {
                ProgressBar = 1;

                DataRow specDataRow = this.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription," +
                    "MeasurementDescription,GroupDescription,Stimulas,SParameter");

                if (specDataRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string[] conditions = Strings.Split(specDataRow["Stimulas"].ToString(), ",");

                Int64 startFreq = Convert.ToInt64(conditions[0].Trim());
                Int64 stopFreq = Convert.ToInt64(conditions[1].Trim());
                Int64 ifbw = Convert.ToInt64(conditions[2].Trim());
                float yScale = Convert.ToSingle(conditions[3].Trim());
                float refLevel = Convert.ToSingle(conditions[4].Trim());
                int refPos = Convert.ToInt32(conditions[5].Trim());
                Int64 dtIfbw = Convert.ToInt64(conditions[6].Trim());
                double powerLevelDbm = Convert.ToDouble(conditions[7].Trim());
                int dtSweeps = Convert.ToInt32(conditions[8].Trim());
                string dutCalPath = Convert.ToString(conditions[9].Trim());
                string dutCalFile = Convert.ToString(conditions[10].Trim());
                // Unlike the 2-port version, SParameter is neither trimmed nor defaulted; it goes
                // straight to the trace setup.
                string sParam = specDataRow["SParameter"].ToString();
                ProgressBar += 3;

                if (base.ShowTestPrompt((uint)VNAWarningDialogType.ShowDynamicRangeConnection, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // Create an new VNA object instance
                VectorNetworkAnalyzerFactory.ModelNumber modelNum = default;
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), ref modelNum))
                {
                    myVNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNum, (VectorNetworkAnalyzer_Base.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                ReportActivity("Opening DUT session...");
                myVNA.OpenSession();

                ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                myVNA.Preset(false);

                ReportActivity("Turning off High Isolation Mode...");
                myVNA.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity("Turning off Phase Compensation...");
                myVNA.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                string testSetupFileFullPath = Path.Combine(dutCalPath, dutCalFile);
                myVNA.RecallCalibrationFile(testSetupFileFullPath);

                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State calState = myVNA.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + calState.ToString().Remove(0, 1) + "...");
                ProgressBar += 10;

                if (calState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + testSetupFileFullPath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    this.ShowExecMessage("DUT reported calibration state as OFF. Please make sure the transmission Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied please run transmission Calibration(s) on this instrument");
                }

                // Check if recalled calibration points match number of sweep points
                long sweepPoint = 0;

                // Applies the same point-count rule as the 2-port version: fields 0-2 are accepted
                // counts, and field 0 is used directly when fields 1 and 2 are not positive.
                if (stopFreq > 0 || ifbw > 0)
                {
                    sweepPoint = myVNA.GetSweepPoint();
                    if (sweepPoint != startFreq && sweepPoint != stopFreq && sweepPoint != ifbw)
                    {
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine +
                            "Expected: " + startFreq + ", or " + stopFreq + ", or " + ifbw + " points, DUT returned: " + sweepPoint);
                    }
                }
                else
                {
                    sweepPoint = startFreq;
                }

                ProgressBar += 10;

                // Check if dut has segment, step and distribute sweep type and get segment count
                bool sweepType = false;
                ReportActivity("Checking Dut Sweep Type...");
                if (myVNA.GetSweepType(1) == Rendalor_MS46000x.SweepType.Segment)
                {
                    sweepType = true;
                }

                // Setup dut trace configuration
                base.SetDUTSngTraceLayoutFormatSParamResponse(myVNA, sParam, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude, "Log-Mag");
                // Set Reference Position, Reference Level, and Y Scale resolution value
                base.SetDUTRefPosRefLevYScaleRes(myVNA, refPos, refLevel, yScale);
                ProgressBar += 5;

                // Set DUT source power
                if (IsPowerLevelLowHighOption((int)powerLevelDbm))
                {
                    SetDUTPowerState(myVNA, (int)powerLevelDbm);
                }
                else
                {
                    ReportActivity("Dynamic Range will be run at default ALC setting...");
                }
                ProgressBar += 3;

                // Get Frequency Segment Counts
                int segmentCount = myVNA.GetFrequencySegmentCount(1);

                if (sweepType == true)
                {
                    for (int segCount = 1; segCount < (segmentCount + 1); segCount++)
                    {
                        ReportActivity("Setting Segment " + segCount + " IF Bandwidth to " + dtIfbw.ToString(locale) + " Hz...");
                        myVNA.SetIFBW(1, segCount, dtIfbw);
                        // A 2-second pause follows each bandwidth change, so the total wait grows
                        // with the segment count.
                        System.Threading.Thread.Sleep(2000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + dtIfbw.ToString(locale) + " Hz...");
                    myVNA.SetIFBW(1, dtIfbw);
                    System.Threading.Thread.Sleep(2000);
                }

                // Retrieve No. of Conditions present in Stimulus
                int untillConditions = conditions.GetUpperBound(0);
                int svhDelay = 0;

                // Check if Condition array has DT Time (i.e. 12 elemets) and if Service Mode menu is enabled, prompt User to enter value
                if (untillConditions > 10)
                {
                    svhDelay = Convert.ToInt32(conditions[11].Trim());
                    // In engineering mode the operator may replace the wait, rounded to whole
                    // minutes: 2.6 becomes 3, and 2.5 becomes 2 because Math.Round rounds halves
                    // to even. A cancelled box or non-numeric text throws FormatException and ends
                    // as a configuration error.
                    if (this.IsEngineeringMode)
                    {
                        string delayValue = Interaction.InputBox("Enter pre-conditioning time for DUT. Note: Default value is" + svhDelay.ToString() + " minutes", "Pre-conditioning time", svhDelay.ToString());
                        svhDelay = Convert.ToInt32(System.Math.Round(Convert.ToDouble(delayValue), 0));
                    }

                    ReportActivity("Please wait stabilizing DUT for: " + svhDelay + " minutes before measurement begins...");
                    // Waits one second at a time and calls Application.DoEvents so the interface
                    // keeps processing messages; zero or negative minutes skip the wait.
                    for (int minutes = 0; minutes < svhDelay; minutes++)
                    {
                        ReportActivity("Remaining Time: " + (svhDelay - minutes) + " minutes...");
                        for (int seconds = 0; seconds < 60; seconds++)
                        {
                            Thread.Sleep(1000);
                            Application.DoEvents();
                        }
                    }
                }
                else
                {
                    ReportActivity("No DUT conditioning time set prior to measurement...");
                }

                ReportActivity("Setting DUT to Sweep mode to Hold...");
                myVNA.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                Thread.Sleep(2000);

                ProgressBar += 3;
                // Here args will hold a double[] for the dynamic range, not the [trace, point]
                // array of the 2-port test.
                double[] frequency = myVNA.GetSweepFrequencyValues(1, (int)sweepPoint);
                double[] allSweepData = new double[sweepPoint];
                double[] dynamicRangeData = new double[sweepPoint];

                // Trigger single sweep based on ifbw
                for (int sweep = 0; sweep < dtSweeps; sweep++)
                {
                    ReportActivity("Triggering Sweep " + (sweep + 1) + " of " + dtSweeps + ". Sweep will take a while...");
                    myVNA.TriggerSweep();
                    Thread.Sleep(500);

                    ReportActivity("Retrieving trace raw data, and post processing to create sum-of-squares");

                    myVNA.SetActiveTrace(1, 1);
                    string actualUnits = "";
                    double[] sweepData = myVNA.GetTraceData(1, (int)sweepPoint, ref actualUnits);
                    for (int freqIndex = 0; freqIndex < sweepPoint; freqIndex++)
                    {
                        // Applies the same dB-to-linear power accumulation as the 2-port version,
                        // on one trace only: -100 dB adds 1e-10 per sweep.
                        double mag = Math.Pow(10, sweepData[freqIndex] / 20);
                        allSweepData[freqIndex] = allSweepData[freqIndex] + Math.Pow(mag, 2);
                    }
                    ProgressBar += 8;
                }

                ReportActivity("Compute final result for each trace point, find square root of sum of squares, convert to log...");
                for (int freqIndex = 0; freqIndex < sweepPoint; freqIndex++)
                {
                    // Applies the same RMS and sign-dropped dB conversion as the 2-port version;
                    // equal -100 dB sweeps give 100 dB.
                    double vv = Math.Sqrt((allSweepData[freqIndex]) / dtSweeps);

                    double vvv = Math.Abs(20.0 * Math.Log10(vv));

                    dynamicRangeData[freqIndex] = vvv;
                }
                // Reset the IF bandwidth back to 1000 Hz
                if (sweepType == true)
                {
                    for (int segCount = 1; segCount < (segmentCount + 1); segCount++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to 1000 Hz...");
                        myVNA.SetIFBW(1, segCount, 1000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to 1000 Hz...");
                    myVNA.SetIFBW(1, 1000);
                }
                ReportActivity("Setting DUT to continuous sweep mode...");
                myVNA.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Run);
                ProgressBar += 3;

                args.Add(frequency);
                args.Add(dynamicRangeData);

                retCode = ReturnCode.TestPassed;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retCode = ReturnCode.TestFailError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retCode = ReturnCode.ConfigurationError;
            }
            finally
            {
                // Progress is reset before cleanup here, the reverse of the order in the 2-port
                // initialize.
                ProgressBar = 0;
                ReturnVNAToContinuousSweepCloseDUTSession(ref myVNA);
            }

            return (int)retCode;
        }
        #endregion
    }
}
