/*
 * Runs a drift test on a vector network analyzer in three phases that share state through the args
 * list. Drift_Initialize configures the instrument and normalizes each trace against a stored
 * memory copy. It then waits a warm-up period, normalizes again, waits a test period, freezes the
 * sweep, reads every trace and appends the analyzer, the trace arrays and the test point count to
 * args. Drift_Iterate reads those entries by position, picks one trace by the spec row's
 * Measurement name, checks each point against per-frequency limits, then reports and saves the
 * results. Drift_Terminate turns IF calibration back on and always closes the session.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    internal partial class Verification
    {
        /// <summary>
        /// Returns testExecuted only after all three entries are in args. On a thread abort it
        /// powers down and closes the analyzer and returns testNotExecuted. On any other exception
        /// it does the same, reports the message and returns TestFailed. The finally block resets
        /// ProgressBar to 0 on every path.
        /// </summary>
        public int Drift_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode ret = ReturnCode.testNotExecuted;
            Rendalor_MS46000x VNA = null;
            try
            {
                ProgressBar = 1;
                // The column list names the fields read from the spec row; a null row is turned
                // into an exception so the general handler reports it as TestFailed.
                DataRow specRow = GetSpecsRow("SParameter,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                // Stimulas holds comma-separated positional values: 0 the temperature passed to
                // CheckDutTemperature, 1 IF bandwidth, 2 channel count, 3 port power, 4 and 9 two
                // Y scales, 5 reference level, 6 reference position, 7 warm-up minutes, 8 test
                // minutes, then an optional 10 average count and an optional 11 flag. Fewer than
                // ten fields makes an index read throw, and the general handler turns that into
                // TestFailed.
                string[] testStimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
                double temp = Convert.ToDouble(testStimulus[0].Trim());
                double IFBW = Convert.ToDouble(testStimulus[1].Trim());
                int channelNum = Convert.ToInt32(testStimulus[2].Trim());
                double fixedPointPower = Convert.ToDouble(testStimulus[3].Trim());
                float yScale = Convert.ToSingle(testStimulus[4].Trim());
                float refPositionLevel = Convert.ToSingle(testStimulus[5].Trim());
                int refPosition = Convert.ToInt32(testStimulus[6].Trim());
                double defaultWarmUpTime = Convert.ToDouble(testStimulus[7].Trim());
                double defaultTestTime = Convert.ToDouble(testStimulus[8].Trim());
                float yScaleStage2 = Convert.ToSingle(testStimulus[9].Trim());
                int numberOfAverages = 1;
                // GetUpperBound(0) > 9 means at least eleven fields. With exactly ten fields the
                // upper bound is 9, so numberOfAverages stays 1.
                if (testStimulus.GetUpperBound(0) > 9)
                {
                    numberOfAverages = Convert.ToInt32(testStimulus[10].Trim());
                }

                ProgressBar += 3;
                // open DUT communication session & apply configuration
                string parameter = specRow["SParameter"].ToString();
                // Choosing Cancel raises OperationCanceledException, which the general catch below
                // reports as TestFailed.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel) throw new OperationCanceledException();

                bool bUpdated = false;
                // The twelfth field is optional and is parsed with Convert.ToBoolean, so it must
                // read True or False; any other text throws FormatException. When it is true, the
                // first analyzer the factory returns for assets is used; otherwise a new one is
                // built from devInfo's interface type and address.
                if (testStimulus.Length >= 12)
                {
                    bUpdated = Convert.ToBoolean(testStimulus[11].Trim());
                }
                if (bUpdated == true)
                {
                    VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets)[0];
                }
                else
                {
                    // open VNA object...close session is done during terminate
                    VNA = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                }
                ReportActivity("Opening DUT session...");
                VNA.OpenSession(100000, false, true, true);
                ProgressBar += 3;

                // reset DUT to default setup
                ReportActivity("Resetting DUT to default setup...");
                // The preset runs before any configuration, so every setting below starts from the
                // default state.
                VNA.Preset(false);

                ReportActivity("Setting IF calibration state to OFF...");
                // IF calibration stays off for the whole measurement; Drift_Terminate switches it
                // back on.
                VNA.SetIfCalState(InstrumentObject.State.OFF);

                // check DUT temperature
                if (CheckDutTemperature(VNA, temp, 70d, 10) == false)
                    throw new OperationCanceledException("DUT Failed to reach correct temperature range");

                // set IF bandwidth
                ReportActivity("Setting DUT IF Bandwidth to " + IFBW.ToString(locale) + " Hz...");
                // The double is truncated to int and cast to the IFBandwidth enum. A C# enum cast
                // does no range check, so the stimulus value must equal one of the enum's
                // underlying values.
                VNA.SetIFBW(1, (VectorNetworkAnalyzer_Base.IFBandwidth)(int)IFBW);

                // set frequency list
                DataTable datapoints = new DataTable();
                GetSpecDataTable(adapter, ref datapoints);

                int testPoints = 0;
                decimal startFreq = 0;
                // The helper fills testPoints and startFreq through ref and returns the stop
                // frequency. Both ends are divided by 1,000,000 before the list is set, so
                // 2,000,000,000 becomes 2000.
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(VNA, datapoints, ref testPoints, ref startFreq);
                SetDUTDiscreteFrequencyListFilterLow(VNA, specRow, datapoints, startFreq / 1000000m, stopFreq / 1000000m, 1, testPoints, "Parameter1");

                // set output power level
                int portCount = VNA.GetPortCount();
                // Ports 1 and 2 always get the fixed power. Ports 3 and 4 are set only when the
                // analyzer reports more than two ports.
                SetDUTPower(VNA, 1, 1, fixedPointPower, true);
                SetDUTPower(VNA, 1, 2, fixedPointPower, true);
                if (portCount > 2)
                {
                    SetDUTPower(VNA, 1, 3, fixedPointPower, true);
                    SetDUTPower(VNA, 1, 4, fixedPointPower, true);
                }

                // Each channel gets a magnitude and a phase trace. For example, channelNum 2 gives
                // 4 traces.
                ReportActivity("Setting DUT Trace count to " + (channelNum * 2).ToString() + " ...");
                VNA.SetTraceCount(1, channelNum * 2);

                // set display based on number of channels
                switch (channelNum)
                {
                    // Only channel counts 1 to 4 map to a layout; for example, 3 channels (6
                    // traces) use R4C2. Any other count throws ArgumentException and ends as
                    // TestFailed.
                    case 1:
                        ReportActivity("Setting DUT Trace Display format to 2 rows and 1 columns...");
                        VNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);
                        break;
                    case 2:
                        ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
                        VNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C2);
                        break;
                    case 3:
                        ReportActivity("Setting DUT Trace Display format to 4 rows and 2 columns...");
                        VNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C2);
                        break;
                    case 4:
                        ReportActivity("Setting DUT Trace Display format to 4 rows and 4 columns...");
                        VNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C4);
                        break;
                    default:
                        throw new ArgumentException("Invalid number of channels: " + channelNum.ToString(), "ChannelNumber");
                }

                // S11 or S22 selects the S11/S22 pairing, and any other value selects S33/S44. In
                // both branches traces 1 and 2 are magnitude and phase of the first parameter, and
                // traces 3 and 4 are the same for the second. Drift_Iterate indexes traceData by
                // this order.
                if (parameter == "S11" || parameter == "S22")
                {
                    // set trace 1 to LOGMAG
                    ReportActivity("Setting Trace 1 to Log Magnitude measurement mode...");
                    VNA.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LogMag);
                    ReportActivity("Setting Parameter type trace 1 to S11...");
                    VNA.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S11);
                    // set trace 2 to PHASE
                    ReportActivity("Setting Trace 2 to Phase measurement mode...");
                    VNA.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 2 to S11...");
                    VNA.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S11);
                    // set trace 3 to LOGMAG
                    ReportActivity("Setting Trace 3 to Log Magnitude measurement mode...");
                    VNA.SetTraceFormat(1, 3, VectorNetworkAnalyzer_Base.DisplayType.LogMag);
                    ReportActivity("Setting Parameter type trace 3 to S22...");
                    VNA.SetMeasurementParameter(1, 3, Rendalor_MS46000x.MeasurementParameter.S22);
                    // set trace 4 to PHASE
                    ReportActivity("Setting Trace 4 to Phase measurement mode...");
                    VNA.SetTraceFormat(1, 4, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 4 to S22...");
                    VNA.SetMeasurementParameter(1, 4, Rendalor_MS46000x.MeasurementParameter.S22);
                }
                else
                {
                    // set trace 1 to LOGMAG
                    ReportActivity("Setting Trace 1 to Log Magnitude measurement mode...");
                    VNA.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LogMag);
                    ReportActivity("Setting Parameter type trace 1 to S33...");
                    VNA.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S33);
                    // set trace 2 to PHASE
                    ReportActivity("Setting Trace 2 to Phase measurement mode...");
                    VNA.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 2 to S33...");
                    VNA.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S33);
                    // set trace 3 to LOGMAG
                    ReportActivity("Setting Trace 3 to Log Magnitude measurement mode...");
                    VNA.SetTraceFormat(1, 3, VectorNetworkAnalyzer_Base.DisplayType.LogMag);
                    ReportActivity("Setting Parameter type trace 3 to S44...");
                    VNA.SetMeasurementParameter(1, 3, Rendalor_MS46000x.MeasurementParameter.S44);
                    // set trace 4 to PHASE
                    ReportActivity("Setting Trace 4 to Phase measurement mode...");
                    VNA.SetTraceFormat(1, 4, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 4 to S44...");
                    VNA.SetMeasurementParameter(1, 4, Rendalor_MS46000x.MeasurementParameter.S44);
                }

                // With averaging, the wait scales at four seconds per average; for example, 8
                // averages sleep 32,000 ms. Without averaging there is a fixed 3-second pause, and
                // averaging is switched off only after it.
                if (numberOfAverages > 1)
                {
                    ReportActivity("Setting DUT average count = " + numberOfAverages.ToString() + "...");
                    VNA.SetAverageCount(1, numberOfAverages);
                    ReportActivity("Setting DUT Trace averaging to ON...");
                    VNA.SetAverageState(1, InstrumentObject.State.ON);
                    Thread.Sleep(4 * numberOfAverages * 1000);
                }
                else
                {
                    Thread.Sleep(3000);
                    ReportActivity("Setting DUT Trace averaging to OFF...");
                    VNA.SetAverageState(1, InstrumentObject.State.OFF);
                }

                int traceNum = 1;
                // Each trace is stored to memory and then displayed as current divided by memory,
                // so it shows change relative to the moment it was stored.
                for (traceNum = 1; traceNum <= channelNum * 2; traceNum++)
                {
                    ReportActivity("Setting Active trace to " + traceNum.ToString() + "...");
                    VNA.SetActiveTrace(1, traceNum);
                    Thread.Sleep(1000);
                    ReportActivity("Storing current trace to memory...");
                    VNA.StoreTraceToMemory(1);
                    ReportActivity("Setting trace Math operation to division...");
                    VNA.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);
                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    VNA.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                }

                // Scale traces
                for (traceNum = 1; traceNum <= channelNum * 2; traceNum++)
                {
                    ReportActivity("Setting Active trace to " + traceNum.ToString() + "...");
                    VNA.SetActiveTrace(1, traceNum);

                    // Traces 1 and 3, the magnitude traces in the layout above, use yScale. Every
                    // other trace, including the phase traces, uses yScaleStage2. All traces share
                    // the same reference level and position.
                    if (traceNum == 1 || traceNum == 3)
                    {
                        ReportActivity("Setting DUT Y Scale to " + yScale.ToString(locale) + " dB...");
                        VNA.SetTracePerDivScale(1, traceNum, yScale);
                        ReportActivity("Setting DUT Reference Level to " + refPositionLevel.ToString(locale) + " dB...");
                        VNA.SetTraceReferenceLevel(1, traceNum, refPositionLevel);
                        ReportActivity("Setting DUT Reference Position to " + refPosition.ToString(locale) + " dB...");
                        VNA.SetTraceReferencePosition(1, traceNum, refPosition);
                    }
                    else
                    {
                        ReportActivity("Setting DUT Y Scale to " + yScaleStage2.ToString(locale) + " dB...");
                        VNA.SetTracePerDivScale(1, traceNum, yScaleStage2);
                        ReportActivity("Setting DUT Reference Level to " + refPositionLevel.ToString(locale) + " dB...");
                        VNA.SetTraceReferenceLevel(1, traceNum, refPositionLevel);
                        ReportActivity("Setting DUT Reference Position to " + refPosition.ToString(locale) + " dB...");
                        VNA.SetTraceReferencePosition(1, traceNum, refPosition);
                    }
                }

                ProgressBar = 50;

                // Initial conditioning of DUT
                ReportActivity("Begin initial conditioning prior to test...");

                // Prompt User to enter warm up time and test time in engineering mode
                string warmUpTime = string.Empty;
                string testTime = string.Empty;
                if (IsEngineeringMode)
                {
                    warmUpTime = Interaction.InputBox("Enter DUT warm up time (in Minutes). Note: Default value is " + defaultWarmUpTime.ToString() + " minutes", "WarmUpTime", Convert.ToString(defaultWarmUpTime));
                    testTime = Interaction.InputBox("Enter DUT test time (in Minutes). Note: Default value is " + defaultTestTime.ToString() + " minutes", "TestTime", Convert.ToString(defaultTestTime));
                    defaultWarmUpTime = Convert.ToInt32(Math.Round(Convert.ToDouble(warmUpTime), 0));
                    defaultTestTime = Convert.ToInt32(Math.Round(Convert.ToDouble(testTime), 0));
                }

                // Let DUT warm-up for specified time
                int j;
                int k;
                // One outer pass per minute, each made of 60 one-second sleeps, with DoEvents
                // keeping the UI responsive. A fractional stimulus value rounds up in practice:
                // 1.5 runs passes 0 and 1, so two minutes.
                for (j = 0; j < defaultWarmUpTime; j++)
                {
                    ReportActivity("Please wait...Remaining time before beginning test: " + (defaultWarmUpTime - j).ToString() + " minutes...");
                    for (k = 0; k < 60; k++)
                    {
                        Thread.Sleep(1000);
                        Application.DoEvents();
                    }
                }

                // Perform measurement normalization.
                for (traceNum = 1; traceNum <= channelNum * 2; traceNum++)
                {
                    ReportActivity("Setting Active trace to " + traceNum.ToString() + "...");
                    VNA.SetActiveTrace(1, traceNum);
                    Thread.Sleep(1000);
                    ReportActivity("Storing current trace to memory...");
                    VNA.StoreTraceToMemory(1);
                    ReportActivity("Setting trace Math operation to division...");
                    VNA.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);
                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    VNA.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                }

                // Perform Test Time
                int l;
                int m;
                // The drift being measured builds up during this wait, relative to the memory
                // traces just stored.
                for (l = 0; l < defaultTestTime; l++)
                {
                    ReportActivity("Please wait...Remaining time to test completion: " + (defaultTestTime - l).ToString() + " minutes...");
                    for (m = 0; m < 60; m++)
                    {
                        Thread.Sleep(1000);
                        Application.DoEvents();
                    }
                }

                // Freeze traces while collecting data
                VNA.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.On);
                Thread.Sleep(200);

                // Get current active channel sweep point
                long sweepPoint = VNA.GetSweepPoint(1);

                List<double[]> traceData = new List<double[]>();
                // Entries are added in trace order, so traceData[n] holds trace n + 1.
                for (traceNum = 1; traceNum <= channelNum * 2; traceNum++)
                {
                    ReportActivity("Setting Active trace to " + traceNum.ToString() + "...");
                    VNA.SetActiveTrace(1, traceNum);
                    ReportActivity("Reading trace data...");
                    string strTemp = "";
                    double[] valArray = VNA.GetTraceData(1, Convert.ToInt32(sweepPoint), ref strTemp);
                    traceData.Add(valArray);
                }

                ProgressBar = 85;

                // The positions are fixed: 0 analyzer, 1 trace list, 2 test point count.
                // Drift_Iterate and Drift_Terminate cast these entries by index.
                args.Add(VNA);
                args.Add(traceData);
                args.Add(testPoints);

                ret = ReturnCode.testExecuted;
            }
            catch (ThreadAbortException)
            {
                TurnOffVnaAndClose(ref VNA, 1);
                ret = ReturnCode.testNotExecuted;
            }
            catch (Exception ex)
            {
                TurnOffVnaAndClose(ref VNA, 1);
                ReportError(ex.Message);
                ret = ReturnCode.TestFailed;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)ret;
        }

        /// <summary>
        /// args must already hold the three entries Drift_Initialize added. The method returns
        /// testExecuted only when every checked point is inside its limits; otherwise it returns
        /// the enum's default value. On an exception it closes the analyzer session and returns
        /// TestFailed, and ProgressBar ends at 100 in every case.
        /// </summary>
        public int Drift_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode ret = ReturnCode.testNotExecuted;
            Rendalor_MS46000x VNA = (Rendalor_MS46000x)args[0];
            int testPoints = (int)args[2];
            List<double[]> traceData = (List<double[]>)args[1];

            try
            {
                ProgressBar = 5;
                DataRow specRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                string parameter = specRow["TestDescription"].ToString();
                string group = specRow["MeasurementDescription"].ToString();
                string measurement = specRow["Measurement"].ToString();
                string specUnits = specRow["SpecUnits"].ToString();

                DataTable datapoints = new DataTable();
                // A failed query and an empty table are both reported and rethrown, so both end as
                // TestFailed.
                if (!adapter.GetTestPoints(ref datapoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                if (datapoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                long sweepPoint = VNA.GetSweepPoint(1);
                double[] valArray = new double[sweepPoint];

                // The measurement name picks a trace by the layout set in Drift_Initialize.
                // Magnitude of the first parameter is index 0, its phase is 1, magnitude of the
                // second parameter is 2, and its phase is 3. Any other name throws
                // ArgumentException.
                switch (measurement)
                {
                    case "magS11":
                    case "magS33":
                        // get trace 1 data
                        valArray = traceData[0];
                        break;
                    case "phaseS11":
                    case "phaseS33":
                        // get trace 2 data
                        valArray = traceData[1];
                        break;
                    case "magS22":
                    case "magS44":
                        // get trace 3 data
                        valArray = traceData[2];
                        break;
                    case "phaseS22":
                    case "phaseS44":
                        // get trace 4 data
                        valArray = traceData[3];
                        break;
                    default:
                        throw new ArgumentException("Invalid measurement: " + measurement, "measurement");
                }

                // analyze data
                int dsPt = 0;
                int failures = 0;
                double largestDelta = 0.0;
                double largestDeltaFreq = 0.0;
                List<double> freqList = new List<double>();
                List<double> dataList = new List<double>();
                List<double> upperList = new List<double>();
                List<double> lowerList = new List<double>();
                double value = 0.0;
                double frequency = 0.0;

                // Rows are paired with trace values by position: the first row's limits apply to
                // valArray[0], and so on. Frequency is reported in MHz rounded to 6 places, and
                // the value is rounded to 3 places, so 0.12345 becomes 0.123.
                foreach (DataRow row in datapoints.Rows)
                {
                    // determine discrete frequency (used for plot and pass/fail determination)
                    decimal frequencyHzDec = 0;
                    decimal freqHz = GetFrequencyInHertz(ref frequencyHzDec, row, "Parameter1");

                    // determine upper and lower limit for discrete frequency
                    double upper = Convert.ToDouble(row["TestPointTestSpecUpperLimit"]);
                    double lower = Convert.ToDouble(row["TestPointTestSpecLowerLimit"]);

                    frequency = Math.Round((double)freqHz / 1000000.0, 6);
                    value = Math.Round(valArray[dsPt], 3);

                    // test pass/fail determination
                    if (value < lower || value > upper)
                    {
                        failures += 1;
                    }

                    // determine largest value change
                    if (Math.Abs(value) > Math.Abs(largestDelta))
                    {
                        largestDelta = value;
                        largestDeltaFreq = frequency;
                    }

                    // for graphing purposes
                    freqList.Add(frequency);
                    dataList.Add(value);
                    upperList.Add(upper);
                    lowerList.Add(lower);

                    dsPt += 1;
                    // Stops after testPoints rows, so any further datapoint rows are ignored.
                    if (dsPt > testPoints - 1) break;
                }

                // Report data to test executive
                ReportData(parameter + " (" + group + ")", freqList, dataList, upperList, lowerList);

                ReturnCode retVal;
                // Any single out-of-limit point is enough to leave the result at the enum's
                // default value instead of testExecuted.
                if (failures == 0)
                {
                    retVal = ReturnCode.testExecuted;
                }
                else
                {
                    retVal = default(ReturnCode);
                }

                // unfreeze traces
                VNA.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Off);
                Thread.Sleep(500);
                ProgressBar = 95;

                // Save last trace to text
                DataTable retTable = null;
                // Writes the same frequency, value and limit series that were passed to
                // ReportData.
                this.SaveTraceToText(measurementFileName, "Frequency (MHz)", freqList.ToArray(), specUnits, dataList.ToArray(), "Upper Limit", upperList.ToArray(), "Lower Limit", lowerList.ToArray());

                // Save results to database
                this.SaveResultsIntoDatabase(Convert.ToBoolean(retVal), largestDelta, largestDelta.ToString() + " " + specUnits, largestDeltaFreq, largestDeltaFreq.ToString() + " MHz", this.measurementFileName, ref retTable, false);

                ret = retVal;
            }
            catch (ThreadAbortException)
            {
                ret = ReturnCode.testNotExecuted;
                // On failure the analyzer is returned to continuous sweep and its session is
                // closed here.
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                ret = ReturnCode.TestFailed;
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)ret;
        }

        /// <summary>
        /// Re-enables the IF calibration that Drift_Initialize turned off. The finally block
        /// returns the analyzer to continuous sweep and closes the session even if that call
        /// throws.
        /// </summary>
        public int Drift_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode ret = ReturnCode.testNotExecuted;
            Rendalor_MS46000x VNA = (Rendalor_MS46000x)args[0];
            try
            {
                ReportActivity("Setting IF calibration state to ON...");
                VNA.SetIfCalState(InstrumentObject.State.ON);
                ProgressBar = 98;

                ret = ReturnCode.testExecuted;
            }
            catch (ThreadAbortException)
            {
                ret = ReturnCode.testNotExecuted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                ret = ReturnCode.TestFailed;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
                ProgressBar = 0;
            }

            return (int)ret;
        }

        /// <summary>
        /// Passes this object and its own method name, Drift_1Port, to MultipleMeasurements and
        /// returns that result.
        /// </summary>
        public int Drift_1Port()
        {
            object self = this;
            return MultipleMeasurements(ref self, MethodBase.GetCurrentMethod().Name);
        }
    }
}
