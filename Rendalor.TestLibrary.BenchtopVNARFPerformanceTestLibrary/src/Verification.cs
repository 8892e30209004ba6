/*
 * Runs two bench tests of a vector network analyzer: a non-ratioed parameter pass/fail check and a
 * High-Level-Noise test. Each test has a public entry that passes the object and its own method
 * name to MultipleMeasurements from the base class, plus _Initialize, _Iterate and _Terminate
 * methods. These methods share state only through the args list. _Initialize parses the
 * comma-separated "Stimulas" database field, opens and configures the analyzer, and appends the
 * analyzer (and, for High-Level-Noise, the acquired arrays) to args. _Iterate casts those entries
 * back by position, so it depends on the matching _Initialize having run successfully first. Every
 * step maps a thread abort to the user-termination code and any other exception to an error code,
 * and shows the error message.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Rendalor.Instrument;
using Rendalor.Instrument.SignalGenerator;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Microsoft.VisualBasic;
using ThreadState = System.Threading.ThreadState;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification : Common
    {
        /// <summary>
        /// Readonly copies of the constructor arguments; the same three values are also handed to
        /// the base constructor.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        /// <summary>
        /// Takes no action of its own beyond passing the arguments to Common and keeping them in
        /// the fields below.
        /// </summary>
        public Verification(long[] selectedTestID, DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Adds nothing to disposal; it only defers to the base implementation.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        #region NonRatio Parameter -  measurement module(pass\fail) from VNA COM server demo
        /// <summary>
        /// Method checks the DUTs VSWR across a segmented list of frequencies to determine
        /// its quality of measurement in a non-ratioed application
        /// </summary>
        /// <returns>Zero upon success, Negative value on cancel, Positive value on Failure</returns>
        public int NonRatioParm()
        {
            // The base call takes the object by ref, so it is boxed into a local first; the name
            // passed is the string "NonRatioParm".
            object thisObject = this;
            return MultipleMeasurements(ref thisObject, MethodInfo.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Step 1: Initialize all paramaters necessary which are parsed from the database stimulus
        /// </summary>
        /// <param name="iteration"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public int NonRatioParm_Initialize(int iteration, ref List<object> args) // NonRatioParm
        {
            // Starts as the user-termination code, so an early exit that skips every assignment
            // below still reports cancellation.
            ReturnCode cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            Rendalor_MS46000x vna = null;
            try
            {
                // Progress is reset here and raised in steps (+5, +20, +40, +60); the finally
                // block sets it back to 0 whatever happens.
                this.ProgressBar = 1;

                // Get the test specifications
                DataRow specsRow = this.GetSpecsRow(
                    "StartFreq" + "," +
                    "StartFreqUnits" + "," +
                    "StopFreq" + "," +
                    "StopFreqUnits" + "," +
                    "Measurement" + "," +
                    "TestDescription" + "," +
                    "MeasurementDescription" + "," +
                    "Stimulas" + "," +
                    "SParameter"
                );

                // Without the spec row nothing can be parsed, so this goes straight to the general
                // catch and returns InitializingErrorShutdown.
                if (specsRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");

                // Parse the stimulus field.		
                string[] arrStim = Strings.Split(specsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Stimulus fields used by this test: [0] test point count, [1] top and [2] bottom
                // of the Y scale, [3] reference level, [4] IF bandwidth, [5]–[9] read in _Iterate,
                // [10] temperature ID, [11] data type ID, [12] optional mock flag. Fewer than 12
                // fields makes the later index reads throw.
                int testPointCount = Convert.ToInt32(arrStim[0].Trim());
                float topOfScaleYAxisdBLevel = Convert.ToSingle(arrStim[1].Trim());
                float bottomOfScaleYAxisdBLevel = Convert.ToSingle(arrStim[2].Trim());
                int referenceLevelmLevel = Convert.ToInt32(arrStim[3].Trim());
                int ifBandwidthHz = Convert.ToInt32(arrStim[4].Trim());

                // Check for Mock VNA mode
                bool mockVNAMode = false;
                //Added the argument numnber check for adding a new argument in defect 66953
                if (arrStim.Length >= 13)
                {
                    // Read only when at least 13 fields exist; a shorter stimulus string keeps
                    // real hardware mode.
                    mockVNAMode = Convert.ToBoolean(arrStim[12].Trim());
                }

                // Mock mode takes the first analyzer the factory returns for the assets and casts
                // it to the MS46000x type; an empty result or a different type throws into the
                // general catch.
                if (mockVNAMode)
                {
                    // Mock VNA mode
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets)[0];
                }
                else
                {
                    // Create a new instance of the Vector Network Analyzer base class
                    // NOTE: Modified to allow mock vna operation.
                    VectorNetworkAnalyzerFactory.ModelNumber modNum = default(VectorNetworkAnalyzerFactory.ModelNumber);
                    // The model number has its revision stripped before validation. An unknown
                    // model raises an exception, so no session is opened.
                    if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber),
                                                                        ref modNum))
                    {
                        // The factory result is cast to the MS46000x type because the later calls
                        // (isolation, phase compensation, measurement parameter) are specific to
                        // that class.
                        vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modNum,
                                                                                    (InstrumentObject.HWInterfaceType)
                                                                                    devInfo.InterfaceType,
                                                                                    devInfo.InterfaceAddress);
                    }
                    else
                    {
                        throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                    }
                    //^^END eof mock vna
                }

                // Report progress
                ReportActivity(@"Opening DUT session...");

                // Open the instrument session
                ((VectorNetworkAnalyzer_Base)vna).OpenSession(10000);

                // Update progress bar
                this.ProgressBar += 5;
                
                // These two IDs are parsed only after the session is open, so a bad value here
                // still reaches the catch with a live analyzer to close.
                uint temperatureId = Convert.ToUInt32(arrStim[10].Trim());
                uint dataTypeId = Convert.ToUInt32(arrStim[11].Trim());

                // The preset comes before all the settings below so that they are applied on top
                // of a known state rather than being overwritten by it.
                PerformPresetWithCond(vna, temperatureId, dataTypeId);
                // Update progress bar
                this.ProgressBar += 20;

                ReportActivity(@"Turning off High Isolation Mode...");
                // This test always forces high isolation and phase compensation off.
                // HighLevelNoise instead takes both from optional stimulus fields.
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity(@"Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                // "SKIP" is passed in place of an S-parameter name, so the trace layout and format
                // are set without choosing an S-parameter here.
                SetDUTSngTraceLayoutFormatSParamResponse(vna, "SKIP", VectorNetworkAnalyzer_Base.DisplayType.LogMag, "Log-Mag");
                SetDUTRefPosRefLevYScaleRes(vna, referenceLevelmLevel, bottomOfScaleYAxisdBLevel, topOfScaleYAxisdBLevel);
                SetDUTIFBW(vna, ifBandwidthHz);

                this.ProgressBar += 40;

                // get the measurement frq list
                DataTable specDataTable = new DataTable();
                // The spec data table holds one row per test point; its "Parameter1" column is the
                // frequency used for the sweep list and for the limit check in _Iterate.
                GetSpecDataTable(this.adapter, ref specDataTable);

                // start / stop
                testPointCount = 0;
                // The count parsed from the stimulus is discarded. The count and the start
                // frequency are filled by ref, and the stop frequency is the return value.
                decimal startFreq = new decimal(0);
                decimal stopFreq = this.GetTestPointsCountStartAndStopFrequency(vna, specDataTable, ref testPointCount, ref startFreq);
                // Start and stop are divided by 1,000,000 before being passed (for example
                // 6,000,000,000 becomes 6000); the same table's "Parameter1" column supplies the
                // discrete points.
                SetDUTDiscreteFrequencyListFilterLow(vna, specsRow, specDataTable, (startFreq / 1000000), (stopFreq / 1000000), 1, testPointCount, "Parameter1");

                // Update progress bar
                this.ProgressBar += 60;

                // args[0] becomes the analyzer that _Iterate and _Terminate cast back; it is added
                // only when every step above succeeded.
                args.Add(vna);

                cancelOrFailReturn = ReturnCode.Success;
            }
            catch (ThreadAbortException)
            {
                // On abort or failure the analyzer is returned to continuous sweep and closed
                // here; vna is still null if the failure happened before it was created.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                // Check for any exceptions
                ReportError(ex.Message);
                // Initialization failures get their own code, distinct from the testing and
                // terminating error codes used in the later steps.
                cancelOrFailReturn = ReturnCode.InitializingErrorShutdown;
            }
            finally
            {
                // Progress returns to 0 on every path, including success, before the iterate step
                // starts its own count.
                this.ProgressBar = 0;
            }
            return (int)cancelOrFailReturn;
        }

        /// <summary>
        /// Step 2: Runs the main test
        /// </summary>
        /// <param name="iteration"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public int NonRatioParm_Iterate(int iteration, ref List<object> args)
        {
            // The analyzer cast happens outside the try, so a missing or wrong-typed args[0]
            // throws to the caller instead of reaching the catches below.
            ReturnCode cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            var vna = (Rendalor_MS46000x)args[0];

            try
            {
                this.ProgressBar = 1;
                // Get the spec that will be executed for this iteration
                DataRow specsRow = this.GetSpecsRow(
                    "StartFreq" + "," +
                    "StartFreqUnits" + "," +
                    "StopFreq" + "," +
                    "StopFreqUnits" + "," +
                    "Measurement" + "," +
                    "TestDescription" + "," +
                    "MeasurementDescription" + "," +
                    "Stimulas" + "," +
                    "SParameter"
                );

                if (specsRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");

                // Get the frequency information
                string testDescription = specsRow["TestDescription"].ToString();
                // Only the two description fields are used from the row directly, for the title of
                // the reported graph.
                string measurementDescription = specsRow["MeasurementDescription"].ToString();

                // Parse the stimulus field.	
                string[] arrStim = Strings.Split(specsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);

                // Parse all used stimulus parameters

                var cableLossOffset = Convert.ToSingle(arrStim[5].Trim());
                // Stimulus fields [5]–[9]: [5] port power (or -999 for the default ALC), [6]
                // parameter type label, [7] driving type, [8] input attenuation, [9] input port.
                // Note that [8] and [9] are read in reverse order.
                var parameterType = Convert.ToString(arrStim[6].Trim());
                var drivingType = Convert.ToString(arrStim[7].Trim());
                var inputPort = Convert.ToString(arrStim[9].Trim());
                var inputAtten = Convert.ToString(arrStim[8].Trim());

                // Cancelling the prompt raises an exception that lands in the general catch, so it
                // is reported as an error and returns TestingErrorShutdown rather than the
                // user-termination code.
                if (this.ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }

                // get the TP data
                DataTable specDataTable = new DataTable();
                // The table is read again here because _Initialize does not pass it through args.
                GetSpecDataTable(this.adapter, ref specDataTable);

                // Update progress bar
                this.ProgressBar += 10;

                #region Core Test

                // Only the last character of the input port text is parsed as the port number, so
                // a value ending in "2" gives port 2 and ports above 9 cannot be expressed.
                var port = Convert.ToInt32(inputPort.Substring(inputPort.Length - 1, 1));

                // The value is truncated to an int before the comparison, so -999 (and, for
                // example, -999.4) skips setting port power and leaves the analyzer's ALC level in
                // place.
                if ((int)cableLossOffset != -999)
                {
                    ReportActivity("Set port power on Port-" + port + " = " + cableLossOffset + " dBm...");
                    // The power is applied to channel 1 on the port parsed above.
                    vna.SetPowerLevelFSEGM(1, port, cableLossOffset);
                }
                else
                {
                    // ALC is used - takes the ALV from the port menu
                    ReportActivity("NRP will be run at default ALC setting...");
                }

                ReportActivity("Setting user defined Parameter type to: " + parameterType + " " + inputPort + " Driving...");
                // Driving type and attenuation are matched to enum members with "_" put in front,
                // while the input port text is matched as is. Text with no matching member throws
                // ArgumentException into the general catch.
                vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.USR,
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + drivingType),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + inputAtten),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), inputPort));

                // The point count is read back from the analyzer, so it reflects the discrete list
                // set up in _Initialize.
                var numberOfDataPoints = vna.GetSweepPoint(1);

                this.ProgressBar += 20;
                // The wait grows by 2 ms per sweep point; for example, 201 points gives 402 ms.
                Thread.Sleep((int)numberOfDataPoints * 2);
                this.ProgressBar = 50;

                // The channel is put on hold before triggering, so the sweep below is a single
                // controlled pass and the trace read next is not overwritten mid-read.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                Thread.Sleep(200);
                vna.TriggerSweep();
                this.ProgressBar = 75;

                ReportActivity("Acquire NRP Data " + parameterType + " " + inputPort + " Driving...");
                double[] xAxisData, yAxisData;
                // X returns the sweep frequencies and Y the formatted trace values of the active
                // trace for the same point count.
                GetFormattedSweepFrequencyValuesAndSingleDataOnActiveTrace(vna, 1, (int)numberOfDataPoints,
                    out xAxisData, out yAxisData);

                this.ProgressBar = 85;

                ReportActivity("Check Pass fail on " + testDescription);
                double[] upperYAxisData, lowerYAxisData;
                // The limit check runs on the raw Hz and unrounded dB values; the scaling and
                // rounding in the loop below happen after it, so they do not affect the outcome.
                cancelOrFailReturn = (ReturnCode)CheckPassFailUsingDataTableUpperLowerLimits(specDataTable, "Parameter1", "TestPointTestSpecUpperLimit",
                                                                             "TestPointTestSpecLowerLimit", "dB", xAxisData, yAxisData,
                                                                             out upperYAxisData, out lowerYAxisData);

                // Each X value is divided by 1,000,000 (for example 2,400,000,000 becomes 2400) to
                // match the "Frequency (MHz)" file column, and each Y value is rounded to 2
                // decimals.
                for (int i = 0; i < numberOfDataPoints; i++)
                {
                    xAxisData[i] = xAxisData[i] / 1000000;
                    yAxisData[i] = Math.Round(yAxisData[i], 2);
                }

                ReportData(testDescription + " (" + measurementDescription + ")", xAxisData, yAxisData, upperYAxisData, lowerYAxisData, "", "");

                this.ProgressBar = 85;
                // Continuous sweep is restored before the file write, undoing the hold set above.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous);
                Thread.Sleep(500);

                ReportActivity("Storing Trace data to measurement file...");
                // The measurement file gets four columns: frequency, magnitude and the upper and
                // lower limit arrays returned by the check.
                SaveTraceToText(this.measurementFileName, "Frequency (MHz)", xAxisData, "Magnitude (dB)", yAxisData
                                    , "Upper Limit", upperYAxisData, "Lower Limit", lowerYAxisData);

                this.ProgressBar = 95;

                var resultStatus = "Fail";
                double minMax = 0;
                if (Convert.ToBoolean(cancelOrFailReturn))
                {
                  resultStatus = "Pass";
                }
                // minMax is always -1 when it reaches the database call, whatever the outcome.
                minMax = -1;

                DataTable testPointResults = null;
                // A null results table is passed by ref, so no per-test-point rows are supplied
                // from this test.
                SaveResultsIntoDatabase(Convert.ToBoolean(cancelOrFailReturn), minMax, resultStatus, 0, "", measurementFileName, ref testPointResults);

                #endregion
            }//eo-try
            catch (ThreadAbortException)
            {
                // Both catches close the analyzer session; _Terminate's finally calls the same
                // close routine on args[0] again.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);

                // Check for any exceptions
                ReportError(ex.Message);
                cancelOrFailReturn = ReturnCode.TestingErrorShutdown;
            }
            finally
            {
                this.ProgressBar = 100;
            }

            return (int)cancelOrFailReturn;
        }

        /// <summary>
        /// Step 3: Terminates test, returns VNA to continuous sweep and closes the session
        /// </summary>
        /// <param name="iteration"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public int NonRatioParm_Terminate(int iteration, ref List<object> args)
        {
            // Holds no test logic: apart from the progress bar, all the work is in the finally
            // block, which runs on every path.
            ReturnCode functionReturnCode = ReturnCode.TestTerminatedByUserIntevention;
            // The cast happens outside the try, so a missing analyzer in args throws before the
            // finally block can run.
            var vectorNetworkAnalyzer = (Rendalor_MS46000x)args[0];
            try
            {
                this.ProgressBar = 98;
                functionReturnCode = ReturnCode.Success;
            }
            catch (ThreadAbortException) //**abort clicked, jumps here
            {
                functionReturnCode = ReturnCode.TestTerminatedByUserIntevention;
            }
            catch (Exception ex)
            {
                //Check for any exceptions
                ReportError(ex.Message);
                functionReturnCode = ReturnCode.TerminatingErrorShutdown;
            }
            finally
            {
                // Runs on every path, so the analyzer is returned to continuous sweep and its
                // session closed even when the step is aborted.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vectorNetworkAnalyzer, 1);
                this.ProgressBar = 0;
            }
            return (int)functionReturnCode;
        }
        #endregion

        #region High Level Noise measurement module (single element)
        /// <summary>
        /// This tests a device under test's High-Level-Noise over the test point frequencies specified in the database.
        /// </summary>
        /// <returns>Zero upon success, Negative value on cancel, Positive value on Failure</returns>
        public int HighLevelNoise()
        {
            // The same dispatch as NonRatioParm; the name passed is "HighLevelNoise".
            object thisObject = this;
            return MultipleMeasurements(ref thisObject, MethodInfo.GetCurrentMethod().Name);
        }


        /// <summary>
        /// Step 1: Initialize all paramaters necessary which are parsed from the database stimulus
        /// </summary>
        /// <param name="iteration"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public int HighLevelNoise_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            Rendalor_MS46000x vna = null;
            try
            {
                this.ProgressBar = 1;

                // Get the test specifications
                DataRow specsRow = this.GetSpecsRow(
                    "StartFreq" + "," +
                    "StartFreqUnits" + "," +
                    "StopFreq" + "," +
                    "StopFreqUnits" + "," +
                    "Measurement" + "," +
                    "TestDescription" + "," +
                    "MeasurementDescription" + "," +
                    "Stimulas" + "," +
                    "SParameter"
                );

                if (specsRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");

                // Parse the stimulus field.	
                string SparamName = specsRow["SParameter"].ToString();
                // Stimulus fields: [0]–[4] as in NonRatioParm, [5] driving ports, [6] post-sweep
                // control, [7] processing method, [8] chunk size, [9] point gap, [10] MAG/PHASE
                // (read in _Iterate), [11] stabilization minutes, [12] DUT temperature, [15]
                // temperature ID, [16] data type ID, then optional [17]–[20].
                string[] arrStim = Strings.Split(specsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);

                int testPointCount = Convert.ToInt32(arrStim[0].Trim());
                float topOfScaleYAxisdBLevel = Convert.ToSingle(arrStim[1].Trim());
                float bottomOfScaleYAxisdBLevel = Convert.ToSingle(arrStim[2].Trim());
                int referenceLevelmLevel = Convert.ToInt32(arrStim[3].Trim());

                int ifBandwidthHz = Convert.ToInt32(arrStim[4].Trim());
                int drivingPorts = Convert.ToInt32(arrStim[5].Trim());
                string postSweepControl = Convert.ToString(arrStim[6].Trim());
                string processingMethod = Convert.ToString(arrStim[7].Trim());

                // Index 9 feeds pointGap and index 8 feeds chunkSize; the two are read out of
                // field order.
                int pointGap = Convert.ToInt32(arrStim[9].Trim());
                int chunkSize = Convert.ToInt32(arrStim[8].Trim());
                int stabilizationDelayMinutes = Convert.ToInt32(arrStim[11].Trim());
                double dutRecordTemperature = Convert.ToDouble(arrStim[12].Trim());

                uint temperatureId = Convert.ToUInt32(arrStim[15].Trim());
                uint dataTypeId = Convert.ToUInt32(arrStim[16].Trim());
                // beamformer power level if required
                var beamformingAtD2CAddress = 0.0;
                // More than 17 fields means index 17 exists. An empty value there is treated as 0,
                // which disables the bias index lookup further down.
                if (arrStim.Count() > 17)
                {
                    beamformingAtD2CAddress = Convert.ToDouble(string.IsNullOrEmpty(arrStim[17].Trim()) ? "0" : arrStim[17].Trim());
                }

                // Check for Mock VNA mode
                bool mockVNAMode = false;
                // Each optional flag is read only when the string is long enough to hold its index
                // (at least 19, 20 and 21 fields); otherwise it stays false.
                if (arrStim.Length >= 19)
                {
                    mockVNAMode = Convert.ToBoolean(arrStim[18].Trim());
                }
                // Fields [19] and [20] are passed to Convert.ToBoolean without trimming, unlike
                // the mock flag.
                bool isHiIsolationModeEnabled = false, isPhaseCompensationEnabled = false;
                if (arrStim.Length >= 20)
                {
                    isPhaseCompensationEnabled = Convert.ToBoolean(arrStim[19]);
                }
                if (arrStim.Length >= 21)
                {
                    isHiIsolationModeEnabled = Convert.ToBoolean(arrStim[20]);
                }

                // Only "CONT" or "WFS" (case-insensitive under the class locale) is accepted; this
                // is checked before any analyzer session exists.
                if (postSweepControl.ToUpper(locale) != "CONT" && postSweepControl.ToUpper(locale) != "WFS")
                {
                    throw new ArgumentException("Incorrect setting in stimulus field for argument 6 post sweep control expected either 'CONT' or 'WFS', the value returned is: " + postSweepControl);
                }

                var isMovAverageRSSSelected = false;
                // MOVAVERSS selects the moving-average RSS computation and RSS selects the plain
                // one; any other text stops initialization.
                if (processingMethod.ToUpper(locale) == "MOVAVERSS")
                {
                    isMovAverageRSSSelected = true;
                }
                else if (processingMethod.ToUpper(locale) == "RSS")
                {
                    isMovAverageRSSSelected = false;
                }
                else
                {
                    throw new ArgumentException("Incorrect setting in stimulus field for argument 7 post processing method expected either 'MOVAVERSS' or 'RSS', the value returned is: " + processingMethod);
                }

                // downloads beamforming ALC slope where specified as well
                if (this.ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    // As in NonRatioParm, cancelling goes through the general catch and returns
                    // InitializingErrorShutdown. Here it happens before an analyzer is created.
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }

                // The analyzer is chosen exactly as in NonRatioParm_Initialize, but the flag comes
                // from field [18] instead of [12].
                if (mockVNAMode)
                {
                    // Mock VNA mode
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets)[0];
                }
                else
                {
                    // Create a new instance of the Vector Network Analyzer base class
                    // NOTE: Modified to allow mock vna operation.
                    VectorNetworkAnalyzerFactory.ModelNumber modNum = default(VectorNetworkAnalyzerFactory.ModelNumber);
                    if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber),
                                                                        ref modNum))
                    {
                        vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modNum,
                                                                                    (InstrumentObject.HWInterfaceType)
                                                                                    devInfo.InterfaceType,
                                                                                    devInfo.InterfaceAddress);
                    }
                    else
                    {
                        throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                    }
                    //^^END eof mock vna
                }

                // Report progress
                ReportActivity(@"Opening DUT session...");

                // Open the instrument session
                ((VectorNetworkAnalyzer_Base)vna).OpenSession(40000);

                // Update progress bar
                this.ProgressBar += 5;

                // The preset runs before the isolation, compensation and display settings so that
                // it does not reset them.
                PerformPresetWithCond(vna, temperatureId, dataTypeId);
                // Update progress bar
                this.ProgressBar += 20;

                if (isHiIsolationModeEnabled)
                {
                    ReportActivity(@"Turning on High Isolation Mode...");
                    vna.SetHighIsolationState(InstrumentObject.State.ON, 1);
                }
                else
                {
                    ReportActivity(@"Turning off High Isolation Mode...");
                    vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);
                }

                if (isPhaseCompensationEnabled)
                {
                    vna.SetPhaseCompensationState(1, InstrumentObject.State.ON);
                    ReportActivity("Set Phase compensation ON...");
                }
                else
                {
                    ReportActivity(@"Turning off Phase Compensation...");
                    vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);
                }

                // Modification for defect 65464. Choosing dual trace for magnitude phase test
                SetDUTSngTraceLayoutFormatSParamResponse(vna, SparamName, VectorNetworkAnalyzer_Base.DisplayType.LogMagAndPhase, "Log-Mag-and-Phase");
                // Dual-trace scales: both traces share the reference level and bottom, but the
                // second trace's top is ten times the first, rounded to 2 decimals (for example a
                // top of 5 becomes 50).
                SetDUTRefPosRefLevYScaleResOnDualTraceType(vna, referenceLevelmLevel, bottomOfScaleYAxisdBLevel, topOfScaleYAxisdBLevel,
                    referenceLevelmLevel, bottomOfScaleYAxisdBLevel, Convert.ToSingle(Math.Round(topOfScaleYAxisdBLevel * 10, 2)));
                SetDUTIFBW(vna, ifBandwidthHz);

                DataTable specDataTable = new DataTable();
                GetSpecDataTable(this.adapter, ref specDataTable);

                testPointCount = 0;
                decimal startFreq = new decimal(0);
                // This nested method will fill the output parameters specified above
                decimal stopFreq = this.GetTestPointsCountStartAndStopFrequency(vna, specDataTable, ref testPointCount, ref startFreq);
                SetDUTDiscreteFrequencyListFilterLow(vna, specsRow, specDataTable, startFreq / 1000000, stopFreq / 1000000, 1, testPointCount, "Parameter1");

                // The point count comes from the base-class overload with no channel argument, not
                // the channel-1 overload used in NonRatioParm.
                double dNumberOfDataPoints = ((VectorNetworkAnalyzer_Base)vna).GetSweepPoint();

                // The number of sweep data points
                ReportActivity("Number of sweep datapoints: " + dNumberOfDataPoints);

                // Integer arithmetic: with a point gap of 10 and 201 points, (500 + 2010) / 1000
                // gives 2.
                int localSweepTimeMilliseconds =
                    (500 + (pointGap * ((int)dNumberOfDataPoints))) / 1000; // add 500ms contingency to sweep-dead time for IF-stablization, DAC-ALC settling etc

                // The frequency axis is read once here and handed to _Iterate through args, where
                // its first value decides when the result index starts to advance.
                double[] xAxisData = vna.GetSweepFrequencyValues(1, (int)dNumberOfDataPoints);

                if (isPhaseCompensationEnabled)
                {
                    ReportActivity("Trigger Phase Compensation ON...");
                    // Compensation is triggered once before the noise-floor reference and again
                    // after stabilization, so each stored memory trace follows a fresh
                    // compensation.
                    vna.TriggerPhaseCompensation(1);

                    ReportActivity("Wait for phase compensation 15 seconds...");
                    Thread.Sleep(1000);
                }

                // The settling wait is 2000 ms plus 10 ms per point; for example, 201 points gives
                // 4010 ms.
                Thread.Sleep(2000 + (10 * ((int)dNumberOfDataPoints)));

                // getstabilized noise floor
                ReportActivity("Storing current trace to memory...");
                // Storing to memory, then setting DIV and the data/memory display, makes the shown
                // trace the live trace divided by this stored reference.
                vna.StoreTraceToMemory(1);

                // perform normalisation, although not absolutely necessary the normalisation had value in prod. suppt/UAT
                ReportActivity(@"Setting trace Math operation to division...");
                vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                ReportActivity(@"Displaying new normalized trace (current trace / memory trace)");
                vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);

                // temperature reporting for measurement quality assessment for the current DUTs
                if (!CheckDutTemperature(vna, dutRecordTemperature, 70, 10))
                {
                    throw new OperationCanceledException("DUT Failed to reach correct temperature range");
                }
                if (IsEngineeringMode)
                {
                    // In engineering mode the operator may replace the delay. The input is rounded
                    // to whole minutes ("2.6" becomes 3), and non-numeric input throws
                    // FormatException into the general catch.
                    string stringTime = Interaction.InputBox("Enter pre-conditioning time for DUT. Note: Default value is" + stabilizationDelayMinutes.ToString() + " minutes", "Pre-conditioning time", stabilizationDelayMinutes.ToString());
                    stabilizationDelayMinutes = Convert.ToInt32(Math.Round(Convert.ToDouble(stringTime), 0));
                }
                ReportActivity("Please wait stabilizing DUT for: " + stabilizationDelayMinutes  + " minutes before measuring High-Level-Noise");

                // Zero or negative minutes skip the wait entirely; otherwise the countdown line is
                // reported once per minute.
                for (int minutes = 0; minutes < stabilizationDelayMinutes; minutes++)
                {
                    ReportActivity("Remaining Time: " + (stabilizationDelayMinutes - minutes) + " minutes...");
                    for (int seconds = 0; seconds < 60; seconds++)
                    {
                        // Sleeping one second at a time with DoEvents between sleeps keeps the
                        // form responsive during a wait that may last many minutes.
                        Thread.Sleep(1000);
                        // updates form every second rather than jamming just on main thread whilst paused
                        Application.DoEvents();
                    }
                }

                if (isPhaseCompensationEnabled)
                {
                    ReportActivity("Trigger Phase Compensation ON...");
                    vna.TriggerPhaseCompensation(1);

                    ReportActivity("Wait for phase compensation 15 seconds...");
                    Thread.Sleep(1000);
                }

                ReportActivity("Storing current trace to memory...");
                // The memory reference is replaced after stabilization, so the normalization uses
                // the stabilized trace instead of the one stored before the wait.
                vna.StoreTraceToMemory(1);

                double[] magArr, phaseArr;

                // add RendalorVNAMsg21UnwrapBias cable length to this index which is used for the
                // Rendalor VNA magnitude-phase transformation
                var biasIndex = 0;
                // The bias index is looked up only when field [17] is positive and the analyzer's
                // option list contains one of the three codes below; otherwise it stays 0.
                if (beamformingAtD2CAddress > 0)
                {
                    // check if the bias cable is connected
                    if (vna.GetOptions().Contains("043") || vna.GetOptions().Contains("040") || vna.GetOptions().Contains("020"))
                    {
                        // find the increment of the cable delay tiem to be used for
                        // the transformation otherwise we get circular phase values
                        var cableOffsetInHertz = beamformingAtD2CAddress * 1000000;
                        // IndexOf needs an exact double match with a sweep point and returns -1
                        // when none exists.
                        biasIndex = Array.IndexOf(xAxisData, cableOffsetInHertz);
                        // The increment turns a match at position 4 into 5, and turns the -1 for
                        // no match into 0, which is the same as no bias.
                        biasIndex++;
                    }
                }

                // Only the moving-average path uses chunkSize and biasIndex; both paths use the
                // driving ports, point count, post-sweep mode and sweep time, and fill magArr and
                // phaseArr.
                if (isMovAverageRSSSelected)
                {
                    ReportActivity("Acquiring all trace data " + SparamName + " mag-phase ... post process results using RSS with moving average method at frame length = " + chunkSize);
                    ComputeTrueRMSMagnitudePhaseFromTraceRSSMovAverage(vna, drivingPorts, (int)dNumberOfDataPoints, chunkSize, postSweepControl, localSweepTimeMilliseconds, biasIndex, out magArr, out phaseArr);
                }
                else
                {
                    ReportActivity("Acquiring all trace data " + SparamName + " mag-phase ... post process results using standard RSS method");
                    ComputeTrueRMSMagnitudePhaseFromTraceRSS(vna, drivingPorts, (int)dNumberOfDataPoints, postSweepControl, localSweepTimeMilliseconds, out magArr, out phaseArr);
                }

                this.ProgressBar += 95;

                // _Iterate reads these back by position: 0 the analyzer, 1 the frequency axis, 2
                // the magnitudes and 3 the phases. The order must stay the same.
                args.Add(vna);
                args.Add(xAxisData);
                args.Add(magArr);
                args.Add(phaseArr);

                cancelOrFailReturn = ReturnCode.Success;
            }
            catch (ThreadAbortException)
            {
                // The catches close the session the same way as NonRatioParm_Initialize; vna is
                // null if the failure came before creation.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);

                // Check for any exceptions
                ReportError(ex.Message);
                cancelOrFailReturn = ReturnCode.InitializingErrorShutdown;
            }
            finally
            {
                this.ProgressBar = 0;
            }
            return (int)cancelOrFailReturn;
        }

        /// <summary>
        /// Step 2: Runs the main test
        /// </summary>
        /// <param name="iteration"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public int HighLevelNoise_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            // All four args entries are cast before the try, so missing or wrong entries throw to
            // the caller instead of being reported.
            var vna = (Rendalor_MS46000x)args[0];

            double[] xAxisData = (double[])args[1];
            double[] magArr = (double[])args[2];
            double[] phaseArr = (double[])args[3];

            try
            {
                this.ProgressBar = 1;

                // Get the spec that will be executed for this iteration
                DataRow specsRow = this.GetSpecsRow(
                    "StartFreq" + "," +
                    "StartFreqUnits" + "," +
                    "StopFreq" + "," +
                    "StopFreqUnits" + "," +
                    "Measurement" + "," +
                    "TestDescription" + "," +
                    "MeasurementDescription" + "," +
                    "Stimulas" + "," +
                    "SParameter"
                );

                if (specsRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");

                // Get the frequency information
                string testDescription = specsRow["TestDescription"].ToString();
                string measurementDescription = specsRow["MeasurementDescription"].ToString();
                // UpperLimit is read from the spec row and becomes both the graphed upper line and
                // the pass threshold.
                double upperLimit = Convert.ToDouble(specsRow["UpperLimit"]);

                // ensures the units are compatible to the VNA
                if (!specsRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") || !(specsRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ")))
                {
                    throw new ArgumentException(@"Error frequency units need to be in 'MHz'..." + Environment.NewLine
                    + "The reported start frequency units are: " + specsRow["StartFreqUnits"] + Environment.NewLine
                    + "The reported stop frequency units are: " + specsRow["StopFreqUnits"]);
                }

                decimal absStartFrq = new decimal(0);
                // The returned value is what rows are compared against for the band; the value
                // filled by ref is what is reported and graphed.
                decimal startFrq = this.GetFrequencyInHertz(ref absStartFrq, specsRow, "StartFreq");

                decimal absStopFrq = new decimal(0);
                decimal stopFrq = this.GetFrequencyInHertz(ref absStopFrq, specsRow, "StopFreq");

                string[] arrStim = Strings.Split(specsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Field [10] chooses whether this band is judged on the magnitude array or the
                // phase array.
                string dataTypeOption = Convert.ToString(arrStim[10].Trim());
                if (dataTypeOption.ToUpper(locale) != "MAG" && dataTypeOption.ToUpper(locale) != "PHASE")
                {
                    throw new ArgumentException("Incorrect setting in stimulus field for argument 10 expected either 'MAG' or 'PHASE', the value returned is: " + dataTypeOption);
                }

                // get the measurement frq list
                DataTable specDataTable = new DataTable();
                GetSpecDataTable(this.adapter, ref specDataTable);

                // Update progress bar
                this.ProgressBar += 10;

                // Create DataTable
                DataTable testPointResultsDataTable = new DataTable();
                // The empty results table gets the schema of TestPointResults, so each row added
                // below carries TestPointID and Result columns.
                if (!adapter.GetTableColumnSchema(ref testPointResultsDataTable, "TestPointResults"))
                {
                    throw new NullReferenceException("TesPointResults table schema does not exist.");
                }

                // The maximum starts at 0, so if every in-band result is negative it stays 0 and
                // its frequency stays 0.
                var maxValue = 0.0;
                decimal maxValueHz = new decimal(0);
                var j = 0;
                var result = 0.0;
                string unitopen = "";
                this.ProgressBar += 5;
                // Each in-band row raises progress by this step, dividing the remaining span up to
                // 94 across the spec rows and then halving it.
                var incPercentage = Convert.ToSingle(((94 - this.ProgressBar) / specDataTable.Rows.Count / 2));
                var percentVal = Convert.ToSingle(this.ProgressBar);
                if (dataTypeOption.ToUpper(locale) == "MAG")
                {
                    ReportActivity("Generating and Graphing Log-Magnitude results for current frequency band...");
                }
                else
                {
                    ReportActivity("Generating and Graphing Phase results for current frequency band...");
                }


                var left = new List<double>();
                var right = new List<double>();
                var upper = new List<double>();
                var lower = new List<double>();
                // Rows inside the inclusive start–stop band add a result, a graph point, the upper
                // limit and a fixed -999 lower line; rows outside the band add nothing.
                foreach (DataRow specsFreqRow in specDataTable.Rows)
                {
                    /* Row contains the parameters for the current test point */
                    var absCurrentFrq = new decimal(0);
                    decimal currentFrq = this.GetFrequencyInHertz(ref absCurrentFrq, specsFreqRow, "Parameter1");
                    if (startFrq <= currentFrq && stopFrq >= currentFrq)
                    {
                        if (dataTypeOption.ToUpper(locale) == "MAG")
                        {
                            // Results are rounded to 4 decimals before the maximum comparison, so
                            // the stored, graphed and compared values are identical.
                            result = Math.Round(magArr[j], 4);
                            unitopen = " dB";
                        }
                        else
                        {
                            result = Math.Round(phaseArr[j], 4);
                            unitopen = " deg";
                        }

                        // Update the array with the latest max value
                        if (result > maxValue)
                        {
                            // A strict greater-than keeps the first frequency at which the maximum
                            // occurs when several rows share it.
                            maxValue = result;
                            maxValueHz = absCurrentFrq;
                        }

                        var row = testPointResultsDataTable.NewRow();
                        row["TestPointID"] = specsFreqRow["TestPointID"];
                        row["Result"] = result;
                        testPointResultsDataTable.Rows.Add(row);

                        left.Add(Convert.ToDouble(absCurrentFrq));
                        right.Add(result);
                        upper.Add(upperLimit);
                        lower.Add(-999);

                        percentVal += incPercentage;
                        this.ProgressBar = Convert.ToInt32(percentVal);

                    }

                    // The array index advances for each row whose frequency is at or above the
                    // first sweep frequency. Earlier rows keep reading index 0, and later rows
                    // follow the sweep points in order.
                    if ((decimal)(Double)xAxisData[0] <= currentFrq)
                    {
                        j++;
                    }
                    // The loop stops once the index passes the last frequency entry, so spec rows
                    // beyond the sweep are ignored.
                    if (j > xAxisData.GetUpperBound(0))
                    {
                        break;
                    }
                }//eof-foreach band data

                ReportData(testDescription + " (" + measurementDescription + ")", left, right, upper, lower, "", "");

                // The band passes when the largest result is at or below the upper limit, for
                // example a maximum of 1.2 dB against a limit of 1.5.
                var highLevelNoiseTestResult = maxValue <= upperLimit ? ReturnCode.Success : ReturnCode.FAIL;
                this.ProgressBar = 95;
                // The maximum is stored with its unit suffix, and its frequency is stored both as
                // a number and as text with " MHz" appended.
                this.SaveResultsIntoDatabase(Convert.ToBoolean(highLevelNoiseTestResult),
                                              maxValue,
                                              maxValue + unitopen, Convert.ToDouble(maxValueHz), Convert.ToDouble(maxValueHz) + " MHz", "", ref testPointResultsDataTable);
                cancelOrFailReturn = highLevelNoiseTestResult;

                // A fixed two-second pause before returning, after the results are saved.
                Thread.Sleep(2000);
            }
            catch (ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                cancelOrFailReturn = ReturnCode.TestTerminatedByUserIntevention;
            }
            catch (Exception ex)
            {
                // Failures close the session and return TestingErrorShutdown; the analyzer in args
                // is not cleared.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);

                // Check for any exceptions
                ReportError(ex.Message);
                cancelOrFailReturn = ReturnCode.TestingErrorShutdown;
            }
            finally
            {
                this.ProgressBar = 100;
            }//eo-finally

            return (int)cancelOrFailReturn;
        }//eof-method
        #endregion//End High Level Noise Test
    }
}
