/*
 * Runs power-verification tests on a vector network analyzer under test. Each test is an entry
 * method plus _Initialize, _Iterate and _Terminate methods, and these share state only through the
 * args list. Initialize reads the comma-separated stimulus fields from the spec row, opens and
 * configures the analyzer and, in most tests, an external power meter, then appends the instrument
 * objects (and in some tests a precomputed trace) to args in a fixed order. Iterate reads those
 * objects back by index, steps through the test-point frequencies from the database, measures or
 * reads a value for each point, tracks a worst-case or minimum value, plots each point and
 * collects per-point result rows. Terminate holds the sweep or turns RF off and closes the
 * sessions. Within each phase, ThreadAbortException becomes SessionError, and any other exception
 * is reported and becomes SystemError.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Threading;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.PowerMeter;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;
using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary
{
    /// <summary>
    /// A Power test class
    /// </summary>
    internal class Verification : Common
    {
        /// <summary>
        /// Holds the same array reference the base constructor receives; arrays are reference types
        /// in C#, so later changes by the caller to its elements are visible through this field.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        /// <summary>
        /// Creates an instance of this test class
        /// </summary>
        /// <param name="selectedTestID">The selected test ID (these are different IDs from those the TestExec uses)</param>
        /// <param name="databaseAdapter">The database adapter for the global database</param>
        /// <param name="pipeName">The name of the pipe for communication with the user interface</param>
        public Verification(long[] selectedTestID, Adapter databaseAdapter, string pipeName) : base(selectedTestID, databaseAdapter, pipeName)
        {
            // copy the parameter to a private variable for use in other methods
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Disposes of any resources held by this instance
        /// </summary>
        /// <param name="isDisposing">True when disposing; false when destructing</param>
        protected override void Dispose(bool isDisposing)
        {
            // Adds no cleanup of its own; in this class, instrument sessions are closed by the
            // Terminate methods and the catch blocks, not here.
            base.Dispose(isDisposing);
        }

        /// <summary>
        /// Template method that makes multiple measurements using the Initialize/Iterate/Terminate methods
        /// for use in sub classes for an Alc Verify power meter test measurement
        /// </summary>
        /// <returns>An ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyPowerMeter()
        {
            object testObject = this; // the object that has the three methods
            // GetCurrentMethod().Name yields "AlcVerifyPowerMeter" at run time, so the name handed
            // to MultipleMeasurements is the prefix shared by the three phase methods below; keep
            // that prefix identical in all four if any of them is renamed.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an Alc Verify power meter test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyPowerMeter_Initialize(int iteration, ref List<object> args)
        {
            // Default result only: every path through the try either sets PASS or is overwritten
            // in one of the catch blocks.
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            // Declared outside the try so the catch blocks can close whichever instrument was
            // opened before a failure; both stay null until they are created.
            Rendalor_MS46000x vna = null;
            IPowerMeter powerMeter = null;

            try
            {
                // Progress starts at 1 and grows in steps of 5, 3, 3, 3 and 3 during setup; the
                // finally block resets it to 0 whatever the outcome.
                ProgressBar = 1;

                // Fetches the spec row for the current test with the listed columns; Stimulas
                // holds the comma-separated settings parsed below, and a null row aborts the phase
                // through the generic catch as SystemError.
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Strings.Split from Microsoft.VisualBasic splits on the comma without trimming,
                // so fields can carry spaces; most numeric fields below are trimmed before they
                // are converted.
                string[] stimulasFields = Strings.Split(row["Stimulas"].ToString(), ",");
                // GetUpperBound(0) is the last index, one less than the field count; for example,
                // 12 fields give 11, which enables the averaging, port and dual-sensor reads below
                // but not the temperature block.
                int nUpperLimitIndex = stimulasFields.GetUpperBound(0); // how many items
                // Number of measurements for power averaging
                bool bUsePowerAverage = false; // If true, use average of the measurements to get the power
                int nNumOfMeasToAverage = 0; // How many measurements to average
                // When the temperature block runs, TryParse overwrites temperature and timeOut;
                // otherwise enableSweeping stays false and neither default is used.
                bool enableSweeping = false;
                double temperature = 0;
                int timeOut = 10;
                // Maps a frequency-option name to the temperature wanted for it; it is filled from
                // field 12 and looked up later with the option read back from the analyzer.
                Dictionary<string, double> temperaturesPerOption = new Dictionary<string, double>();
                // Temperature settings are read only when there are more than 13 fields: field 12
                // is a space-separated list of name:value pairs with one delimiter character at
                // each end, field 13 is the upper temperature bound and field 14 is the timeout.
                if (stimulasFields.Length > 13)
                {
                    // Getting the temperature settings
                    string temperatureInfo = stimulasFields[12].Substring(1, stimulasFields[12].Length - 2);
                    // Substring drops the first and last character, so "(A:25 B:30)" becomes "A:25
                    // B:30", which splits into "A:25" and "B:30".
                    string[] parts = temperatureInfo.Split(' ');
                    foreach (string tempPart in parts)
                    {
                        // Each pair must split on ':' into exactly two parts; a missing or extra
                        // colon aborts setup with ArgumentException, which ends as SystemError.
                        string[] tempInfo = tempPart.Split(':');
                        if (tempInfo.Length != 2)
                            throw new ArgumentException("Invalid minimum temperature DUT setting on stimulas(12)");
                        // Without this check, Dictionary.Add would throw on the repeated key with
                        // a generic message; this check names the duplicate option instead.
                        if (temperaturesPerOption.ContainsKey(tempInfo[0]))
                            throw new ArgumentException("Duplicate option-temperature on stimulas[12] duplicate option: " + tempInfo[0]);
                        // double.Parse uses the current culture and throws FormatException on text
                        // that is not a number; for example, "25" gives 25.0 but "25C" fails.
                        temperaturesPerOption.Add(tempInfo[0], double.Parse(tempInfo[1]));
                    }
                    // Parse failures here throw OperationCanceledException, which the generic
                    // catch still reports and turns into SystemError.
                    if (!double.TryParse(stimulasFields[13], out temperature))
                        throw new OperationCanceledException("Upper temperature limit parsing error. Please check stimulas[13]");
                    if (!int.TryParse(stimulasFields[14], out timeOut))
                        throw new OperationCanceledException("Time out limit parsing error. Please check stimulas[14]");
                    // Makes the temperature check run once the analyzer has been set up.
                    enableSweeping = true;
                }

                // Field 9 exists once the upper bound exceeds 8. A count above 0 turns on repeat
                // averaging with that count, while 0 or a negative count leaves averaging off.
                // Convert.ToInt32 throws on text that is not a number.
                if (nUpperLimitIndex > 8)
                {
                    nNumOfMeasToAverage = Convert.ToInt32(stimulasFields[9].Trim());
                    if (nNumOfMeasToAverage > 0)
                    {
                        bUsePowerAverage = true;
                    }
                }

                string sPortNumber = string.Empty;
                bool bUsePmPortB = false;
                // Field 10 selects the sensor port: any text containing B, in either case, such as
                // "b" or "PortB", switches to port B, and anything else keeps port A.
                if (nUpperLimitIndex > 9)
                {
                    sPortNumber = Convert.ToString(stimulasFields[10].Trim());
                    if (sPortNumber.ToUpper().Contains("B"))
                    {
                        bUsePmPortB = true;
                    }
                }
                bool bUsePowerMeterKitty = false;
                // Field 11 must be text that Convert.ToBoolean accepts, such as "True" or "false";
                // any other text throws FormatException and setup ends as SystemError.
                if (nUpperLimitIndex > 10)
                {
                    bUsePowerMeterKitty = Convert.ToBoolean(stimulasFields[11].Trim());
                }

                // Takes the first power meter the factory builds from the station's asset list.
                // The cast requires assets to be a List<List<object>> at run time, and indexing an
                // empty result throws.
                powerMeter = PowerMeterFactory.GetPowerMeters((List<List<object>>)assets, 1)[0];

                ReportActivity("Opening Power Meter session...");
                // Opens the meter session before any sensor check, because the verification calls
                // that follow talk to the meter; analyzer sessions in this class are opened the
                // same way with 100000 as the first argument.
                powerMeter.OpenSession(60000, false, true, true);

                // Defaults for a single sensor on port A, read on channel 1; the port B branch
                // below changes the sensor port, the channel configuration and the error texts
                // together.
                PowerMeter_Base.SensorPort sensorPort = PowerMeter_Base.SensorPort.A;
                PowerMeter_Base.ChannelNumber channel1 = PowerMeter_Base.ChannelNumber.Number1;
                PowerMeter_Base.ChannelConfiguration singleChanConfig =
                    PowerMeter_Base.ChannelConfiguration.Single;
                string strVerifyPwrSnsr = "Failed to verify Power sensor on port A";
                string strCalPwrSnsr = "Failed to calibrate Power Sensor on Port A";
                if (bUsePmPortB)
                {
                    // use Port B on the power meter... if we are using one
                    strVerifyPwrSnsr = "Failed to verify Power sensor on port B";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port B";
                    sensorPort = PowerMeter_Base.SensorPort.B;
                    singleChanConfig = PowerMeter_Base.ChannelConfiguration.Single2;
                }
                // Dual-sensor mode verifies and checks the calibration of both ports A and B,
                // stopping at the first port that fails. It leaves sensorPort and singleChanConfig
                // as chosen above, so the meter is still configured for that port.
                if (bUsePowerMeterKitty)
                {
                    // use Port A and B on the power meter... if we are using one
                    strVerifyPwrSnsr = "Failed to verify Power sensor on port A";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port A";
                    if (!VerifyPowerSensor(powerMeter, PowerMeter_Base.SensorPort.A, false))
                        throw new Exception(strVerifyPwrSnsr);
                    if (!VerifySensorCalibration(powerMeter, PowerMeter_Base.SensorPort.A))
                        throw new Exception(strCalPwrSnsr);

                    strVerifyPwrSnsr = "Failed to verify Power sensor on port B";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port B";
                    if (!VerifyPowerSensor(powerMeter, PowerMeter_Base.SensorPort.B, false))
                        throw new Exception(strVerifyPwrSnsr);
                    if (!VerifySensorCalibration(powerMeter, PowerMeter_Base.SensorPort.B))
                        throw new Exception(strCalPwrSnsr);
                }
                else
                {
                    // Single-sensor path: checks only the chosen port, using the messages picked
                    // above, so a failure names that port.
                    if (!VerifyPowerSensor(powerMeter, sensorPort, false))
                    {
                        throw new Exception(strVerifyPwrSnsr);
                    }
                    if (!VerifySensorCalibration(powerMeter, sensorPort))
                    {
                        throw new Exception(strCalPwrSnsr);
                    }
                }

                ProgressBar += 5;

                ReportActivity("Setting up Power Meter...");
                // Reset comes after the sensor checks and before the configuration, so every
                // setting below is applied to a freshly reset meter.
                powerMeter.Reset(); // reset the power meter
                powerMeter.SetChannelConfiguration(channel1, singleChanConfig);
                // Channel 1 is configured and later read in every case, including port B, where
                // only the configuration value passed above differs.
                powerMeter.SetChannelResolution(channel1, 2);

                // Automatic low-level averaging is switched off on the sensor port in use before
                // the explicit averaging choice is applied.
                powerMeter.SetAutoLowLevelAveraging(sensorPort,
                                                    PowerMeter_Base.LowLevelAveragingMode.OFF);

                // Repeat averaging uses the count from field 9, for example 8 readings; with
                // averaging off, the count argument is -1.
                if (bUsePowerAverage)
                {
                    // fixed time averaging is enabled
                    ReportActivity($"Set Power Meter average count to: {nNumOfMeasToAverage}...");
                    powerMeter.SetAveraging(sensorPort, PowerMeter_Base.AveragingType.RPT,
                                            nNumOfMeasToAverage);
                }
                else
                {
                    // no averaging
                    powerMeter.SetAveraging(sensorPort, PowerMeter_Base.AveragingType.OFF, -1);
                }

                ProgressBar += 3;

                VectorNetworkAnalyzerFactory.ModelNumber modelNumber = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // The model number, with its revision removed by ModelNumberWithoutRev, must be
                // known to the factory; otherwise setup stops with an exception that names the
                // full model number from devInfo.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), ref modelNumber)) {
                    // The factory result is cast to Rendalor_MS46000x; an object of any other
                    // class throws InvalidCastException here, which is caught as SystemError.
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNumber,
                        (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                } else {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                // open UUT session
                ReportActivity("Opening DUT session...");
                // The analyzer session is opened only after the power meter is fully set up, so a
                // meter failure never leaves an analyzer session open.
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                // Preset comes first so that every setting that follows starts from the analyzer's
                // default state.
                vna.Preset(false);
                // set up vna to display log-mag
                ReportActivity("Turning off High Isolation Mode...");
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);
                ReportActivity("Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF); // turn off phase compensation
                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear); // Set sweep type to Linear
                ReportActivity("Disabling IF Gain Cal ...");
                vna.SetIfCalState(InstrumentObject.State.OFF);

                // configure for single trace per channel
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                // Single-pane layout with channel 1 active and one trace, so trace 1 of channel 1
                // is the one every later call addresses.
                vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveChannel(1);
                ProgressBar += 3;

                // set up number of traces per channel (one trace on the screen)
                ReportActivity("Setting DUT Trace count to 1 ...");
                vna.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveTrace(1, 1);

                // set up the trace format
                ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                // Log-magnitude format, with smoothing and trace averaging off, so each point is
                // shown in dB without any smoothing or averaging applied.
                vna.SetTraceFormat(1,
                                   Rendalor_MS46000x.DisplayType.LogMag);
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);

                // The temperature check runs after the analyzer is configured because it reads the
                // frequency option from the analyzer itself.
                if (enableSweeping)
                {
                    // Setting the temperature
                    string[] frequencyOption = vna.GetModelFreqOption().Split('-'); //24.5-M40-M46 expected format
                    double desiredTemperature;
                    // The second dash-separated part of the option string is the dictionary key,
                    // so "24.5-M40-M46" yields "M40". A string with no dash throws
                    // IndexOutOfRangeException on [1], and a key not in the dictionary cancels the
                    // test.
                    if (temperaturesPerOption.ContainsKey(frequencyOption[1]))
                        desiredTemperature = temperaturesPerOption[frequencyOption[1]];
                    else throw new OperationCanceledException("Stimulas field #13 didn't have temperature value for option: " + frequencyOption[1]);
                    // CheckDutTemperature receives the option's target temperature, the upper
                    // bound from field 13 and the timeout from field 14; a false result cancels
                    // the test.
                    if (!CheckDutTemperature(vna, desiredTemperature, temperature, timeOut))
                        throw new OperationCanceledException("DUT Failed to reach correct temperature range");
                }

                // The operator is asked to confirm only after both instruments are set up; Cancel
                // throws OperationCanceledException, and the generic catch then closes both
                // sessions.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test prompt asking for the test to proceed
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 3;
                // Order matters: Iterate reads these back as args[0] to args[3], so the analyzer,
                // meter, sensor port and channel must be appended in exactly this order.
                args.Add(vna);
                args.Add(powerMeter);
                args.Add(sensorPort);
                args.Add(channel1);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // ThreadAbortException is caught before the general Exception catch, which would
                // otherwise also match it; this path closes the sessions but reports no text.
                // Where thread aborts are supported, the runtime raises the abort again at the end
                // of this block, after the cleanup and the finally block have run.
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                // Any other failure closes the meter and analyzer opened so far, reports the
                // message and returns SystemError; vna is still null here if the failure came
                // before the analyzer was created.
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                // Resets progress for the Iterate phase, which starts its own progress at 5.
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use in sub classes for an AlcVerify Power Meter test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the iteration</returns>
        public int AlcVerifyPowerMeter_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            // These casts depend on the order in which Initialize appended the objects; they run
            // before the try, so a wrong order or a short list throws out of this method without
            // passing through its catch blocks.
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            IPowerMeter powerMeter = (IPowerMeter)args[1];
            PowerMeter_Base.SensorPort sensorPort = (PowerMeter_Base.SensorPort)args[2];
            PowerMeter_Base.ChannelNumber channelNumber = (PowerMeter_Base.ChannelNumber)args[3];

            try
            {
                // Progress goes to 5, then 8, then 13 during setup, advances across the test
                // points, jumps to 95 before saving, and the finally block sets it to 100.
                ProgressBar = 5;

                // The spec row is fetched again rather than passed through args, so each phase
                // reads the stimulus fields itself.
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // get the test specs
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Field layout for this test: 0 is the point count, 1 the Y scale, 2 the reference
                // level, 3 the reference position, 4 the IF bandwidth, 6 the port power, 7 an
                // offset added to each reading and 8 a wait in seconds; field 5 is not read here.
                int testPointCount = Convert.ToInt32(dutPowerSpecs[0].Trim());
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                double user_ifbw = Convert.ToDouble(dutPowerSpecs[4].Trim());
                double user_power = Convert.ToDouble(dutPowerSpecs[6].Trim());
                decimal fudgeFactor = Convert.ToDecimal(dutPowerSpecs[7].Trim());
                double waitingTime = Convert.ToDouble(dutPowerSpecs[8].Trim());
                ProgressBar += 3;

                // get spec limits
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                string sParam = row["SParameter"].ToString();
                // These two columns are not in the list given to GetSpecsRow, so the row must
                // carry them anyway; DataRow's indexer throws ArgumentException for a column that
                // is not there.
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);
                // The port number is the last character of SParameter, so "S21" gives 1 and "S43"
                // gives 3; a last character that is not a digit makes Convert.ToInt32 throw
                // FormatException.
                int nPmPortNumber = Convert.ToInt32(sParam.Substring(sParam.Length - 1, 1));

                // set freq values
                decimal startFreq = 0;
                // GetFrequencyInHertz returns the frequency in Hz, which every instrument call
                // uses, and fills the ref variable, which the messages print beside the unit
                // column and which the in-range test in the loop compares.
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                // Test points are fetched by the base testID; a database failure is reported here
                // and, through the exception, reported again by the generic catch.
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                // An empty point list stops the test: nothing would be measured, and the progress
                // step computed below divides by the row count.
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }
                // open datatable for table row insertion as test results are iterated
                DataTable testPointResults = new DataTable();
                // Loads only the schema of TestPointResults, giving an empty table whose NewRow
                // matches the database columns; a row is added for each measured point and the
                // table is passed to SaveResultsIntoDatabase.
                if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
                {
                    throw new NullReferenceException("TestPointsResults table schema does not exist.");
                }

                // set PNA params
                ReportActivity("Setting Parameter type to " + sParam + "...");
                // Enum.Parse needs SParameter to match a MeasurementParameter member name exactly,
                // including case; otherwise it throws ArgumentException.
                vna.SetMeasurementParameter(1, 1,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter),
                                                       sParam));
                ReportActivity("Setting DUT IF Bandwidth to " + user_ifbw.ToString(locale) + " Hz...");
                // The bandwidth is truncated to int and cast to the IFBandwidth enum, so 1000.9
                // becomes 1000; an enum cast does not check that the number is a defined member.
                vna.SetIFBW(1,
                            (VectorNetworkAnalyzer_Base.IFBandwidth)(int)user_ifbw);
                ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
                vna.SetTracePerDivScale(1,
                                        1, user_yscale);
                ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) + " dB...");
                vna.SetTraceReferenceLevel(1,
                                           1, user_RefVal);
                ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
                               " dB...");
                vna.SetTraceReferencePosition(1,
                                              1, user_RefPos);
                ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...");
                // CW sweep is off while the start/stop range and the sweep point count are set,
                // and is turned back on afterwards with its own point count.
                vna.SetCwSweepModeState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting Start frequency to " + startFreq + " " +
                               row["StartFreqUnits"] + " and Stop Frequency to " + stopFreq + " " +
                               row["StopFreqUnits"] + "...");
                // A false result from the helper means the analyzer did not accept the range, and
                // setup stops with ArgumentException.
                if (!SetShocklineStartStopFrequencies(vna, 1,
                                                      startFreqActual, stopFreqActual))
                    throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                /// Proper Sweeping
                if (testPointCount > 5) // must have minimum of 5 points to measure for specification tests
                {
                    // Counts above 5 are used as given; 5 or fewer are multiplied by 17, so 5
                    // gives 85 sweep points and 3 gives 51. A count of exactly 5 also takes the
                    // multiplied branch.
                    ReportActivity("Setting datapoints to " + testPointCount + " with CW mode off...");
                    vna.SetSweepPoint(1, testPointCount);
                }
                else // if we enter less than 5 points, adjust to 85 points for the test (5 datapoints * 17)
                {
                    ReportActivity("Setting datapoints to " + 17 * testPointCount + " with CW mode off...");
                    vna.SetSweepPoint(1, testPointCount * 17);
                }
                ReportActivity("Setting CW frequency to sweep start frequency initially...");
                // The CW frequency is set to the start of the range before CW mode is switched on;
                // the loop below then moves it point by point.
                vna.SetCwFreq(1, startFreqActual,
                              InstrumentObject.FrequencyUnit.Hz);
                ReportActivity("Setting DUT CW Sweep mode state to ON...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.ON);
                ReportActivity("Setting No of CW datapoints to " + 17 * testPointCount + "...");
                // The CW point count is always 17 times field 0, whichever branch set the normal
                // sweep points; for example, 201 gives 3417.
                vna.SetCwSweepPoint(1, testPointCount * 17);

                // Ports 1 and 2 are driven together, as are ports 3 and 4; any other last digit of
                // SParameter stops the test with ArgumentException.
                if (nPmPortNumber == 1 || nPmPortNumber == 2)
                {// TEST SET MODEL 
                    // If IsPowerLevelLowHighOption accepts the whole-number part of field 6 (the
                    // cast truncates, so -5.7 becomes -5), the analyzer's power state is set from
                    // that code instead of an explicit level. The nominal power used to find the
                    // worst case then becomes the midpoint of the limits; for example, limits -3
                    // and 3 give 0.
                    if (IsPowerLevelLowHighOption((int)user_power)) {
                        SetDUTPowerState(vna, (int)user_power);
                        user_power = (lowerLimit + upperLimit) / 2;
                        ReportActivity("Computed mid-point of upper and lower specifications is: " + user_power + " dBm, this value will be utilized to locate worst-case data point...");
                    }
                    else {
                        ReportActivity("Setting DUT Port1 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 1, user_power);
                        ReportActivity("Setting DUT Port2 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 2, user_power);
                    }
                }
                else if (nPmPortNumber == 3 || nPmPortNumber == 4)
                {
                    // XGRID MODEL
                    ReportActivity("Setting DUT Port3 Power to " + user_power + " dBm...");
                    vna.SetPortPower(1, 3, user_power);
                    ReportActivity("Setting DUT Port4 Power to " + user_power + " dBm...");
                    vna.SetPortPower(1, 4, user_power);
                }
                else
                {
                    throw new ArgumentException("Invalid PORT value for this test '" + nPmPortNumber + "'");
                }
                Thread.Sleep(1000); // wait 1 seconds for the power level to settle

                // set up range for measurement
                decimal measPower = (decimal)user_power;
                // set up the data for the measurement
                decimal freqChecked = 0;
                // measPower starts at the nominal power, so a reading replaces it only if it is
                // farther from nominal; if every reading equals nominal, the nominal value itself
                // is judged and freqChecked stays 0.
                decimal pmMeasurement = 0;
                ProgressBar += 5;
                // iterate thru the list of test frequencies
                float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
                // Each measured point advances progress by dSpecFull, which spreads half of the
                // span from the current value up to 94 across all rows. With progress at 13 and 27
                // rows, the step is (94 - 13) / 27 / 2 = 1.5, reaching 54 after rounding before
                // the jump to 95. Rows outside the range do not advance it.
                float dCurrentPos = ProgressBar;

                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    // Each point's frequency comes from Parameter1, with its unit in
                    // Parameter1Unit.
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");

                    // Only points whose frequency, as filled into the ref values by
                    // GetFrequencyInHertz, lies inside the spec row's start and stop are measured,
                    // both ends included; the others are skipped without a result row.
                    if (startFreq <= ptFreq && stopFreq >= ptFreq)
                    {
                        ReportActivity("Setting DUT CW frequency to " + ptFreq + " " +
                                       pt["Parameter1Unit"] + "...");
                        // Only the point equal to the stop frequency is applied with SetCwFreq;
                        // every other point is applied by moving the start frequency to it.
                        if (ptFreqActual == stopFreqActual)
                        {
                            vna.SetCwFreq(1, ptFreqActual,
                                          InstrumentObject.FrequencyUnit.Hz);
                        }
                        else
                        {
                            vna.SetStartFreq(1, ptFreqActual,
                                             InstrumentObject.FrequencyUnit.Hz);
                        }
                        // The power meter is given the same frequency in Hz, on the sensor port
                        // chosen in Initialize, before the reading is taken.
                        SetPmFrequency(powerMeter, sensorPort, ptFreqActual);

                        // wait
                        Thread.Sleep((int)(1000 * waitingTime));
                        // extra wait for low power levels
                        if (user_power < -3)
                        {
                            // Together with the wait above, which converts field 8 from seconds to
                            // milliseconds (0.25 gives 250), points get 450 ms more when the
                            // nominal power is below -3.
                            Thread.Sleep(450);
                        }
                        // checking the powermeter reading
                        pmMeasurement = FastPmMeasurement(powerMeter, channelNumber, 1);
                        // Field 7 is added to the reading and the sum is rounded to two places;
                        // Math.Round on decimal rounds halves to even. For example, -10.237 + 0.15
                        // = -10.087 becomes -10.09. The rounded value is what is plotted, stored
                        // and judged.
                        pmMeasurement = Math.Round(pmMeasurement + fudgeFactor, 2);
                        ReportActivity("For Frequency = " + ptFreq + " " + pt["Parameter1Unit"] + " : Measured value = " + pmMeasurement + " dBm...");

                        // keep the reading farthest from the nominal power
                        if (Math.Abs(pmMeasurement - (decimal)user_power) > Math.Abs(measPower - (decimal)user_power))
                        {
                            // Example with nominal -5: a reading of -5.3 is 0.3 away and replaces
                            // the starting value; a later -4.6 is 0.4 away and replaces -5.3, so
                            // -4.6 and its frequency are reported.
                            measPower = pmMeasurement;
                            freqChecked = ptFreq;
                        }
                        // create graph
                        ReportActivity("Sending trace data to graph...");
                        // Each point is plotted with the row's limits, under a series name that
                        // joins TestDescription and MeasurementDescription.
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq), (double)pmMeasurement, upperLimit, lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults.NewRow();
                        // One result row per measured point, keyed by the test point's ID.
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = pmMeasurement;
                        testPointResults.Rows.Add(testrow);

                        // bump the progress bar forward
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                }

                // set the VNA to continuous sweep
                ReportActivity("Setting DUT to continuous sweep mode...");
                // Returns channel 1 to continuous sweep once the last point has been measured.
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Continuous);

                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // Both limits are exclusive: a worst-case value exactly on either limit fails.
                if ((double)measPower > lowerLimit && (double)measPower < upperLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                // The worst-case value and its frequency are saved with text forms for display;
                // the frequency text is always labelled MHz.
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), Convert.ToDouble(measPower),
                                        measPower + " dBm", Convert.ToDouble(freqChecked),
                                        Convert.ToDouble(freqChecked) + " MHz", "", ref testPointResults);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                // An Iterate failure closes both sessions here; only the local references are set
                // to null, and args still holds the same objects.
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                // Progress is forced to 100 whatever the outcome.
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for an AlcVerify Power Meter test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyPowerMeter_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            // Only the analyzer and the meter are needed; the port and channel entries in args are
            // ignored here.
            IPowerMeter powerMeter = (IPowerMeter)args[1];

            try
            {
                ProgressBar = 98;

                ReportActivity("Turning Off RF Output...");
                // Holds the sweep and then turns RF off while it is held.
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Hold);
                vna.SetHoldModeRfState(InstrumentObject.State.OFF);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                // Closing happens in finally, so both sessions are closed even when holding the
                // sweep or turning RF off throws.
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Template method that makes multiple measurements using the Initialize/Iterate/Terminate methods
        /// for use in sub classes for an Alc Verify Power test measurement with HP Power Sensor calibrater used
        /// </summary>
        /// <returns>An ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyTethered()
        {
            object testObject = this; // the object that has the three methods
            // Same pattern as AlcVerifyPowerMeter, with this method's name as the prefix for the
            // tethered phase methods below.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyTethered_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = null;
            // Held as the concrete HP_437x type because this test calls zero, 0 dBm calibration
            // and cal-factor methods on it; the cast of the factory's first meter throws
            // InvalidCastException for any other meter class, ending as SystemError.
            HP_437x powerMtr = null;

            try
            {
                ProgressBar = 1;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // retrieve calibraiton factor for the HP 437x power meter
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Field 6 times three is the key passed to LookupValue for the calibration factor;
                // for example, a field of 10 looks up 30.
                double dblScaling = Convert.ToDouble(dutPowerSpecs[6].Trim()) * 3;
                // get control
                powerMtr = (HP_437x)PowerMeterFactory.GetPowerMeters((List<List<object>>)assets, 1)[0];

                // open characterization data
                string serial = string.Empty;
                CharacterizationHelper charac = null;
                int portNumber = 1; // always use port A on the power sensor
                // The sensor's serial is found from asset port 1 and used to open its
                // characterization data in StationData.mdb under ATEDataFolder. If no serial is
                // found, the operator is told and the method returns 0 directly, before any
                // session is opened; the finally block still resets progress.
                if (FindAssetNumber(portNumber, ref serial))
                {
                    charac = new CharacterizationHelper(Path.Combine(ATEDataFolder, "StationData.mdb"),
                                                        serial);
                }
                else
                {
                    ReportError("Can't find CF data for the HP Reference sensor!");
                    ShowExecMessage(
                        "Can't find CF data for the HP Reference sensor!\nPlease add the appropriate Sensor using Asset Utility.\n",
                        MsgBoxStyle.OkOnly);
                    return 0;
                }

                decimal refCF = 0;
                ReportActivity("Lookup Ref CalFactor value for power sensor...");
                string sensorConnected = charac.LookupModel();
                // Looks up the connected sensor's model and the calibration factor that is later
                // used when calibrating against the reference.
                refCF = charac.LookupValue("CalibrationFactor", (decimal)dblScaling);
                ReportActivity("Ref CalFactor value : " + refCF.ToString(locale) +
                               " for power sensor " + sensorConnected);

                // The first prompt comes before the meter session is opened; Cancel ends the phase
                // as SystemError through the generic catch.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test confirmation for the power check
                {
                    throw new OperationCanceledException();
                }

                ReportActivity("Opening Power Meter session...");
                powerMtr.OpenSession(60000, false, true, true);
                ProgressBar += 5;

                ReportActivity("Setting up Power Meter...");
                powerMtr.Reset();
                powerMtr.SetChannelResolution(PowerMeter_Base.ChannelNumber.Number1, 2);

                // zeroCalOk stays true when the operator answers No, so the zero and calibration
                // step is skipped and setup continues; only Yes runs that step, with the looked-up
                // factor and a threshold of -40.
                bool zeroCalOk = true;
                MsgBoxResult zeroCalAnswer = ShowTestPrompt(2, MsgBoxStyle.YesNoCancel);
                if (zeroCalAnswer == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }
                if (zeroCalAnswer == MsgBoxResult.Yes) // zero/cal the HP sensor against the reference oscillator
                {
                    zeroCalOk = checkHPSensorZeroCALAndPerform_REF(powerMtr, refCF, -40d);
                }
                // A false result shows a message and returns 0 directly, skipping all of the
                // analyzer setup below.
                if (!zeroCalOk)
                {
                    ShowExecMessage("FAILED! to zero/cal the HP power sensor.", MsgBoxStyle.OkOnly);
                    return 0;
                }

                ProgressBar += 3; // measurement in progress 2

                // open DUT session
                vna =
                    new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                         devInfo.InterfaceAddress);
                // Unlike AlcVerifyPowerMeter, the analyzer object here is constructed directly
                // rather than through the model-number factory.
                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3; // measurement in progress 3

                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear); // Set sweep type to Linear
                ReportActivity("Disabling IF Gain Cal ...");
                vna.SetIfCalState(InstrumentObject.State.OFF);

                // configure for single trace per channel
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveChannel(1);
                ProgressBar += 3; // measurement in progress 4

                // set up number of traces per channel (one trace on the screen)
                ReportActivity("Setting DUT Trace count to 1 ...");
                vna.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveTrace(1, 1);

                // set up the trace format
                ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                vna.SetTraceFormat(1,
                                   Rendalor_MS46000x.DisplayType.LogMag);
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);

                // A third prompt asks for confirmation once both instruments are ready; Cancel
                // closes both through the generic catch.
                if (ShowTestPrompt(3, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test prompt for the test confirmation
                {
                    throw new OperationCanceledException();
                }

                // Iterate expects this order: the analyzer at index 0, the meter at 1 and the
                // characterization data at 2.
                args.Add(vna);
                args.Add(powerMtr);
                args.Add(charac);
                ProgressBar += 3;
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                if (powerMtr != null)
                {
                    powerMtr.CloseSession();
                    powerMtr = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMtr != null)
                {
                    powerMtr.CloseSession();
                    powerMtr = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use in sub classes for an AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the iteration</returns>
        public int AlcVerifyTethered_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            HP_437x powerMtr = (HP_437x)args[1];
            // The characterization data opened in Initialize supplies a cal factor for each test
            // frequency.
            CharacterizationHelper charac = (CharacterizationHelper)args[2];
            // Declared outside the try so the finally block can dispose of the writer even when a
            // failure happens while writing.
            StreamWriter sw = null;
            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // The field layout here differs from the meter-based test: 0 is the point count, 1
                // to 4 are the display settings and IF bandwidth, and 5 is the wait in seconds;
                // the port power comes from each test point's Parameter2 instead of a stimulus
                // field.
                int testPointCount = Convert.ToInt32(dutPowerSpecs[0].Trim());
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                double user_IFBw = Convert.ToDouble(dutPowerSpecs[4].Trim());
                double waitingTime = Convert.ToDouble(dutPowerSpecs[5].Trim());
                ProgressBar += 3; // measurement in progress 2

                // get spec values
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                string sParam = row["SParameter"].ToString();
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);

                // In the loop below, only 1 or 2 is accepted as the last digit of SParameter, and
                // that single port is driven.
                int nPowerPortNumber = Convert.ToInt32(sParam.Substring(sParam.Length - 1, 1));

                // set freq values
                decimal startFreq = 0;
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                DataTable testPointResults = new DataTable();
                if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
                {
                    throw new NullReferenceException("TestPointsResults table schema does not exist.");
                }

                // set PNA params
                ReportActivity("Setting Parameter type to " + sParam + "...");
                vna.SetMeasurementParameter(1, 1,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter),
                                                       sParam));
                ReportActivity("Setting DUT IF Bandwidth to " + user_IFBw.ToString(locale) + " Hz...");
                vna.SetIFBW(1,
                            (VectorNetworkAnalyzer_Base.IFBandwidth)(int)user_IFBw);
                ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
                vna.SetTracePerDivScale(1,
                                        1, user_yscale);
                ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) +
                               " dB...");
                vna.SetTraceReferenceLevel(1,
                                           1, user_RefVal);
                ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
                               " dB...");
                vna.SetTraceReferencePosition(1,
                                              1, user_RefPos);
                ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting Start frequency to " + startFreq + " " +
                               row["StartFreqUnits"] + " and Stop Frequency to " + stopFreq + " " +
                               row["StopFreqUnits"] + "...");
                if (!SetShocklineStartStopFrequencies(vna, 1,
                                                      startFreqActual, stopFreqActual))
                    throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                /// Proper Sweeping
                if (testPointCount > 5) // must have minimum of 5 points to measure for specification tests
                {
                    ReportActivity("Setting datapoints to " + testPointCount + " with CW mode off...");
                    vna.SetSweepPoint(1, testPointCount);
                }
                else // if we enter less than 5 points, adjust to 85 points for the test (5 datapoints * 17)
                {
                    ReportActivity("Setting datapoints to " + 17 * testPointCount + " with CW mode off...");
                    vna.SetSweepPoint(1, testPointCount * 17);
                }
                ReportActivity("Setting CW frequency to sweep start frequency initially...");
                vna.SetCwFreq(1, startFreqActual,
                              InstrumentObject.FrequencyUnit.Hz);
                ReportActivity("Setting DUT CW Sweep mode state to ON...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.ON);
                ReportActivity("Setting No of CW datapoints to " + 17 * testPointCount + "...");
                vna.SetCwSweepPoint(1, testPointCount * 17);
                /// End of Proper Sweep

                // set up power levels
                double fValueAtRef = 0;
                // specDelta is the worst reading minus its port power; it stays 0 if no reading
                // beats the starting reference, and 0 is then judged against the limits.
                double specDelta = 0;
                decimal freqChecked = 0;
                // idx counts measured points only; while it is 0, every row, in range or not,
                // resets fValueAtRef to that row's port power.
                int idx = 0;

                ProgressBar += 5; // measurement in progress 3

                float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
                // Progress is 13 here, as in the meter-based test, so with 27 rows each measured
                // point adds 1.5.
                float dCurrentPos = ProgressBar;
                // Measure Specification Values

                // File where the measurements will be saved
                if (File.Exists(measurementFileName))
                    File.Delete(measurementFileName);
                // Any previous file is deleted and a new one is created with append set to false,
                // so each run writes a fresh CSV; the nine header columns match the nine values
                // written per point below.
                sw = new StreamWriter(measurementFileName, false);
                sw.WriteLine("Frequency,Frequency Units,Port Power,Port Power Units,Cal Factor,Measured Power,(Measured Power - Port Power),Upper Spec,Lower Spec");

                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");
                    double port1PowLev = Convert.ToDouble(pt["Parameter2"].ToString());
                    if (idx == 0) // get the first data point to read
                    {
                        fValueAtRef = port1PowLev;
                    }

                    if (startFreq <= ptFreq && stopFreq >= ptFreq)
                    {
                        ReportActivity("Setting DUT CW frequency to " + ptFreq + " " +
                                       pt["Parameter1Unit"] + "...");
                        if (ptFreqActual == stopFreqActual)
                        {
                            vna.SetCwFreq(1, ptFreqActual,
                                        InstrumentObject.FrequencyUnit.Hz);
                        }
                        else
                        {
                            vna.SetStartFreq(1, ptFreqActual,
                                         InstrumentObject.FrequencyUnit.Hz);
                        }

                        // Port 1 or port 2 alone is set to the point's power; any other port digit
                        // stops the test at the first point in range.
                        if (nPowerPortNumber == 1)
                        {
                            ReportActivity("Setting DUT Port1 Power to " + port1PowLev.ToString(locale) + " " +
                                           pt["Parameter2Unit"] + "...");
                            vna.SetPortPower(1, 1, port1PowLev);
                        }
                        else if (nPowerPortNumber == 2)
                        {
                            ReportActivity("Setting DUT Port2 Power to " + port1PowLev.ToString(locale) + " " +
                                           pt["Parameter2Unit"] + "...");
                            vna.SetPortPower(1, 2, port1PowLev);
                        }
                        else
                        {
                            throw new ArgumentException("Invalid PORT value for this test '" + nPowerPortNumber + "'");
                        }
                        Thread.Sleep(1000); // wait 1 second for the power level to settle

                        // find out the cal factors for the measurement
                        ReportActivity("Lookup CalFactor value for CW frequency " + ptFreq + " " +
                                       pt["Parameter1Unit"] + "...");
                        // The cal factor is the characterization Magnitude looked up by frequency
                        // in Hz, then converted to double for display and for the meter.
                        decimal calfactor = charac.LookupValue("Magnitude", ptFreqActual);
                        double calFactor = Convert.ToDouble(calfactor);
                        ReportActivity("HP power meter settings CalFactor : " + calFactor.ToString(locale) +
                                       " for CW frequency " + ptFreq + " " + pt["Parameter1Unit"] +
                                       "...");

                        // configure the HP sensor - test point frequency and cal factor
                        powerMtr.SetCalFactorFreqInGHz((ptFreq / (decimal)(1e3)).ToString(locale));
                        // The frequency is sent in GHz by dividing the point's value by 1000, so
                        // 2500 becomes 2.5; the cal factor value follows after a 50 ms pause. Both
                        // are formatted with the shared locale.
                        System.Threading.Thread.Sleep(50);
                        powerMtr.SetCalFactorValue(calFactor.ToString(locale));

                        // user waiting time
                        Thread.Sleep((int)(1000 * waitingTime));
                        // measurement by HP power meter
                        // extra wait for low power levels
                        if (port1PowLev < -3)
                        {
                            // The field 5 wait runs first; points below -3 then get 450 ms more
                            // before the reading.
                            Thread.Sleep(450);
                        }
                        double currentPmPowReading = 0;
                        // ReadPower takes two readings after fixed delays and keeps the second.
                        ReadPower(powerMtr, ref currentPmPowReading);

                        // current power measurement reading
                        ReportActivity("For Frequency = " + ptFreq + " " + pt["Parameter1Unit"] + " : Measured value = " + currentPmPowReading + " dBm...");

                        // keep the reading farthest from the port power
                        if (Math.Abs(currentPmPowReading - port1PowLev) >
                            Math.Abs(fValueAtRef - port1PowLev))
                        {
                            // The comparison uses this point's port power on both sides, while
                            // fValueAtRef may be a reading from an earlier point. For example, at
                            // -10, a reading of -10.4 replaces a starting reference of -10 and
                            // sets specDelta to -0.4.
                            fValueAtRef = currentPmPowReading;
                            specDelta = currentPmPowReading - port1PowLev;
                            freqChecked = ptFreq;
                        }

                        // store results to the measurement file
                        ReportActivity("Writing trace data to measurement file...");
                        // Values are written with the shared locale, in header order: frequency,
                        // unit, port power, unit, cal factor, reading, difference and the upper
                        // and lower limits.
                        sw.WriteLine(ptFreq.ToString(locale) +
                            ',' + pt["Parameter1Unit"] +
                            ',' + port1PowLev.ToString(locale) +
                            ',' + pt["Parameter2Unit"] +
                            ',' + calFactor.ToString(locale) +
                            ',' + currentPmPowReading.ToString(locale) +
                            ',' + (currentPmPowReading - port1PowLev).ToString(locale) +
                            ',' + upperLimit.ToString(locale) +
                            ',' + lowerLimit.ToString(locale));

                        // create graph
                        ReportActivity("Sending trace data to graph...");
                        // The plot and the stored result both use the difference, reading minus
                        // port power, rather than the raw reading.
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq),
                                   (currentPmPowReading - port1PowLev), upperLimit, lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults.NewRow();
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = (currentPmPowReading - port1PowLev);
                        testPointResults.Rows.Add(testrow);

                        // bump the progress bar forward
                        idx++;
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                }
                // Closed once all points are written; the finally block also disposes of it, which
                // covers failures inside the loop.
                sw.Close();

                // set the VNA to continuous sweep
                ReportActivity("Setting DUT to continuous sweep mode...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Continuous);

                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // The limits are exclusive on specDelta; for example, limits -1 and 1 pass -0.4
                // but fail exactly 1.0.
                if (specDelta > lowerLimit && specDelta < upperLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                // This is the only test in the class that passes measurementFileName to
                // SaveResultsIntoDatabase; the others pass an empty string in that position.
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), specDelta, specDelta + " dB", Convert.ToDouble(freqChecked),
                                       Convert.ToDouble(freqChecked) + " MHz", measurementFileName, ref testPointResults);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                if (powerMtr != null)
                {
                    powerMtr.CloseSession();
                    powerMtr = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMtr != null)
                {
                    powerMtr.CloseSession();
                    powerMtr = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                // The guard is needed because sw is still null when a failure comes before the
                // file is opened.
                if (sw != null)
                    sw.Dispose();
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for a AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyTethered_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            // Same shutdown as the meter-based test: the sweep is held, RF is turned off, and both
            // sessions are closed in finally.
            HP_437x powerMtr = (HP_437x)args[1];

            try
            {
                ProgressBar = 98;

                ReportActivity("Turning Off RF Output...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Hold);
                vna.SetHoldModeRfState(InstrumentObject.State.OFF);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                if (powerMtr != null)
                {
                    powerMtr.CloseSession();
                    powerMtr = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Zeroes the HP meter and calibrates it to 0 dBm with refCF, then waits 500 ms and reads
        /// channel 1 twice, 100 ms apart, keeping only the second reading. A reading above
        /// refUpperLimit (the caller passes -40) sets retVal to PASS, runs an identity query and
        /// zeroes the meter again; otherwise retVal is FAIL.
        /// </summary>
        public bool checkHPSensorZeroCALAndPerform_REF(HP_437x hpPwrMtr, decimal refCF, double refUpperLimit)
        {
            string sSerialNumber = "";
            double compareValue_hp;
            GenericTestClass.ReturnCode retVal;

            // HPSensorZero resets, clears and zeroes the meter before the 0 dBm calibration.
            HPSensorZero(hpPwrMtr);

            ReportActivity("Calibrate the power meter gain to 1 mW (0 dBm) when the power sensor is connected to the Ref Osc on power meter's front panel...");
            // The reference cal factor looked up by the caller is passed as a double for this
            // calibration.
            hpPwrMtr.Calibrate0dBm((double)refCF);
            System.Threading.Thread.Sleep(500);

            // Read power
            double.TryParse(hpPwrMtr.GetChannelReading(PowerMeter_Base.ChannelNumber.Number1, false).ToString(), out compareValue_hp);

            // check to see if the HP power meter is ok
            System.Threading.Thread.Sleep(100);
            // The first reading above is overwritten, so only this second one, taken 100 ms later,
            // is compared with refUpperLimit.
            double.TryParse(hpPwrMtr.GetChannelReading(PowerMeter_Base.ChannelNumber.Number1, false).ToString(), out compareValue_hp);
            if (compareValue_hp > refUpperLimit)
            {

                retVal = GenericTestClass.ReturnCode.PASS;
                hpPwrMtr.IdentityQuery(ref sSerialNumber);

                // turn off the ref. signal
                HPSensorZero(hpPwrMtr);
            }
            else
            {
                retVal = GenericTestClass.ReturnCode.FAIL;
            }

            if (retVal == GenericTestClass.ReturnCode.PASS) return false;
            return true;
        }

        /// <summary>
        /// Runs four steps on the HP meter: reset; clear status and set the service request enable
        /// register to 0; zero the sensor and wait for completion through a read; clear status
        /// again. Because the method is protected virtual, a subclass can replace the sequence.
        /// </summary>
        protected virtual void HPSensorZero(HP_437x hpPwrMtr)
        {
            string sOutPut = "";
            // 1.Reset HP437
            ReportActivity("Resetting Power Meter...");
            hpPwrMtr.Reset();

            // 2.Reset status registers
            ReportActivity("Clearing all status registers...");
            hpPwrMtr.Clear();
            // Setting the service request enable register to 0 disables every service request
            // source on this IEEE 488.2 interface.
            hpPwrMtr.SetSRE("0");

            // 3.Zero the sensor
            System.Threading.Thread.Sleep(100);
            ReportActivity("REF Sensor Zeroing...");
            hpPwrMtr.Zero();

            hpPwrMtr.SendReadCommand(ref sOutPut); // Wait for operation completion...

            // 4.Reset status registers
            ReportActivity("Clearing all status registers...");
            hpPwrMtr.Clear();
        }

        /// <summary>
        /// Reads the HP meter into currentPmPowReading: it waits 500 ms, reads, waits 100 ms and
        /// reads again, keeping the second text. If a read throws, it waits 2 s, retries until the
        /// text is not empty, and reports the exception text. The final text is parsed with
        /// NumberStyles.Any in the current culture.
        /// </summary>
        protected virtual void ReadPower(HP_437x hpPwrMtr, ref double currentPmPowReading)
        {
            string sResult = "";
            int i;
            try
            {
                System.Threading.Thread.Sleep(500); //filtering procedure
                sResult = hpPwrMtr.GetChannelReading().ToString();
                System.Threading.Thread.Sleep(100);
                sResult = hpPwrMtr.GetChannelReading().ToString(); //2nd read for the data filter
            }
            catch (Exception e)
            {
                System.Threading.Thread.Sleep(2000);
                // i runs from 0 to 10 inclusive, so there are at most 11 retries; an exception
                // thrown by a retry is not caught here and passes to the caller's catch.
                for (i = 0; i <= 10; i++)
                {
                    sResult = hpPwrMtr.GetChannelReading().ToString();
                    if (sResult != "")
                        break;
                }
                ReportActivity(e.ToString());
            }

            // If the text is still empty or not a number, double.Parse throws FormatException to
            // the caller, whose catch turns it into SystemError.
            currentPmPowReading = double.Parse(sResult,
                System.Globalization.NumberStyles.Any);
        }


        // Power Test Code
        public int AlcVerifyTetheredInternal()
        {
            object testObject = this; // the object that has the three methods
            // Entry point for the test that combines stored earlier results with a normalized
            // analyzer trace at each point; the three phase methods below share this name as their
            // prefix.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyTetheredInternal_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = null;

            try
            {
                ProgressBar = 1;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // get the test specs
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");

                // Field 0 is not read in this phase; fields 1 to 4 set the display and IF
                // bandwidth, and fields 6 to 8 name the three MeasurementParameter members
                // combined with USR below.
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                double user_IFBw = Convert.ToDouble(dutPowerSpecs[4].Trim());
                string sParam = Convert.ToString(dutPowerSpecs[6].Trim());
                string mfParam1 = Convert.ToString(dutPowerSpecs[7].Trim());
                string mfParam2 = Convert.ToString(dutPowerSpecs[8].Trim());
                ProgressBar += 3; // measurement in progress 2


                // Here the prompt comes before the analyzer is opened, so Cancel leaves nothing to
                // close.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test confirmation for the power check
                {
                    throw new OperationCanceledException();
                }

                // open DUT session
                vna =
                    new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                         devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3; // measurement in progress 3

                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear); // Set sweep type to Linear

                // configure for single trace per channel
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveChannel(1);
                ProgressBar += 3; // measurement in progress 4

                // set up number of traces per channel (one trace on the screen)
                ReportActivity("Setting DUT Trace count to 1 ...");
                vna.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveTrace(1, 1);

                // set up the trace format
                ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                vna.SetTraceFormat(1,
                                   Rendalor_MS46000x.DisplayType.LogMag);
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting Parameter type to USR," + sParam + "," + mfParam1 + "," + mfParam2 +
                               "...");
                // Sets a USR measurement built from three parsed MeasurementParameter names; each
                // must match a member name exactly, or Enum.Parse throws ArgumentException.
                vna.SetMeasurementParameter(1,
                                            1,
                                            Rendalor_MS46000x.MeasurementParameter.USR,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParam),
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), mfParam1),
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), mfParam2));

                ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
                vna.SetTracePerDivScale(1,
                                        1, user_yscale);
                ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) +
                               " dB...");
                vna.SetTraceReferenceLevel(1,
                                           1, user_RefVal);
                ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
                               " dB...");
                vna.SetTraceReferencePosition(1,
                                              1, user_RefPos);
                ReportActivity("Setting DUT IF Bandwidth to " + user_IFBw.ToString(locale) + " Hz...");
                vna.SetIFBW(1,
                            (VectorNetworkAnalyzer_Base.IFBandwidth)(int)user_IFBw);

                ProgressBar += 3; // measurement in progress 5

                // Only the analyzer is passed on; Iterate reads it back as args[0].
                args.Add(vna);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // vna is still null here if the failure came before the analyzer was constructed.
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use in sub classes for an AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the iteration</returns>
        public int AlcVerifyTetheredInternal_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // get the test specs
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Fields used here: 0 is the expected point count, 5 a power step subtracted from
                // each point's power, 8 the port selector text, 11 the test step name, 12 the
                // saved-result name, and 13 a number used to build the report unit.
                int testPointCount = Convert.ToInt32(dutPowerSpecs[0].Trim());
                double user_Power = Convert.ToDouble(dutPowerSpecs[5].Trim());
                string defaultParameter = Convert.ToString(dutPowerSpecs[8].Trim());

                string dutTestChoice = Convert.ToString(dutPowerSpecs[11].Trim());
                string saveResultAs = Convert.ToString(dutPowerSpecs[12].Trim());
                int maxRow = Convert.ToInt32(dutPowerSpecs[13].Trim());

                ProgressBar += 3; // measurement in progress 2


                // get spec values
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);

                // set freq values
                decimal startFreq = 0;
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                DataTable dtblResults = new DataTable();
                List<double> measValues = new List<double>();

                // get the results from the database
                string serialNumber = devInfo.SerialNumber;
                string modelNumber = devInfo.ModelNumber;
                string testStep = dutTestChoice;
                string group = row["GroupDescription"].ToString();
                // The report unit joins field 13 and field 12 with an underscore, so 3 and "Ref"
                // give "3_Ref"; the latest results for this device, step, unit and group are then
                // loaded.
                string reportUnit = Convert.ToString(maxRow) + "_" + saveResultAs;

                adapter.GetTestPointResultsLatest(serialNumber, modelNumber, testStep, reportUnit,
                                                  group, stationType, productStatus, ref dtblResults);

                // Each stored Result, in the order returned, becomes one entry of measValues, and
                // is later matched to measured points by position.
                foreach (DataRow pt in dtblResults.Rows)
                {
                    double measVal = Convert.ToDouble(pt["Result"]);
                    measValues.Add(measVal);
                }

                dtblResults = null;

                // The stored count must equal field 0 exactly; for example, a field 0 of 10 with 9
                // stored rows throws IndexOutOfRangeException and ends as SystemError.
                if (testPointCount != measValues.Count)
                {
                    throw new IndexOutOfRangeException("The number of datapoints in Data Base do not match the expected number of points."
                                                       + Environment.NewLine
                                                       + "Expected Points = " + testPointCount + " : DataBase Points = " + measValues.Count);
                }
                // open datatable for table row insertion as test results are iterated
                DataTable testPointResults2 = new DataTable();
                if (!adapter.GetTableColumnSchema(ref testPointResults2, "TestPointResults"))
                {
                    throw new NullReferenceException("TestPointResults table schema does not exist.");
                }

                ProgressBar += 5;

                // iterate thru the list of test frequencies
                float dSpecFull = (float)(94 - ProgressBar) / (float)(datapoints.Rows.Count) / 2;
                float dCurrentPos = ProgressBar;

                // set up the data for the measurement
                double measResultValue = 0;
                double valueAtRef = 0;
                decimal freqChecked = 0;
                double measDataPointComponent = 0;
                double pmMeasurement = 0;
                // One slot per test-point row; j indexes both this array and measValues, and
                // advances only for points inside the range.
                double[] measResults = new double[datapoints.Rows.Count];
                int j = 0;

                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");
                    measDataPointComponent = Convert.ToDouble(pt["Parameter2"].ToString()); // Port Power
                    if (j == 0) // get the first data point to read
                    {
                        // While j is 0, each row resets the reference to its own port power, so
                        // the worst-case search starts from the port power of the first measured
                        // point.
                        valueAtRef = measDataPointComponent;
                    }

                    if (startFreq <= ptFreq && stopFreq >= ptFreq)
                    {
                        ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...");
                        // The range setup is repeated for every point: CW off, start and stop set,
                        // then CW back on.
                        vna.SetCwSweepModeState(1, InstrumentObject.State.OFF);
                        ReportActivity("Setting Start frequency to " + startFreq + " " +
                                       row["StartFreqUnits"] + " and Stop Frequency to " + stopFreq + " " +
                                       row["StopFreqUnits"] + "...");
                        if (!SetShocklineStartStopFrequencies(vna, 1, startFreqActual, stopFreqActual))
                            throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                        // Sweep point counts are set only for the first measured point of
                        // iteration 1; for example, a field 0 of 10 gives 170 for both counts, and
                        // later points and iterations keep them.
                        if (iteration == 1 && j == 0)
                        {
                            ReportActivity("Setting datapoints to " + 17 * testPointCount + " with CW mode off...");
                            vna.SetSweepPoint(1, testPointCount * 17);
                        }
                        ReportActivity("Setting CW frequency to sweep start frequency initially...");
                        vna.SetCwFreq(1, startFreqActual, InstrumentObject.FrequencyUnit.Hz);
                        if (iteration == 1 && j == 0)
                        {
                            ReportActivity("Setting No of CW datapoints to " + 17 * testPointCount + "...");
                            vna.SetCwSweepPoint(1, testPointCount * 17);
                        }

                        ReportActivity("Setting DUT CW Sweep mode state to ON...");
                        vna.SetCwSweepModeState(1, InstrumentObject.State.ON);

                        ReportActivity("Setting DUT CW frequency to " + ptFreq + " " + pt["Parameter1Unit"] + "...");
                        if (ptFreqActual == stopFreqActual)
                        {
                            vna.SetCwFreq(1, ptFreqActual,
                                        InstrumentObject.FrequencyUnit.Hz);
                        }
                        else
                        {
                            vna.SetStartFreq(1, ptFreqActual, InstrumentObject.FrequencyUnit.Hz);
                        }

                        // Only PORT1 or PORT2 is accepted; both ports 1 and 2 get the point's
                        // power before the reference sweep.
                        if (defaultParameter == "PORT1" || defaultParameter == "PORT2") // TEST SET MODEL
                        {
                            ReportActivity("Setting DUT Port1 Power to " + measDataPointComponent.ToString(locale) + " " +
                                           pt["Parameter2Unit"] + "...");
                            vna.SetPortPower(1, 1, measDataPointComponent);
                            ReportActivity("Setting DUT Port2 Power to " + measDataPointComponent.ToString(locale) + " " +
                                           pt["Parameter2Unit"] + "...");
                            vna.SetPortPower(1, 2, measDataPointComponent);
                        }
                        else
                        {
                            throw new ArgumentException("Invalid PORT value for this test '" + defaultParameter + "'");
                        }

                        Thread.Sleep(100); // wait a short time for the power level to settle
                        // The first sweep runs at the point's full power; its trace is stored to
                        // memory and the display is switched to data divided by memory, so later
                        // sweeps show the change relative to this one.
                        vna.TriggerSweep();

                        ReportActivity("Storing Current trace to memory...");
                        vna.StoreTraceToMemory(1);
                        ReportActivity("Setting trace Math operation to division...");
                        vna.SetTraceMemoryMathOperation(1,
                                                        Rendalor_MS46000x.MathOperation.DIV);
                        ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                        vna.SetTraceMemoryDisplayOperation(1,
                                                           Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                        ReportActivity("Trigger Sweep...");
                        vna.TriggerSweep();

                        // The lowered power is the point's power minus field 5, floored at -50: -5
                        // with a step of 10 gives -15, while -45 with a step of 10 gives -50
                        // instead of -55. The reference level follows the same value.
                        if (defaultParameter == "PORT1" || defaultParameter == "PORT2") // TEST SET MODEL
                        {
                            // port power reduced by the user power, limited to -50 dBm
                            if ((measDataPointComponent - user_Power) < -50.0)
                                pmMeasurement = -50.0;
                            else
                                pmMeasurement = measDataPointComponent - user_Power;

                            ReportActivity("Setting DUT Port1 Power to " + pmMeasurement + " dBm...");
                            vna.SetPortPower(1, 1, pmMeasurement);
                            ReportActivity("Setting DUT Port2 Power to " + pmMeasurement + " dBm...");
                            vna.SetPortPower(1, 2, pmMeasurement);

                            ReportActivity("Setting DUT Reference Level to " + pmMeasurement.ToString(locale) + " dB...");
                            vna.SetTraceReferenceLevel(1,
                                         1, (float)pmMeasurement);
                        }
                        else
                        {
                            throw new ArgumentException("Invalid PORT value for this test '" + defaultParameter + "'");
                        }

                        ReportActivity("Trigger Sweep...");
                        vna.TriggerSweep();
                        // The point count is read back from the analyzer so the whole trace is
                        // fetched, but only element 2 of it is used below.
                        int nNumDataPoints = (int)vna.GetSweepPoint(1);
                        ReportActivity("Retrieving current trace data...");
                        string memoryUnit = "";
                        double[] normalizedTraceData = vna.GetTraceDataLogMag(1, nNumDataPoints,
                                                                              ref memoryUnit);

                        // adding to measurement
                        measResults[j] = normalizedTraceData[2] + user_Power;
                        // The stored value is trace element 2 plus field 5 plus the stored result
                        // for this point; for example, -9.8 + 10 + 1.5 = 1.7.
                        measResults[j] = measResults[j] + measValues[j];

                        // keep the value farthest from the port power
                        if (Math.Abs(measResults[j] - measDataPointComponent) >
                            Math.Abs(valueAtRef - measDataPointComponent))
                        {
                            // The worst case is measured against this point's port power;
                            // measResultValue starts at 0 and stays 0 if no point beats the
                            // reference.
                            valueAtRef = measResults[j];
                            measResultValue = measResults[j];
                            freqChecked = ptFreq;
                        }
                        // create graph
                        ReportActivity("Sending trace data to graph...");
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq), measResults[j],
                                   upperLimit, lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults2.NewRow();
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = measResults[j];
                        testPointResults2.Rows.Add(testrow);

                        // bump the progress bar forward
                        j++;
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                }

                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // Both limits are exclusive on the worst-case value.
                if (measResultValue > lowerLimit && measResultValue < upperLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), measResultValue, measResultValue + " dB",
                                       Convert.ToDouble(freqChecked), Convert.ToDouble(freqChecked) + " MHz", "", ref testPointResults2);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                // Unlike the Initialize phase, failures here do not close the analyzer.
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for a AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyTetheredInternal_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;
                ReportActivity("Turning Off RF Output...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Hold);
                vna.SetHoldModeRfState(InstrumentObject.State.OFF);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                // Closing the analyzer is in finally, so it runs even when holding the sweep or
                // turning RF off throws.
                TurnOffVnaAndClose(ref vna, 1);
                ProgressBar = 0;
            }
            return (int)retVal;
        }

        public int AlcVerifyInternal()
        {
            object testObject = this; // the object that has the three methods
            // Entry point for the test that builds a discrete frequency list from the spec test
            // points, adds stored results to a normalized trace in Initialize, and judges the
            // summed values in Iterate.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an AlcVerify power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyInternal_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = null;

            try
            {
                ProgressBar = 1;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Fields: 1 to 4 set the display and IF bandwidth, 5 the output power, 6 to 8 the
                // USR parameter names, 8 also the port selector text, 11 the test step, 12 the
                // saved-result name and 13 the number of stored result sets to join.
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // get the test specs
                int testPointCount = Convert.ToInt32(dutPowerSpecs[0].Trim());
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                double user_IFBw = Convert.ToDouble(dutPowerSpecs[4].Trim());
                double user_Power = Convert.ToDouble(dutPowerSpecs[5].Trim());
                ProgressBar += 3; // measurement in progress 2
                string sParam = Convert.ToString(dutPowerSpecs[6].Trim());
                string mfParam1 = Convert.ToString(dutPowerSpecs[7].Trim());
                string mfParam2 = Convert.ToString(dutPowerSpecs[8].Trim());
                string defaultParameter = Convert.ToString(dutPowerSpecs[8].Trim());
                string dutTestChoice = Convert.ToString(dutPowerSpecs[11].Trim());
                string saveResultAs = Convert.ToString(dutPowerSpecs[12].Trim());
                int maxRow = Convert.ToInt32(dutPowerSpecs[13].Trim());

                // The prompt comes before the analyzer is opened, so Cancel has nothing to close.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test confirmation for the power check
                {
                    throw new OperationCanceledException();
                }

                // open DUT session
                vna =
                    new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                         devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3; // measurement in progress 3

                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);

                // frequency list for spot freq measurement
                DataTable testPoints = new DataTable();
                // The spec data table supplies the test points whose count, start and stop
                // frequency set up the discrete frequency list.
                base.GetSpecDataTable((Adapter)adapter, ref testPoints);
                // testPointCount is reset here and then filled from the spec test points, so stimulus
                // field 0 has no effect in this test.
                testPointCount = 0;
                decimal startFreq = 0;
                decimal endFreq = GetTestPointsCountStartAndStopFrequency(vna, testPoints, ref testPointCount, ref startFreq);

                // Start and end are divided by 1e6 before the list is set, so 2500000000 becomes
                // 2500; the count from the helper sets the list size, and Parameter1 is the
                // frequency column.
                SetDUTDiscreteFrequencyListFilterLow(vna, row, testPoints, startFreq / 1e6M, endFreq / 1e6M, 1, testPointCount, "Parameter1");

                // The analyzer's own point count after the list is set is the count the stored
                // results must match.
                long lSweepCount = ((VectorNetworkAnalyzer_Base)vna).GetSweepPoint();
                ReportActivity("Number of sweep datapoints: " + lSweepCount);
                // get frequency list
                vna.GetSweepFrequencyValues(1, (int)lSweepCount);

                DataTable dtblResults = new DataTable();
                List<double> measDataList2 = new List<double>();

                // get the results from the database
                string serialNumber = devInfo.SerialNumber;
                string modelNumber = devInfo.ModelNumber;
                string testStep = dutTestChoice;
                string group = row["GroupDescription"].ToString();

                // Stored result sets 1 to field 13 are loaded in order and concatenated, each
                // under the report unit i plus "_" plus field 12; for example, field 13 of 2 with
                // "Ref" loads "1_Ref" and then "2_Ref".
                for (int i = 1; i < maxRow + 1; ++i)
                {

                    string reportUnit = Convert.ToString(i) + "_" + saveResultAs;

                    adapter.GetTestPointResultsLatest(serialNumber, modelNumber, testStep, reportUnit,
                                                      group, stationType, productStatus, ref dtblResults);

                    foreach (DataRow pt in dtblResults.Rows)
                    {
                        double measVal = Convert.ToDouble(pt["Result"]);
                        measDataList2.Add(measVal);
                    }

                    dtblResults = null;
                }


                // The joined stored results must match the analyzer's point count exactly; for
                // example, two sets of 100 need 200 sweep points.
                if (lSweepCount != measDataList2.Count)
                {
                    throw new IndexOutOfRangeException("The number of data points in database do not match the number of data points currently set on the DUT." + Environment.NewLine
                        + "DUT data points = " + lSweepCount + ", database data points = " + measDataList2.Count);
                }

                // configure for single trace per channel
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveChannel(1);
                ProgressBar += 3; // measurement in progress 4

                // set up number of traces per channel (one trace on the screen)
                ReportActivity("Setting DUT Trace count to 1 ...");
                vna.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveTrace(1, 1);

                // set up the trace format
                ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                vna.SetTraceFormat(1,
                                   Rendalor_MS46000x.DisplayType.LogMag);
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting Parameter type to USR," + sParam + "," + mfParam1 + "," + mfParam2 +
                               "...");
                vna.SetMeasurementParameter(1,
                                            1,
                                            Rendalor_MS46000x.MeasurementParameter.USR,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParam),
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), mfParam1),
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), mfParam2));

                ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
                vna.SetTracePerDivScale(1,
                                        1, user_yscale);
                ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) +
                               " dB...");
                vna.SetTraceReferenceLevel(1,
                                           1, user_RefVal);
                ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
                               " dB...");
                vna.SetTraceReferencePosition(1,
                                              1, user_RefPos);
                ReportActivity("Setting DUT IF Bandwidth to " + user_IFBw.ToString(locale) + " Hz...");
                // Uses a different SetIFBW overload from most other tests, taking a long bandwidth
                // that is first truncated through int, so 1000.7 becomes 1000.
                vna.SetIFBW(1, 1, (long)(int)user_IFBw);

                // Reverting to normal Power setting
                if (defaultParameter == "PORT1" || defaultParameter == "PORT2")
                {
                    // The reference trace is taken with both ports of the selected pair at power
                    // 0; PORT3 or PORT4 selects ports 3 and 4 instead.
                    SetDUTPower(vna, 1, 1, 0.0d, true);
                    SetDUTPower(vna, 1, 2, 0.0d, true);
                }
                else if (defaultParameter == "PORT3" || defaultParameter == "PORT4")
                {
                    SetDUTPower(vna, 1, 3, 0.0d, true);
                    SetDUTPower(vna, 1, 4, 0.0d, true);
                }
                else
                {
                    throw new ArgumentException("Invalid PORT value for this test '" + defaultParameter + "'");
                }

                ////////// Triggering Sweep to apply changed
                vna.TriggerSweep();
                // Each trigger is followed by a half-second wait before the trace is stored or
                // read.
                Thread.Sleep(500);

                ReportActivity("Storing Current trace to memory...");
                // Stores the trace taken at power 0 to memory and shows data divided by memory, so
                // the sweep at the field 5 power is read relative to it.
                vna.StoreTraceToMemory(1);
                ReportActivity("Setting trace Math operation to division...");
                vna.SetTraceMemoryMathOperation(1,
                                                Rendalor_MS46000x.MathOperation.DIV);
                ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                vna.SetTraceMemoryDisplayOperation(1,
                                                   Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                ///////////// Trigger Sweep and Wait
                ReportActivity("Trigger Sweep...");
                vna.TriggerSweep();
                Thread.Sleep(500);
                /////////////// Output RF.
                if (defaultParameter == "PORT1" || defaultParameter == "PORT2") // TEST SET MODEL
                {
                    // The same port pair now gets the output power from field 5.
                    SetDUTPower(vna, 1, 1, user_Power, true);
                    SetDUTPower(vna, 1, 2, user_Power, true);
                }
                else if (defaultParameter == "PORT3" || defaultParameter == "PORT4")
                {
                    // XGRID MODEL
                    SetDUTPower(vna, 1, 3, user_Power, true);
                    SetDUTPower(vna, 1, 4, user_Power, true);
                }
                else
                {
                    throw new ArgumentException("Invalid PORT value for this test '" + defaultParameter + "'");
                }

                ///////////// Trigger Sweep and Wait
                ReportActivity("Trigger Sweep...");
                vna.TriggerSweep();
                Thread.Sleep(500); // wait for a short time to allow a measurement to complete
                                   /////////////// Get Trace 1 data from log-mag channel. Subtracting Memory
                ReportActivity("Retrieving current trace data...");
                string memoryUnit = "";
                double[] normalizedTraceData = vna.GetTraceDataLogMag(1, testPointCount, ref memoryUnit);
                // add the stored reference results to the normalized trace
                int i2 = 0;               //Idx number
                foreach (double measVal in measDataList2)
                {
                    double measValInput = (double)measVal; // convert the measVal to double and save as measValInput
                    // Each stored reference value is added to the normalized trace at the same
                    // index. The earlier check that lSweepCount equals measDataList2.Count keeps
                    // i2 inside both arrays, as long as testPointCount matches the sweep count.
                    normalizedTraceData[i2] = normalizedTraceData[i2] + measValInput;
                    i2 = i2 + 1;
                }
                ProgressBar += 3;
                // save all info for the next iteration
                args.Add(vna);
                // Iterate reads the summed trace as args[1]; the analyzer stays at args[0] for
                // Terminate.
                args.Add(normalizedTraceData);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use in sub classes for an AlcVerify Power Meter test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the iteration</returns>
        public int AlcVerifyInternal_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            // Only the trace is taken from args; this phase does not touch the analyzer.
            double[] normalizedTraceData = (double[])args[1];

            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Field 5, the output power set in Initialize, is the nominal value for the
                // worst-case search.
                double user_Power = Convert.ToDouble(dutPowerSpecs[5].Trim());
                ProgressBar += 3; // measurement in progress 2

                // get spec values
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);

                // set freq values
                decimal startFreq = 0;
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                DataTable testPointResults = new DataTable();
                if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
                {
                    throw new NullReferenceException("TesPointResults table schema does not exist.");
                }

                // specDelta starts at the nominal power, so it changes only when a point differs
                // from nominal; if none does, the nominal value itself is judged.
                double specDelta = user_Power;
                decimal freqChecked = 0;
                int i = 0; //Idx number
                double valueAtRef = 0;

                ProgressBar += 5;
                float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
                float dCurrentPos = ProgressBar;
                // Retrieve Log-Mag traces
                ////////// Iterate thru frequency points
                ReportActivity("Generating and Graphing Log Magnitude data for current frequency band...");
                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");
                    // Unlike most other tests here, the range check compares the Hz values
                    // returned by GetFrequencyInHertz.
                    if (startFreqActual <= ptFreqActual && stopFreqActual >= ptFreqActual)
                    {
                        // keep the value farthest from the nominal power
                        valueAtRef = Math.Round(normalizedTraceData[i], 2); // get the log-mag measured value
                        // Example with nominal 0: rounded values of 0.31 and then -0.42 make
                        // specDelta 0.31 and then -0.42, since 0.42 is greater than 0.31.
                        if (Math.Abs(valueAtRef - user_Power) > Math.Abs(specDelta - user_Power))
                        {
                            specDelta = valueAtRef;
                            freqChecked = ptFreq;
                        }
                        // create graph
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq), valueAtRef, upperLimit,
                                   lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults.NewRow();
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = valueAtRef;
                        testPointResults.Rows.Add(testrow);

                        // bump the progress bar forward
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                    // move onto the next measurement point
                    i++;
                    // i advances for every row, in range or not, so trace element i is paired with
                    // the i-th row; once the trace runs out, the remaining rows are skipped.
                    if (i > normalizedTraceData.GetUpperBound(0))
                        break;
                }
                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // A worst value on either limit fails; for example, limits -1 and 1 fail exactly
                // 1.0.
                if (specDelta > lowerLimit && specDelta < upperLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), specDelta, specDelta + " dBm",
                                       Convert.ToDouble(freqChecked), Convert.ToDouble(freqChecked) + " MHz", "", ref testPointResults);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 100;
            }
            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for an AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int AlcVerifyInternal_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;

                ReportActivity("Turning Off RF Output...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Hold);
                // Turns RF off with the sweep held; the analyzer is closed in finally whatever
                // happens here.
                vna.SetHoldModeRfState(InstrumentObject.State.OFF);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                TurnOffVnaAndClose(ref vna, 1);
                ProgressBar = 0;
            }

            return (int)retVal;
        }
        //  ** MAX Power ********************************************************************************************

        // Maximum Port Power

        public int MaxPowerByNRP()
        {
            object testObject = this; // the object that has the three methods
            // Entry point for the test that takes two analyzer sweeps at a low and a high
            // segmented power level, and checks the smallest per-frequency difference between them
            // against a lower limit.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }
		
		/// <summary>
		/// Initialize method for use in sub classes for an AlcVerify power test
		/// </summary>
		/// <param name="iteration">The current iteration of measurements being made</param>
		/// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
		/// <returns>A ReturnCode object value indicating the result of the measurement</returns>
		public int MaxPowerByNRP_Initialize(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
			Rendalor_MS46000x vna = null;

			try
			{
				ProgressBar = 1;
				DataRow row =
					GetSpecsRow(
						"StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (row == null)
				{
					throw new NullReferenceException("Failed to get test specifications from Database");
				}

				// Meas specs
				string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
				// Fields: 0 is the point count (overwritten below from the spec points), 1 to 4
				// the display settings and IF bandwidth, 5 the low power, 6 the high power, 7 and
				// 8 the USR parameter names, and 9 port text whose last character must be a digit
				// giving the port number.
				int testPointCount = Convert.ToInt32(dutPowerSpecs[0].Trim());
				float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
				float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
				int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
				double user_IFBw = Convert.ToDouble(dutPowerSpecs[4].Trim());
				float user_ExpLow = Convert.ToSingle(dutPowerSpecs[5].Trim());
				float user_ExpHigh = Convert.ToSingle(dutPowerSpecs[6].Trim());
				string sParam = Convert.ToString(dutPowerSpecs[7].Trim());
				string mfParam1 = Convert.ToString(dutPowerSpecs[8].Trim());
				string portParam = Convert.ToString(dutPowerSpecs[9].Trim());
				ProgressBar += 3;
				int pmPort = Convert.ToInt32(portParam.Substring(portParam.Length - 1, 1));
				if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
					MsgBoxResult.Cancel) // test confirmation for the power check
				{
					throw new OperationCanceledException();
				}

				// open DUT session
				vna =
					new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
										 devInfo.InterfaceAddress);
				ReportActivity("Opening DUT session...");
				vna.OpenSession(100000, false, true, true);
				ProgressBar += 3; // measurement in progress 2

				ReportActivity("Resetting DUT to default setup...");
				vna.Preset(false);

				// frequency list for spot freq measurement
				DataTable testPoints = new DataTable();
				base.GetSpecDataTable((Adapter)adapter, ref testPoints);
				// The field 0 count is replaced by the count taken from the spec test points, as
				// in AlcVerifyInternal.
				testPointCount = 0;
				decimal startFreq = 0;
				decimal endFreq = GetTestPointsCountStartAndStopFrequency(vna, testPoints, ref testPointCount, ref startFreq);

				SetDUTDiscreteFrequencyListFilterLow(vna, row, testPoints, startFreq / 1e6M, endFreq / 1e6M, 1, testPointCount, "Parameter1");

				long lSweepCount = ((VectorNetworkAnalyzer_Base)vna).GetSweepPoint();
				ReportActivity("Number of sweep datapoints: " + lSweepCount);
				// get frequency list
				vna.GetSweepFrequencyValues(1, (int)lSweepCount);

				// equalization
				ReportActivity("Turning OFF Factory Receiver Cal ...");
				// The factory receiver and RF calibrations are switched off before the two sweeps.
				vna.SetFactoryReceiverCalState(InstrumentObject.State.OFF);
				ReportActivity("Turning OFF Factory RF Cal ...");
				vna.SetFactoryRFCalState(InstrumentObject.State.OFF);

				// configure for single trace per channel
				ReportActivity("Setting DUT to Single channel display layout and making it Active...");
				vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
				vna.SetActiveChannel(1);
				ProgressBar += 3; // measurement in progress 4

				// set up number of traces per channel (one trace on the screen)
				ReportActivity("Setting DUT Trace count to 1 ...");
				vna.SetTraceCount(1, 1);
				ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
				vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
				vna.SetActiveTrace(1, 1);

				// set up the trace format
				ReportActivity("Setting DUT to Log Magnitude measurement mode...");
				vna.SetTraceFormat(1,
								   Rendalor_MS46000x.DisplayType.LogMag);
				ReportActivity("Setting DUT Trace Smoothing to OFF...");
				vna.SetSmoothingState(1, InstrumentObject.State.OFF);
				ReportActivity("Setting DUT Trace averaging to OFF...");
				vna.SetAverageState(1, InstrumentObject.State.OFF);

				ReportActivity("Setting Parameter type to USR," + sParam + "," + mfParam1 + "," + portParam +
							   "...");
				vna.SetMeasurementParameter(1,
											1,
											Rendalor_MS46000x.MeasurementParameter.USR,
											(Rendalor_MS46000x.MeasurementParameter)
											Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParam),
											(Rendalor_MS46000x.MeasurementParameter)
											Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), mfParam1),
											(Rendalor_MS46000x.MeasurementParameter)
											Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), portParam));
				ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
				vna.SetTracePerDivScale(1,
										1, user_yscale);
				ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) +
							   " dB...");
				vna.SetTraceReferenceLevel(1,
										   1, user_RefVal);
				ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
							   " dB...");
				vna.SetTraceReferencePosition(1,
											  1, user_RefPos);
				ReportActivity("Setting DUT IF Bandwidth to " + user_IFBw.ToString(locale) + " Hz...");
				vna.SetIFBW(1, 1, (long)(int)user_IFBw);

				ReportActivity("Setting DUT " + portParam + " Segmented Power to " + user_ExpLow + " dBm...");
				// The low level goes first: the analyzer is held, swept once and given 500 ms
				// before the trace is read.
				vna.SetPowerLevelFSEGM(1, pmPort, user_ExpLow);
				ReportActivity("Setting DUT to Hold Mode...");
				((VectorNetworkAnalyzer_Base)vna).SetHoldFunction(VectorNetworkAnalyzer_Base.HoldMode.Hold);
				ReportActivity("Triggering Sweep..");
				vna.TriggerSweep();

				// wait for a short time to allow a measurement to complete
				Thread.Sleep(500);

				// retrieving log-mag
				ReportActivity("Retrieving trace data for " + user_ExpLow + " dBm Port Power...");
				string unitTmp = "";
				double[] normalizedTraceData;
				normalizedTraceData = vna.GetTraceDataLogMag(1, (int)lSweepCount, ref unitTmp);

				// second step
				ReportActivity("Setting DUT " + portParam + " Segmented Power to " + user_ExpHigh + " dBm...");
				// The high level is applied the same way, with hold, one sweep and a 500 ms wait,
				// before the second trace is read.
				vna.SetPowerLevelFSEGM(1, pmPort, user_ExpHigh);
				ReportActivity("Setting DUT to Hold Mode...");
				((VectorNetworkAnalyzer_Base)vna).SetHoldFunction(VectorNetworkAnalyzer_Base.HoldMode.Hold);
				ReportActivity("Triggering Sweep..");
				vna.TriggerSweep();
				Thread.Sleep(500);

				// retrieving log-mag
				ReportActivity("Retrieving trace data for " + user_ExpHigh + " dBm Port Power...");
				unitTmp = "";
				double[] normalizedTraceData2 = vna.GetTraceDataLogMag(1, (int)lSweepCount, ref unitTmp);
				// Each point's result is the high-level reading minus the low-level reading; for
				// example, -0.3 at the high level and -20.1 at the low level give 19.8. The
				// high-level array is overwritten in place and passed on.
				for (int i = 0; i < normalizedTraceData.Length; ++i)
				{
					normalizedTraceData2[i] = normalizedTraceData2[i] - normalizedTraceData[i];
				}

				// saving all info for the next iteration
				ProgressBar += 3;
				args.Add(vna);
				// Iterate reads the difference array as args[1].
				args.Add(normalizedTraceData2);

				retVal = GenericTestClass.ReturnCode.PASS;
			}
			catch (ThreadAbortException)
			{
				TurnOffVnaAndClose(ref vna, 1);
				retVal = GenericTestClass.ReturnCode.SessionError;
			}
			catch (Exception ex)
			{
				TurnOffVnaAndClose(ref vna, 1);
				ReportError(ex.Message);
				retVal = GenericTestClass.ReturnCode.SystemError;
			}
			finally
			{
				ProgressBar = 0;
			}

			return (int)retVal;
		}

		/// <summary>
		/// Iterate method for use in sub classes for an AlcVerify Power Meter test
		/// </summary>
		/// <param name="iteration">The current iteration of measurements being made</param>
		/// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
		/// <returns>A ReturnCode object value indicating the result of the iteration</returns>
		public int MaxPowerByNRP_Iterate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
			double[] normalizedTraceData = (double[])args[1];

			try
			{
				ProgressBar = 5;
				// Only LowerLimit is used for the verdict; this test has no upper limit.
				DataRow row = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription");
				if (row == null)
				{
					throw new NullReferenceException("Failed to get test specifications from Database");
				}

				ProgressBar += 3; // measurement in progress 2
				string plotlabel = row["TestDescription"].ToString();
				string xaxislabel = row["MeasurementDescription"].ToString();
				double measLowLimit = Convert.ToDouble(row["LowerLimit"]);

				// set freq values
				decimal dblStartFreq = 0;
				decimal dblStartFreqActual = GetFrequencyInHertz(ref dblStartFreq, row, "StartFreq");
				decimal dblStopFreq = 0;
				decimal dblStopFreqActual = GetFrequencyInHertz(ref dblStopFreq, row, "StopFreq");

				DataTable datapoints = new DataTable();
				if (!adapter.GetTestPoints(ref datapoints, testID))
				{
					ReportError("Failed to connect to Database and retrieve datapoint table.");
					throw new NullReferenceException(
						"Failed to connect to Database and retrieve datapoint table.");
				}
				if (datapoints.Rows.Count == 0)
				{
					ReportError(
						"Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
					throw new NullReferenceException("No tests points available for test in database.");
				}

				DataTable testPointResults = new DataTable();
				if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
				{
					throw new NullReferenceException("TesPointResults table schema does not exist.");
				}

				// Starts at double.MaxValue, so the first measured value always becomes the
				// minimum.
				double currentMinPower = double.MaxValue;

				decimal specFreq = 0;
				int i = 0; //Idx number
				double fValueAtRef = 0;

				ProgressBar += 5;
				float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
				float dCurrentPos = ProgressBar;
				List<double> arrayX = new List<double>();
				List<double> arrayY = new List<double>();
				List<double> arrayOut = new List<double>();
				List<double> arrayLimit = new List<double>();

				ReportActivity("Generating and Graphing Log Magnitude data for current frequency band...");
				foreach (DataRow pt in datapoints.Rows)
				{
					decimal freq = 0;
					decimal freqActual = GetFrequencyInHertz(ref freq, pt, "Parameter1");
					// The frequency is rounded to six places for the plot and for the reported
					// frequency.
					freq = Math.Round(freq, 6);
					// The range check uses Hz values; i advances for every row, pairing row i with
					// difference element i, and the loop stops when the array runs out.
					if (dblStartFreqActual <= freqActual && dblStopFreqActual >= freqActual)
					{
						// compare the smallest value
						fValueAtRef = Math.Round(normalizedTraceData[i], 2);
						if (fValueAtRef < currentMinPower)
						{
							currentMinPower = fValueAtRef;
							specFreq = freq;
						}

						DataRow testrow = testPointResults.NewRow();
						testrow["TestPointID"] = pt["TestPointID"];
						testrow["Result"] = fValueAtRef;
						testPointResults.Rows.Add(testrow);
						// Values are collected into lists and plotted once after the loop; the
						// third series is all NaN and the fourth repeats the lower limit at every
						// point.
						arrayY.Add(fValueAtRef);
						arrayX.Add((double)(freq));
						arrayOut.Add(double.NaN);
						arrayLimit.Add(measLowLimit);
						// bump the progress bar forward
						dCurrentPos += dSpecFull;
						ProgressBar = Convert.ToInt32(dCurrentPos);
					}
					i++;
					if (i > normalizedTraceData.GetUpperBound(0))
						break;
				}
				ReportData(plotlabel + " (" + xaxislabel + ")", arrayX, arrayY, arrayOut, arrayLimit);

				// pass or fail?
				GenericTestClass.ReturnCode measResult;
				// The smallest difference passes when it is equal to or above the lower limit; for
				// example, a limit of 15 passes 15.0.
				if (currentMinPower >= measLowLimit)
				{
					measResult = GenericTestClass.ReturnCode.PASS;
				}
				else
				{
					measResult = GenericTestClass.ReturnCode.FAIL;
				}

				ProgressBar = 95;
				SaveResultsIntoDatabase(Convert.ToBoolean(measResult), currentMinPower, currentMinPower + " dBm",
									   Convert.ToDouble(specFreq), Convert.ToDouble(specFreq) + " MHz", "", ref testPointResults);
				retVal = measResult;
			}
			catch (ThreadAbortException)
			{
				retVal = GenericTestClass.ReturnCode.SessionError;
			}
			catch (Exception ex)
			{
				ReportError(ex.Message);
				retVal = GenericTestClass.ReturnCode.SystemError;
			}
			finally
			{
				ProgressBar = 100;
			}

			return (int)retVal;
		}

		/// <summary>
		/// Terminate method for use in sub classes for an AlcVerify Power test
		/// </summary>
		/// <param name="iteration">The current iteration of measurements being made</param>
		/// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
		/// <returns>A ReturnCode object value indicating the result of the measurement</returns>
		public int MaxPowerByNRP_Terminate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
			Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];

			try
			{
				ProgressBar = 98;

				ReportActivity("Turning Off RF Output...");
				vna.SetHoldFunction(1,
									VectorNetworkAnalyzer_Base.HoldMode.Hold);
				vna.SetHoldModeRfState(InstrumentObject.State.OFF);
				retVal = GenericTestClass.ReturnCode.PASS;
			}
			catch (ThreadAbortException)
			{
				retVal = GenericTestClass.ReturnCode.SessionError;
			}
			catch (Exception ex)
			{
				ReportError(ex.Message);
				retVal = GenericTestClass.ReturnCode.SystemError;
			}
			finally
			{
				// The analyzer is closed in finally, after RF has been turned off or that attempt
				// has failed.
				TurnOffVnaAndClose(ref vna, 1);
				ProgressBar = 0;
			}

			return (int)retVal;
		}

        // Maximum Port Pwr by Power Meter

        public int MaxPowerByPowerMeter()
        {
            object testObject = this; // the object that has the three methods
            // Entry point for the test that steps the analyzer through the test frequencies in CW
            // mode, reads a power meter on sensor port A at each one, and checks the smallest
            // corrected reading against a lower limit.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an AlcVerify power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int MaxPowerByPowerMeter_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = null;
            IPowerMeter powerMeter = null;

            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Meas specs
                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Fields read here: 1 is the Y scale, 2 the reference level, 3 the reference
                // position and 4 the IF bandwidth as a whole number; 9 and 10 are read later for
                // the conditional preset.
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                long user_ifbw = Convert.ToInt64(dutPowerSpecs[4].Trim());
                string sParam = row["SParameter"].ToString();

                powerMeter = PowerMeterFactory.GetPowerMeters((List<List<object>>)assets, 1)[0];

                ReportActivity("Opening Power Meter session...");
                powerMeter.OpenSession(60000, false, true, true);
                // Only sensor port A is checked and used in this test.
                if (!VerifyPowerSensor(powerMeter, PowerMeter_Base.SensorPort.A, false))
                    throw new Exception("Failed to verify Power sensor on port A");
                if (!VerifySensorCalibration(powerMeter, PowerMeter_Base.SensorPort.A))
                    throw new Exception("Failed to calibrate Power Sensor on Port A");
                ProgressBar += 5;

                ReportActivity("Setting up Power Meter...");
                powerMeter.Reset(); // reset the power meter
                powerMeter.SetChannelConfiguration(PowerMeter_Base.ChannelNumber.Number1,
                                               PowerMeter_Base.ChannelConfiguration.Single); // set single port as the configuration
                powerMeter.SetChannelResolution(PowerMeter_Base.ChannelNumber.Number1, 2);
                powerMeter.SetAutoLowLevelAveraging(PowerMeter_Base.SensorPort.A,
                                                   PowerMeter_Base.LowLevelAveragingMode.OFF);
                powerMeter.SetAveraging(PowerMeter_Base.SensorPort.A, PowerMeter_Base.AveragingType.OFF, -1); // no averaging
                ProgressBar += 10;

                // open DUT session
                vna =
                    new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                         devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 10; // measurement in progress 2

                // The prompt comes after both sessions are open; Cancel closes them through the
                // generic catch.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test prompt for the test confirmation
                {
                    throw new OperationCanceledException();
                }

                // Fields 9 and 10 are converted to uint and widened to ulong, then passed to
                // PerformPresetWithCond; negative or non-numeric text throws.
                ulong presetMode = Convert.ToUInt32(dutPowerSpecs[9].Trim());
                ulong configOption = Convert.ToUInt32(dutPowerSpecs[10].Trim());
                PerformPresetWithCond(vna, presetMode, configOption);
                ProgressBar += 20; //Step 1 completed

                // a. configure the receiver
                SetDUTSngTraceLayoutFormatSParamResponse(vna, sParam, VectorNetworkAnalyzer_Base.DisplayType.LogMag, "Log-Mag"); // show only 1 trace with Log-Mag measurement
                SetDUTRefPosRefLevYScaleRes(vna, user_RefPos, user_RefVal, user_yscale);
                SetDUTIFBW(vna, user_ifbw);
                // Progress here takes larger steps: 5, 10, 20, 30, 50 and then 90 before args are
                // filled; the finally block resets it to 0.
                ProgressBar += 40; //Step 2 completed

                // save all info for the next iteration
                args.Add(vna);
                args.Add(powerMeter);
                
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                // Uses ReturnVNAToContinuousSweepCloseDUTSession instead of TurnOffVnaAndClose,
                // the same helper this test's Terminate uses.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use for a AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int MaxPowerByPowerMeter_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            IPowerMeter powerMeter = (IPowerMeter)args[1];

            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Fields: 0 is the point count, 5 the port power (-999 means leave the default), 6
                // an offset added to each reading, 7 a per-frequency offset and 8 a wait in
                // seconds.
                int fstart = Convert.ToInt32(dutPowerSpecs[0].Trim());
                double user_power = Convert.ToDouble(dutPowerSpecs[5].Trim());
                decimal fudgeFactor = Convert.ToDecimal(dutPowerSpecs[6].Trim());
                decimal frequencyOffset = Convert.ToDecimal(dutPowerSpecs[7].Trim());
                decimal waitingTime = Convert.ToDecimal(dutPowerSpecs[8].Trim());

                // get spec values
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                string sParam = row["SParameter"].ToString();
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);
                int nPmPortNumber = Convert.ToInt32(sParam.Substring(sParam.Length - 1, 1));

                // set freq values
                decimal startFreq = 0;
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }
                ProgressBar += 5;
                // open datatable for table row insertion as test results are iterated
                DataTable testPointResults = new DataTable();
                if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
                {
                    throw new NullReferenceException("TestPointsResults table schema does not exist.");
                }

                // set PNA params
                ReportActivity("Setting Parameter type to " + sParam + "...");
                vna.SetMeasurementParameter(1, 1,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter),
                                                       sParam));
                ReportActivity("Setting Start frequency to " + startFreq + " " +
                               row["StartFreqUnits"] + " and Stop Frequency to " + stopFreq + " " +
                               row["StopFreqUnits"] + "...");
                if (!SetShocklineStartStopFrequencies(vna, 1,
                                                      startFreqActual, stopFreqActual))
                    throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");

                /// Proper Sweeping For Spec values Measurement
                ProgressBar += 5;
                if (fstart > 5) // must have minimum of 5 points to measure for specification tests
                {
                    // The same point rule as the other tests: above 5 is used as given, otherwise
                    // the count is multiplied by 17; the CW count is always multiplied by 17.
                    ReportActivity("Setting datapoints to " + fstart + " with CW mode off...");
                    vna.SetSweepPoint(1, fstart);
                }
                else // if we enter less than 5 points, adjust to 85 points for the test (5 datapoints * 17)
                {
                    ReportActivity("Setting datapoints to " + 17 * fstart + " with CW mode off...");
                    vna.SetSweepPoint(1, fstart * 17);
                }
                ReportActivity("Setting CW frequency to sweep start frequency initially...");
                vna.SetCwFreq(1, startFreqActual,
                              InstrumentObject.FrequencyUnit.Hz);
                ReportActivity("Setting DUT CW Sweep mode state to ON...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.ON);
                ReportActivity("Setting No of CW datapoints to " + 17 * fstart + "...");
                vna.SetCwSweepPoint(1, fstart * 17);
                /// End of Proper Sweep

                ProgressBar += 5;
                // A field 5 value whose whole part is -999 skips every port power setting; -999.4
                // also skips it, because the cast truncates toward zero.
                if ((int)user_power != -999)
                {
                    if (nPmPortNumber == 1 || nPmPortNumber == 2)
                    {   // TEST SET MODEL
                        // For ports 1 and 2, a value accepted by IsPowerLevelLowHighOption sets
                        // the power state instead; the nominal value is not replaced here, because
                        // the verdict below uses only the minimum reading.
                        if (IsPowerLevelLowHighOption((int)user_power))
                            SetDUTPowerState(vna, (int)user_power);
                        else
                        {
                            ReportActivity("Setting DUT Port1 Power to " + user_power + " dBm...");
                            vna.SetPortPower(1, 1, user_power);
                            ReportActivity("Setting DUT Port2 Power to " + user_power + " dBm...");
                            vna.SetPortPower(1, 2, user_power);
                        }
                    }
                    else if (nPmPortNumber == 3 || nPmPortNumber == 4)
                    {
                        // XGRID MODEL
                        ReportActivity("Setting DUT Port3 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 3, user_power);
                        ReportActivity("Setting DUT Port4 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 4, user_power);
                    }
                    else
                    {
                        throw new ArgumentException("Invalid PORT value for this test '" + nPmPortNumber + "'");
                    }
                }
                else
                {
                    ReportActivity("DUT will be run at default port power setting...");
                }
                System.Threading.Thread.Sleep(1000); // wait 1 seconds for the power level to settle
                ProgressBar += 5;
                // set up range for search
                decimal minPower = decimal.MaxValue;
                // set up the data for the measurement
                decimal freqChecked = 0;
                // minPower starts at decimal.MaxValue, so the first reading always replaces it.
                decimal pmMeasurement = 0;
                // The meter is always read on sensor port A and channel 1, matching the setup in
                // Initialize.
                PowerMeter_Base.SensorPort channel = PowerMeter_Base.SensorPort.A;
                PowerMeter_Base.ChannelNumber powerMeterMeasChannelNum =
                    PowerMeter_Base.ChannelNumber.Number1;
                ProgressBar += 5;
                // iterate thru the list of test frequencies
                float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
                // Progress is 30 by now, so with 16 rows each measured point adds (94 - 30) / 16 /
                // 2 = 2.
                float dCurrentPos = ProgressBar;
                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");

                    if (startFreq <= ptFreq && stopFreq >= ptFreq)
                    {
                        ReportActivity("Setting DUT CW frequency to " + ptFreq + " " +
                                       pt["Parameter1Unit"] + "...");
                        if (ptFreqActual == stopFreqActual)
                        {
                            vna.SetCwFreq(1, ptFreqActual,
                                          InstrumentObject.FrequencyUnit.Hz);
                        }
                        else
                        {
                            vna.SetStartFreq(1, ptFreqActual,
                                             InstrumentObject.FrequencyUnit.Hz);
                        }
                        // Each point's Hz frequency is sent to the meter on port A before the wait
                        // and the reading.
                        SetPmFrequency(powerMeter, channel, ptFreqActual);

                        // wait
                        Thread.Sleep((int)(1000 * waitingTime));
                        // extra wait for low power levels
                        if (user_power < -3 && (int)user_power != -999 || (int)user_power == 980)
                        {
                            // && binds more tightly than ||, so the extra 450 ms applies when the
                            // power is below -3 and is not the -999 marker, or when its whole part
                            // is 980.
                            Thread.Sleep(450);
                        }
                        pmMeasurement = FastPmMeasurement(powerMeter, powerMeterMeasChannelNum, 1);
                        // The reading gets field 6 plus field 7 times the point frequency divided
                        // by 1000, then is rounded to two places; for example, an offset of 0.1
                        // and a factor of 0.02 at 6000 add 0.1 + 0.12 = 0.22.
                        pmMeasurement = Math.Round(pmMeasurement + fudgeFactor + (frequencyOffset * ptFreq / 1000), 2);
                        ReportActivity("For Frequency = " + ptFreq + " " + pt["Parameter1Unit"] + " : Measured value = " + pmMeasurement + " dBm...");
                        if (pmMeasurement < minPower)
                        {
                            minPower = pmMeasurement;
                            freqChecked = ptFreq;
                        }
                        ReportActivity("Sending trace data to graph...");
                        // create graph
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq), (double)pmMeasurement,
                                   upperLimit, lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults.NewRow();
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = pmMeasurement;
                        testPointResults.Rows.Add(testrow);

                        // bump the progress bar forward
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                }

                // get out CW mode
                ReportActivity("Setting DUT to continuous sweep mode...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Continuous);

                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // Only the minimum matters, and it must be strictly above the lower limit;
                // UpperLimit is only drawn on the plot.
                if ((double)minPower > lowerLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), Convert.ToDouble(minPower),
                                       minPower + " dBm", Convert.ToDouble(freqChecked),
                                       Convert.ToDouble(freqChecked) + " MHz", "", ref testPointResults);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for a AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int MaxPowerByPowerMeter_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            IPowerMeter powerMeter = (IPowerMeter)args[1];

            try
            {
                ProgressBar = 98;
                // Nothing is done before cleanup: no RF-off step runs here, and the finally block
                // closes the meter and calls ReturnVNAToContinuousSweepCloseDUTSession.
                retVal = GenericTestClass.ReturnCode.PASS;

            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        public int MaxPowerByPowerMeterKitty()
        {
            object testObject = this; // the object that has the three methods
            // Entry point for the test that uses the same optional averaging, port B, dual-sensor
            // and temperature fields as AlcVerifyPowerMeter, and also turns on the analyzer's
            // min/max power mode during the readings.
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Initialize method for use in sub classes for an AlcVerify power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int MaxPowerByPowerMeterKitty_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = null;
            IPowerMeter powerMeter = null;

            try
            {
                ProgressBar = 1;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Same field gating as AlcVerifyPowerMeter_Initialize: the upper bound enables
                // fields 9 to 11, and more than 13 fields enable the temperature block.
                int numberOfSpecs = dutPowerSpecs.GetUpperBound(0);
                bool averagePower = false;
                int averageCount = 0;
                bool attenuationUsingTemperature = false;
                double temperaturePerFrequency = 0;
                int temperatureTimeOut = 10;
                Dictionary<string, double> temperatureSetting = new Dictionary<string, double>();
                if (dutPowerSpecs.Length > 13)
                {
                    // Getting the temperature settings
                    string tempPart = dutPowerSpecs[12].Substring(1, dutPowerSpecs[12].Length - 2);
                    // Pairs are split on spaces after the outer delimiter characters are dropped;
                    // each must be name:value with a unique name.
                    string[] parts = tempPart.Split(' ');
                    foreach (string temperatureOption in parts)
                    {
                        string[] tempInfo = temperatureOption.Split(':');
                        if (tempInfo.Length != 2)
                            throw new ArgumentException("Invalid minimum temperature DUT setting on stimulas(12)");
                        if (temperatureSetting.ContainsKey(tempInfo[0]))
                            throw new ArgumentException("Duplicate option-temperature on stimulas[12] duplicate option: " + tempInfo[0]);
                        temperatureSetting.Add(tempInfo[0], double.Parse(tempInfo[1]));
                    }
                    if (!double.TryParse(dutPowerSpecs[13], out temperaturePerFrequency))
                        throw new OperationCanceledException("Upper temperature limit parsing error. Please check stimulas[13]");
                    if (!int.TryParse(dutPowerSpecs[14], out temperatureTimeOut))
                        throw new OperationCanceledException("Time out limit parsing error. Please check stimulas[14]");
                    attenuationUsingTemperature = true;
                }

                if (numberOfSpecs > 8)
                {
                    averageCount = Convert.ToInt32(dutPowerSpecs[9].Trim());
                    if (averageCount > 0)
                    {
                        averagePower = true;
                    }
                }
                string portNumber = string.Empty;
                bool usePortB = false;
                if (numberOfSpecs > 9)
                {
                    portNumber = Convert.ToString(dutPowerSpecs[10].Trim());
                    if (portNumber.ToUpper().Contains("B"))
                    {
                        usePortB = true;
                    }
                }
                bool usePowerMeterKitty = false;
                if (numberOfSpecs > 10)
                {
                    // Convert.ToBoolean accepts only "True" or "False" text, ignoring case;
                    // anything else ends setup as SystemError.
                    usePowerMeterKitty = Convert.ToBoolean(dutPowerSpecs[11].Trim());
                }

                // Initializing the powermeter
                powerMeter = PowerMeterFactory.GetPowerMeters((List<List<object>>)assets, 1)[0];

                ReportActivity("Opening Power Meter session...");
                powerMeter.OpenSession(60000, false, true, true);

                PowerMeter_Base.SensorPort channelToUse = PowerMeter_Base.SensorPort.A;
                PowerMeter_Base.ChannelNumber channel1 = PowerMeter_Base.ChannelNumber.Number1;
                PowerMeter_Base.ChannelConfiguration singleChanConfig =
                    PowerMeter_Base.ChannelConfiguration.Single;
                string strVerifyPwrSnsr = "Failed to verify Power sensor on port A";
                string strCalPwrSnsr = "Failed to calibrate Power Sensor on Port A";
                if (usePortB)
                {
                    // use Port B on the power meter... if we are using one
                    strVerifyPwrSnsr = "Failed to verify Power sensor on port B";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port B";
                    channelToUse = PowerMeter_Base.SensorPort.B;
                    singleChanConfig = PowerMeter_Base.ChannelConfiguration.Single2;
                }
                // Dual-sensor mode checks both ports, but channelToUse still decides which port
                // the meter settings below apply to.
                if (usePowerMeterKitty)
                {
                    // use Port A and B on the power meter... if we are using one
                    strVerifyPwrSnsr = "Failed to verify Power sensor on port A";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port A";
                    if (!VerifyPowerSensor(powerMeter, PowerMeter_Base.SensorPort.A, false))
                        throw new Exception(strVerifyPwrSnsr);
                    if (!VerifySensorCalibration(powerMeter, PowerMeter_Base.SensorPort.A))
                        throw new Exception(strCalPwrSnsr);

                    strVerifyPwrSnsr = "Failed to verify Power sensor on port B";
                    strCalPwrSnsr = "Failed to calibrate Power Sensor on Port B";
                    if (!VerifyPowerSensor(powerMeter, PowerMeter_Base.SensorPort.B, false))
                        throw new Exception(strVerifyPwrSnsr);
                    if (!VerifySensorCalibration(powerMeter, PowerMeter_Base.SensorPort.B))
                        throw new Exception(strCalPwrSnsr);
                }
                else
                {
                    if (!VerifyPowerSensor(powerMeter, channelToUse, false))
                    {
                        throw new Exception(strVerifyPwrSnsr);
                    }
                    if (!VerifySensorCalibration(powerMeter, channelToUse))
                    {
                        throw new Exception(strCalPwrSnsr);
                    }
                }

                ProgressBar += 5;

                ReportActivity("Setting up Power Meter...");
                powerMeter.Reset(); // reset the power meter
                powerMeter.SetChannelConfiguration(channel1, singleChanConfig);
                powerMeter.SetChannelResolution(channel1, 2);

                powerMeter.SetAutoLowLevelAveraging(channelToUse,
                                                    PowerMeter_Base.LowLevelAveragingMode.OFF);

                if (averagePower)
                {
                    // fixed time averaging is enabled
                    ReportActivity($"Set Power Meter average count to: {averageCount}...");
                    // Repeat averaging with the field 9 count on the chosen port; with averaging
                    // off, -1 is passed as the count.
                    powerMeter.SetAveraging(channelToUse, PowerMeter_Base.AveragingType.RPT,
                                            averageCount);
                }
                else
                {
                    // no averaging
                    powerMeter.SetAveraging(channelToUse, PowerMeter_Base.AveragingType.OFF, -1);
                }

                ProgressBar += 3;

                VectorNetworkAnalyzerFactory.ModelNumber modelNumber = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // The model-number check and factory creation are the same as in
                // AlcVerifyPowerMeter_Initialize, including the cast that throws for other
                // analyzer classes.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), ref modelNumber)) {
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNumber,
                        (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                } else {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

				ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3; // measurement in progress 2

                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                // set up vna to display log-mag
                ReportActivity("Turning off High Isolation Mode...");
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);
                ReportActivity("Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF); // turn off phase compensation
                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1,
                                                                    Rendalor_MS46000x.SweepType.LINear); // Set sweep type to Linear
                ReportActivity("Disabling IF Gain Cal ...");
                vna.SetIfCalState(InstrumentObject.State.OFF);

                // configure for single trace per channel
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                vna.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveChannel(1);
                ProgressBar += 3; // measurement in progress 4

                // set up number of traces per channel (one trace on the screen)
                ReportActivity("Setting DUT Trace count to 1 ...");
                vna.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vna.SetActiveTrace(1, 1);

                // set up the trace format
                ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                vna.SetTraceFormat(1,
                                   Rendalor_MS46000x.DisplayType.LogMag);
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);

                // The temperature check is keyed by the second dash-separated part of the
                // analyzer's frequency option, as in AlcVerifyPowerMeter_Initialize.
                if (attenuationUsingTemperature)
                {
                    // Setting the temperature
                    string[] frequencyOption = vna.GetModelFreqOption().Split('-');
                    double desiredTemperature;
                    if (temperatureSetting.ContainsKey(frequencyOption[1]))
                        desiredTemperature = temperatureSetting[frequencyOption[1]];
                    else throw new OperationCanceledException("Stimulas field #13 didn't have temperature value for option: " + frequencyOption[1]);
                    if (!CheckDutTemperature(vna, desiredTemperature, temperaturePerFrequency, temperatureTimeOut))
                        throw new OperationCanceledException("DUT Failed to reach correct temperature range");
                }

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) ==
                    MsgBoxResult.Cancel) // test prompt for the test confirmation
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 3;
                // Same args order as AlcVerifyPowerMeter: analyzer, meter, sensor port and then
                // channel.
                args.Add(vna);
                args.Add(powerMeter);
                args.Add(channelToUse);
                args.Add(channel1);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Iterate method for use in sub classes for an AlcVerify Power Meter test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the iteration</returns>
        public int MaxPowerByPowerMeterKitty_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            IPowerMeter powerMeter = (IPowerMeter)args[1];
            PowerMeter_Base.SensorPort sensorPort = (PowerMeter_Base.SensorPort)args[2];
            PowerMeter_Base.ChannelNumber channelNumber = (PowerMeter_Base.ChannelNumber)args[3];

            try
            {
                ProgressBar = 5;
                DataRow row =
                    GetSpecsRow(
                        "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] dutPowerSpecs = Strings.Split(row["Stimulas"].ToString(), ",");
                // Same field layout as AlcVerifyPowerMeter_Iterate: 0 is the point count, 1 to 4
                // the display settings and IF bandwidth, 6 the port power, 7 the reading offset
                // and 8 the wait in seconds.
                int fstart = Convert.ToInt32(dutPowerSpecs[0].Trim());
                float user_yscale = Convert.ToSingle(dutPowerSpecs[1].Trim());
                float user_RefVal = Convert.ToSingle(dutPowerSpecs[2].Trim());
                int user_RefPos = Convert.ToInt32(dutPowerSpecs[3].Trim());
                double user_IFbw = Convert.ToDouble(dutPowerSpecs[4].Trim());
                double user_power = Convert.ToDouble(dutPowerSpecs[6].Trim());
                decimal fudgeFactor = Convert.ToDecimal(dutPowerSpecs[7].Trim());
                double waitingTime = Convert.ToDouble(dutPowerSpecs[8].Trim());
                ProgressBar += 3; // measurement in progress 2

                // get spec values
                string plotlabel = row["TestDescription"].ToString();
                string xaxislabel = row["MeasurementDescription"].ToString();
                string sParam = row["SParameter"].ToString();
                double upperLimit = Convert.ToDouble(row["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(row["LowerLimit"]);
                int nPmPortNumber = Convert.ToInt32(sParam.Substring(sParam.Length - 1, 1));

                // set freq values
                decimal startFreq = 0;
                decimal startFreqActual = GetFrequencyInHertz(ref startFreq, row, "StartFreq");
                decimal stopFreq = 0;
                decimal stopFreqActual = GetFrequencyInHertz(ref stopFreq, row, "StopFreq");

                DataTable datapoints = new DataTable();
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException(
                        "Failed to connect to Database and retrieve datapoint table.");
                }
                if (datapoints.Rows.Count == 0)
                {
                    ReportError(
                        "Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                // open datatable for table row insertion as test results are iterated
                DataTable testPointResults = new DataTable();
                if (!adapter.GetTableColumnSchema(ref testPointResults, "TestPointResults"))
                {
                    throw new NullReferenceException("TestPointsResults table schema does not exist.");
                }

                // set PNA params
                ReportActivity("Setting Parameter type to " + sParam + "...");
                vna.SetMeasurementParameter(1, 1,
                                            (Rendalor_MS46000x.MeasurementParameter)
                                            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter),
                                                       sParam));
                ReportActivity("Setting DUT IF Bandwidth to " + user_IFbw.ToString(locale) + " Hz...");
                vna.SetIFBW(1,
                            (VectorNetworkAnalyzer_Base.IFBandwidth)(int)user_IFbw);
                ReportActivity("Setting DUT Y Scale to " + user_yscale.ToString(locale) + " dB...");
                vna.SetTracePerDivScale(1,
                                        1, user_yscale);
                ReportActivity("Setting DUT Reference Level to " + user_RefVal.ToString(locale) +
                               " dB...");
                vna.SetTraceReferenceLevel(1,
                                           1, user_RefVal);
                ReportActivity("Setting DUT Reference Position to " + user_RefPos.ToString(locale) +
                               " dB...");
                vna.SetTraceReferencePosition(1,
                                              1, user_RefPos);
                ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting Start frequency to " + startFreq + " " +
                               row["StartFreqUnits"] + " and Stop Frequency to " + stopFreq + " " +
                               row["StopFreqUnits"] + "...");
                if (!SetShocklineStartStopFrequencies(vna, 1,
                                                      startFreqActual, stopFreqActual))
                    throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");

                /// Proper Sweeping For Spec values Measurement
                if (fstart > 5) // must have minimum of 5 points to measure for specification tests
                {
                    ReportActivity("Setting datapoints to " + fstart + " with CW mode off...");
                    vna.SetSweepPoint(1, fstart);
                }
                else // if we enter less than 5 points, adjust to 85 points for the test (5 datapoints * 17)
                {
                    ReportActivity("Setting datapoints to " + 17 * fstart + " with CW mode off...");
                    vna.SetSweepPoint(1, fstart * 17);
                }
                ReportActivity("Setting CW frequency to sweep start frequency initially...");
                vna.SetCwFreq(1, startFreqActual,
                              InstrumentObject.FrequencyUnit.Hz);
                ReportActivity("Setting DUT CW Sweep mode state to ON...");
                vna.SetCwSweepModeState(1, InstrumentObject.State.ON);
                ReportActivity("Setting No of CW datapoints to " + 17 * fstart + "...");
                vna.SetCwSweepPoint(1, fstart * 17);

                ////for finding the fast, minimum power in power sensor
                ReportActivity("Setting DUT Min/Max Power Mode state to ON...");
                // Min/max power mode is turned on after the CW setup and stays on until Terminate
                // turns it off.
                vna.SetMinMaxPowerModeState(InstrumentObject.State.ON);

                /// End of Proper Sweep
                if (nPmPortNumber == 1 || nPmPortNumber == 2)
                {   // TEST SET MODEL
                    // Low/high power codes set the power state and replace the nominal power with
                    // the midpoint of the limits; for example, limits -10 and 0 give -5.
                    if (IsPowerLevelLowHighOption((int)user_power)) {
                        SetDUTPowerState(vna, (int)user_power);
                        user_power = (lowerLimit + upperLimit) / 2;
                        ReportActivity("Computed mid-point of upper and lower specifications is: " + user_power + " dBm, this value will be utilized to locate worst-case data point...");
                    }
                    else {
                        ReportActivity("Setting DUT Port1 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 1, user_power);
                        ReportActivity("Setting DUT Port2 Power to " + user_power + " dBm...");
                        vna.SetPortPower(1, 2, user_power);
                    }
                }
                else if (nPmPortNumber == 3 || nPmPortNumber == 4)
                {
                    // XGRID MODEL
                    ReportActivity("Setting DUT Port3 Power to " + user_power + " dBm...");
                    vna.SetPortPower(1, 3, user_power);
                    ReportActivity("Setting DUT Port4 Power to " + user_power + " dBm...");
                    vna.SetPortPower(1, 4, user_power);
                }
                else
                {
                    throw new ArgumentException("Invalid PORT value for this test '" + nPmPortNumber + "'");
                }
                System.Threading.Thread.Sleep(1000); // wait 1 seconds for the power level to settle

                // set up range for measurement
                decimal measPower = (decimal)user_power;
                // set up the data for the measurement
                decimal freqChecked = 0;
                // measPower starts at the nominal power, so the judged value is the reading
                // farthest from nominal, as in AlcVerifyPowerMeter_Iterate.
                decimal pmMeasurement = 0;
                ProgressBar += 5;
                // iterate thru the list of test frequencies
                float dSpecFull = (float)(94 - ProgressBar) / (float)datapoints.Rows.Count / 2;
                float dCurrentPos = ProgressBar;
                foreach (DataRow pt in datapoints.Rows)
                {
                    decimal ptFreq = 0;
                    decimal ptFreqActual = GetFrequencyInHertz(ref ptFreq, pt, "Parameter1");

                    if (startFreq <= ptFreq && stopFreq >= ptFreq)
                    {
                        ReportActivity("Setting DUT CW frequency to " + ptFreq + " " +
                                       pt["Parameter1Unit"] + "...");
                        if (ptFreqActual == stopFreqActual)
                        {
                            vna.SetCwFreq(1, ptFreqActual,
                                          InstrumentObject.FrequencyUnit.Hz);
                        }
                        else
                        {
                            vna.SetStartFreq(1, ptFreqActual,
                                             InstrumentObject.FrequencyUnit.Hz);
                        }
                        // The meter frequency is set on the sensor port chosen in Initialize,
                        // which may be port B.
                        SetPmFrequency(powerMeter, sensorPort, ptFreqActual);

                        // wait
                        Thread.Sleep((int)(1000 * waitingTime));
                        // extra wait for low power levels
                        if (user_power < -3)
                        {
                            Thread.Sleep(450);
                        }
                        // Reads the meter channel chosen in Initialize, adds field 7 and rounds
                        // the sum to two places.
                        pmMeasurement = FastPmMeasurement(powerMeter, channelNumber, 1);
                        pmMeasurement = Math.Round(pmMeasurement + fudgeFactor, 2);
                        ReportActivity("For Frequency = " + ptFreq + " " + pt["Parameter1Unit"] + " : Measured value = " + pmMeasurement + " dBm...");

                        // keep the reading farthest from the nominal power
                        if (Math.Abs(pmMeasurement - (decimal)user_power) > Math.Abs(measPower - (decimal)user_power))
                        {
                            measPower = pmMeasurement;
                            freqChecked = ptFreq;
                        }

                        ReportActivity("Sending trace data to graph...");
                        // create graph
                        ReportData(plotlabel + " (" + xaxislabel + ")", Convert.ToDouble(ptFreq), (double)pmMeasurement,
                                   upperLimit, lowerLimit);

                        // store results to database
                        DataRow testrow = testPointResults.NewRow();
                        testrow["TestPointID"] = pt["TestPointID"];
                        testrow["Result"] = pmMeasurement;
                        testPointResults.Rows.Add(testrow);

                        // bump the progress bar forward
                        dCurrentPos += dSpecFull;
                        ProgressBar = Convert.ToInt32(dCurrentPos);
                    }
                }

                // get out CW mode
                ReportActivity("Setting DUT to continuous sweep mode...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Continuous);

                // pass or fail?
                GenericTestClass.ReturnCode measResult;
                // Both limits are exclusive: a worst-case value equal to either limit fails.
                if ((double)measPower > lowerLimit && (double)measPower < upperLimit)
                {
                    measResult = GenericTestClass.ReturnCode.PASS;
                }
                else
                {
                    measResult = GenericTestClass.ReturnCode.FAIL;
                }
                ProgressBar = 95;
                // Saves the worst-case reading and its frequency, labelled in dBm and MHz.
                SaveResultsIntoDatabase(Convert.ToBoolean(measResult), Convert.ToDouble(measPower),
                                       measPower + " dBm", Convert.ToDouble(freqChecked),
                                       Convert.ToDouble(freqChecked) + " MHz", "", ref testPointResults);
                retVal = measResult;
            }
            catch (ThreadAbortException)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Terminate method for use in sub classes for a AlcVerify Power test
        /// </summary>
        /// <param name="iteration">The current iteration of measurements being made</param>
        /// <param name="args">Arguments to pass into and out of iterations (pass-by-reference)</param>
        /// <returns>A ReturnCode object value indicating the result of the measurement</returns>
        public int MaxPowerByPowerMeterKitty_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.FunctionError;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            IPowerMeter powerMeter = (IPowerMeter)args[1];

            try
            {
                ProgressBar = 98;

                ReportActivity("Setting DUT Min/Max Power Mode state to OFF...");
                // Min/max power mode is switched off before RF is turned off, undoing the setting
                // made in Iterate.
                vna.SetMinMaxPowerModeState(InstrumentObject.State.OFF);
                ReportActivity("Turning Off RF Output...");
                vna.SetHoldFunction(1,
                                    VectorNetworkAnalyzer_Base.HoldMode.Hold);
                vna.SetHoldModeRfState(InstrumentObject.State.OFF);
                retVal = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.SessionError;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.SystemError;
            }
            finally
            {
                if (powerMeter != null)
                {
                    powerMeter.CloseSession();
                    powerMeter = null;
                }
                TurnOffVnaAndClose(ref vna, 1);
                ProgressBar = 0;
            }

            return (int)retVal;
        }
    }
}
