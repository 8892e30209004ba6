/*
 * Runs a one-port mechanical stability check on a vector network analyzer over three calls that
 * share the args list. Initialize opens the analyzer session and sets up two S11 traces, one log
 * magnitude and one phase. It then waits on temperature and a sweep, normalizes each trace against
 * a stored memory trace, and draws symmetric limit lines. It ends by storing the session and the
 * operator's Yes/No answer in args. Iterate uses those entries to hold the sweep, trigger one
 * sweep and keep the largest absolute reading, then saves, reports and records the result.
 * Terminate closes the session, and Drift hands itself and its name to MultipleMeasurements.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
//** Import Rendalor libraries
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.DatabaseLibrary;
//**\

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    internal partial class Verification : Common
    {
        /// <summary>
        /// Returns the ReturnCode as an int. On success it appends exactly two entries to args, the
        /// session and then bDone. On any exception it adds nothing and passes the session to
        /// ReturnVNAToContinuousSweepCloseDUTSession.
        /// </summary>
        public int MechanicalStability_1Port_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.Default;

            // Declared outside the try so both catch blocks can reach it; it is still null if the
            // failure happens before the session object is created.
            Rendalor_MS46000x dut = null;

            try
            {
                // Progress rises in fixed steps to 74 by the end of the limit setup, is then set
                // to 98, and is reset to 0 in finally on every path.
                ProgressBar = 1;

                //Retrieve test specifications from database...
                //!! MANDATORY
                System.Data.DataRow testSpecsData = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits," +
                    "Measurement," +  // name of the RF or the External Measurement > MAG,PHASE,ADMITTANCE,CAP,COND,IMPEDANCE,...etc.
                     "TestDescription," + //primary description of the test Test #xxx Input Port Insertion loss
                     "MeasurementDescription," + //description if composite test Test #xxx Return Loss
                     //can't put Test# or the test case would not load because of selection issue in application.
                     "GroupDescription," +
                     "Stimulas");

                // Without the row there is no Stimulas field to parse, so setup stops here and the
                // general catch returns Error.
                if (testSpecsData == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Stimulas is a positional comma list. This method reads indices 0 to 5 and 7 to
                // 12, and Iterate reads index 6. A list with fewer than 13 items throws
                // IndexOutOfRangeException, which the general catch turns into Error.
                String[] Parameter = Strings.Split(testSpecsData["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);

                //--------------------------------------------------
                int testPointCount = Convert.ToInt32(Parameter[0].Trim());

                //IFBW filter
                long IFBW = Convert.ToInt64(Parameter[1].Trim());

                //Gain Loss Trace definition
                float Gain_Loss_PerDiv1 = Convert.ToSingle(Parameter[2].Trim());

                //Phase Trace definition
                float Phase_PerDiv2 = Convert.ToSingle(Parameter[3].Trim());

                //ref easurement
                float RefLevel = Convert.ToSingle(Parameter[4].Trim());

                //ref graticule level
                int RefPosition = Convert.ToInt32(Parameter[5].Trim());

                //Temperature Guidline
                double TempGuidelineValue1 = Convert.ToDouble(Parameter[7].Trim());

                //Trace sweep time to wait
                int WaitTimeInSec = Convert.ToInt32(Parameter[8].Trim());
                ProgressBar = ProgressBar + 3;
                //--------------------------------------------------
                decimal testStartFreqHz = 0;
                // These two values are used below only as the half-width of the limit band,
                // sourcePower for trace 1 in dB and PortPower for trace 2 in degrees.
                double sourcePower = Convert.ToDouble(Parameter[9].Trim());
                double PortPower = Convert.ToDouble(Parameter[10].Trim());

                //show prompt...
                if (ShowTestPrompt(1, Microsoft.VisualBasic.MsgBoxStyle.OkCancel)
                    == Microsoft.VisualBasic.MsgBoxResult.Cancel)
                {
                    // Pressing Cancel at prompt 1 ends setup before any session is opened; the
                    // general catch reports the message and returns Error.
                    throw new OperationCanceledException("Failed to get Test prompt' from Database");
                }


                //open DUT session...
                dut = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)
                                devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                dut.OpenSession(20000, false, true, true);

                //update the port connection and number of ports in the case file before performing the preset 
                ulong Port1Select = Convert.ToUInt32(Parameter[11].Trim());
                // Both port selections are parsed with Convert.ToUInt32, so a negative or
                // non-numeric entry throws before the preset runs.
                ulong Port2Select = Convert.ToUInt32(Parameter[12].Trim());

                // The preset runs before any frequency or trace setup, so every setting below is
                // applied on top of the preset state.
                PerformPresetWithCond(dut, Port1Select, Port2Select);
                ProgressBar = ProgressBar + 5;

                System.Data.DataTable TestPoints = new System.Data.DataTable();
                // The test-point table filled here is what both the point count and the start/stop
                // frequencies are derived from next.
                GetSpecDataTable(adapter, ref TestPoints);

                // Reset before being passed by ref so the helper fills in the count. Hz values are
                // divided by 1,000,000 for the MHz arguments, so 1,500,000,000 Hz becomes 1500.
                testPointCount = 0;

                //get Testpoints for test/measurement
                decimal testStopFreqHz = GetTestPointsCountStartAndStopFrequency(dut,
                    TestPoints, ref testPointCount, ref testStartFreqHz);

                //set frequency range and discrete frequency list
                SetDUTDiscreteFrequencyListFilterLow(dut, testSpecsData, TestPoints,
                    testStartFreqHz / 1000000, testStopFreqHz / 1000000, 1, testPointCount,
                    "Parameter1");
                ProgressBar = ProgressBar + 5;

                ReportActivity("Reading Start Frequency...");
                // testStartFreqHz is replaced with the start frequency the instrument reports,
                // while testStopFreqHz keeps the helper's value; both bound the limit segments
                // below.
                testStartFreqHz = dut.GetStartFreq(1);
                ReportActivity("Reported Start Frequency is: " + (testStartFreqHz / 1000000) + " MHz...");

                SetDUTIFBW(dut, IFBW);

                //Set Trace count
                ReportActivity("Setting DUT Trace count to 2 ...");
                // The first argument is 1 in every analyzer call in this file.
                dut.SetTraceCount(1, 2);


                //Set Display Layout
                ReportActivity("Setting DUT Trace Display format to 2 rows and 1 column...");
                // The R2C1 value is converted to its integer and cast to the base-class enum, so
                // the two enums must share numeric values for the mapping to hold.
                dut.SetTraceDisplayLayout(1, (VectorNetworkAnalyzer_Base.DisplayLayout)
                Convert.ToInt32(Rendalor_MS46000x.DisplayLayout.R2C1));

                //Set Trace 1 response
                ReportActivity("Setting trace 1 response to S11...");
                // Both traces measure S11 and differ only in format. Iterate relies on trace 1
                // being magnitude and trace 2 being phase.
                dut.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S11);

                //Set Trace 1 Type (graph)
                ReportActivity("Setting Trace 1 display type to Log Magnitude...");
                dut.SetTraceFormat(1, 1, (VectorNetworkAnalyzer_Base.DisplayType)
                Convert.ToInt32(Rendalor_MS46000x.DisplayType.LogMag));

                //Set Trace 2 response
                ReportActivity("Setting trace 2 response to S11...");
                dut.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S11);

                //Set Trace 2 Type (graph)
                ReportActivity("Setting Trace 2 display type to Phase...");
                dut.SetTraceFormat(1, 2, (VectorNetworkAnalyzer_Base.DisplayType)
                Convert.ToInt32(Rendalor_MS46000x.DisplayType.Phase));
                ProgressBar = ProgressBar + 5;


                // RefLevel is shared by both traces, read as dB on trace 1 and as degrees on trace
                // 2; only the per-division scale differs.
                for (int trace = 1; trace <= 2; trace++)
                {
                    ReportActivity("Setting Active trace to " + trace + "...");
                    dut.SetActiveTrace(1, trace);

                    if (trace == 1)
                    {
                        ReportActivity("Setting DUT trace-1 magnitude Y scale to " +
                            Gain_Loss_PerDiv1.ToString(locale) + " dB per division...");
                        dut.SetTracePerDivScale(1, trace, Gain_Loss_PerDiv1);

                        ReportActivity("Setting DUT trace-1 magnitude reference level to " +
                           RefLevel.ToString(locale) + " dB...");
                        dut.SetTraceReferenceLevel(1, trace, RefLevel);

                    }
                    else
                    {
                        ReportActivity("Setting DUT trace-2 phase Y Scale to " +
                            Phase_PerDiv2.ToString(locale) + " deg per division...");
                        dut.SetTracePerDivScale(1, trace, Phase_PerDiv2);

                        ReportActivity("Setting DUT trace-2 phase reference level to " +
                            RefLevel.ToString(locale) + " deg...");
                        dut.SetTraceReferenceLevel(1, trace, RefLevel);
                    }

                    ReportActivity("Setting DUT reference position to graticule" +
                      RefPosition.ToString(locale) + "...");
                    // The same RefPosition is applied to both traces on each pass of the loop.
                    dut.SetTraceReferencePosition(1, trace, RefPosition);

                }
                ProgressBar = ProgressBar + 5;

                //Check DUT Temperature
                if (CheckDutTemperature(dut, TempGuidelineValue1, 70, 10) == false)
                {
                    // Reached when CheckDutTemperature, called with TempGuidelineValue1, 70 and
                    // 10, returns false; the general catch turns this into Error.
                    throw new OperationCanceledException("DUT Failed to reach correct temperature range");
                }
                ProgressBar = ProgressBar + 5;

                ReportActivity("Please wait " + WaitTimeInSec + " Seconds for full sweep to complete on both traces prior to first normalization...");
                // Blocks the thread for the configured seconds, converted to milliseconds; for
                // example, 30 becomes 30000 ms.
                System.Threading.Thread.Sleep(WaitTimeInSec * 1000);
                ProgressBar = ProgressBar + 5;

                // Each trace stores its current sweep to memory and then shows current divided by
                // memory. From here on the traces show drift from this baseline rather than
                // absolute S11.
                for (int trace = 1; trace <= 2; trace++)
                {
                    ReportActivity("Setting Active trace to " + trace + "...");
                    dut.SetActiveTrace(1, trace);

                    // One-second pause after changing the active trace before the memory store
                    // acts on it.
                    System.Threading.Thread.Sleep(1000);
                    ProgressBar = ProgressBar + 5;

                    ReportActivity("Storing current trace to memory...");
                    dut.StoreTraceToMemory(1);

                    ReportActivity("Setting trace Math operation to division...");
                    dut.SetTraceMemoryMathOperation(1,
                        (Rendalor_MS46000x.MathOperation)Convert.ToInt32(Rendalor_MS46000x.MathOperation.DIV));

                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    dut.SetTraceMemoryDisplayOperation(1,
                        (Rendalor_MS46000x.TraceMemDisplayOp)Convert.ToInt32(Rendalor_MS46000x.TraceMemDisplayOp.DMM));

                }

                ProgressBar = ProgressBar + 5;

                // Trace 1 uses sourcePower with dB. On trace 2 both switch to PortPower and
                // degrees, and stay switched because the loop ends there.
                double limitDelta = sourcePower;
                string strLimitDeltaUnits = " dB...";

                for (int trace = 1; trace <= 2; trace++)
                {
                    ReportActivity("Setting Active trace to " + trace + "...");
                    dut.SetActiveTrace(1, trace);

                    System.Threading.Thread.Sleep(1000);
                    ProgressBar = ProgressBar + 5;

                    ReportActivity("Clear current Limit segment...");
                    // Each trace's existing limit segments are cleared before the new upper and
                    // lower pair is added.
                    dut.ClearLimitsOnActiveTrace(1);

                    if (trace == 2)
                    {
                        limitDelta = PortPower;
                        strLimitDeltaUnits = " deg...";
                    }

                    ReportActivity("Add Segment Upper range: " + (testStartFreqHz / 1000000) +
                        " to " + (testStopFreqHz / 1000000) + " MHz...");
                    ReportActivity("Set Segment limits: " + limitDelta + " to " +
                             limitDelta + strLimitDeltaUnits);
                    // The band is flat over the whole start-to-stop range; a limitDelta of 0.5
                    // gives an upper line at +0.5 and a lower line at -0.5 at every frequency.
                    dut.AddLimitSegmentUpper(1, testStartFreqHz, testStopFreqHz, limitDelta, limitDelta);

                    ReportActivity("Add Segment Lower range: " + (testStartFreqHz / 1000000) + " to " +
                        (testStopFreqHz / 1000000) + " MHz...");
                    ReportActivity("Set Segment limits: " + -limitDelta + " to " +
                             -limitDelta + strLimitDeltaUnits);
                    dut.AddLimitSegmentLower(1, testStartFreqHz, testStopFreqHz, -limitDelta, -limitDelta);

                    ReportActivity("Turning On Limits Display Trace Number " + trace + "...");
                    dut.SetLimitDisplayState(1, (VectorNetworkAnalyzer_Base.State)Convert.ToInt32(VectorNetworkAnalyzer_Base.State.ON));

                    ReportActivity("Turning On Limits Test...");
                    dut.SetLimitTestState(1, (VectorNetworkAnalyzer_Base.State)Convert.ToInt32(VectorNetworkAnalyzer_Base.State.ON));
                }
                ProgressBar = ProgressBar + 15;

                // Prompt 2 offers Yes, No or Cancel. Cancel aborts, Yes sets bDone, and No leaves
                // it false, which makes Iterate record FAIL whatever the trace shows.
                Microsoft.VisualBasic.MsgBoxResult promptToMoveDUTResult = ShowTestPrompt(2,
                   Microsoft.VisualBasic.MsgBoxStyle.YesNoCancel);

                if (promptToMoveDUTResult == Microsoft.VisualBasic.MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Mechanical Stability Test...");
                }

                bool bDone = false;

                if (promptToMoveDUTResult == Microsoft.VisualBasic.MsgBoxResult.Yes)
                {
                    bDone = true;
                }
                ProgressBar = 98;

                // The order is fixed: Iterate and Terminate read the session from index 0 and the
                // flag from index 1.
                args.Add(dut);
                args.Add(bDone);

                returnCode = ReturnCode.PASS;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // A thread abort returns Default without reporting an error, but still releases
                // the analyzer.
                returnCode = ReturnCode.Default;
                ReturnVNAToContinuousSweepCloseDUTSession(ref dut, 1);
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                returnCode = ReturnCode.Error;
                ReturnVNAToContinuousSweepCloseDUTSession(ref dut, 1);
            }
            finally
            {
                // Runs on success and failure alike.
                ProgressBar = 0;
            }
            return (int)returnCode;
        }

        /// <summary>
        /// Needs the two entries Initialize added. The casts sit outside the try, so a short or
        /// mistyped args list throws to the caller instead of returning Error.
        /// </summary>
        public int MechanicalStability_1Port_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.Default;

            Rendalor_MS46000x dut = (Rendalor_MS46000x)args[0];
            bool bDone = (bool)args[1];

            try
            {
                ProgressBar = 5;

                //Retrieve test specifications from database...
                //!! MANDATORY
                System.Data.DataRow testSpecsData = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits," +
                    "Measurement," +  // name of the RF or the External Measurement > MAG,PHASE,ADMITTANCE,CAP,COND,IMPEDANCE,...etc.
                     "TestDescription," + //primary description of the test Test #xxx Input Port Insertion loss
                     "MeasurementDescription," + //description if composite test Test #xxx Return Loss
                     //can't put Test# or the test case would not load because of selection issue in application.
                     "Stimulas");

                if (testSpecsData == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Same positional split as Initialize, but only index 6 is read here.
                String[] Parameter = Strings.Split(testSpecsData["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);

                String strParameter = Convert.ToString(Parameter[6].Trim());

                // The comparison is on the upper-cased value, so "mag" or "Phase" pass; anything
                // else throws ArgumentException and returns Error.
                if (strParameter.ToUpper(locale) != "MAG" && strParameter.ToUpper(locale) != "PHASE")
                {
                    throw new System.ArgumentException("Incorrect setting in stimulus field for argument 6 expected either 'MAG' or 'PHASE', the value returned is: "
                        + strParameter);
                }

                ProgressBar = ProgressBar + 3;

                string TestDescription = testSpecsData["TestDescription"].ToString();
                string MeasurementDescription = testSpecsData["MeasurementDescription"].ToString();

                //Use Stimulus values for Trace Scales and positions found in Initialize()
                //Add actual (client requested) limits for Limitlines found in Initialize():
                //LowerLimit and UpperLimit
                double lowerLimitValue = Convert.ToDouble(testSpecsData["LowerLimit"]);
                // Only upperLimitValue takes part in the pass decision below; both values fill the
                // limit columns of the saved file and report.
                double upperLimitValue = Convert.ToDouble(testSpecsData["UpperLimit"]);

                System.Data.DataTable TestPoints = new System.Data.DataTable();

                // The error is reported here and again by the general catch, which reports the
                // exception message.
                if (!adapter.GetTestPoints(ref TestPoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new System.NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                // An empty table stops the run before any sweep is triggered.
                if (TestPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new System.NullReferenceException("No tests points available for test in database.");
                }
                ProgressBar = ProgressBar + 5;

                // The range read back from the instrument filters the database points, so only
                // frequencies actually swept are reported.
                decimal testStartFreqHz = dut.GetStartFreq(1);
                decimal testStopFreqHz = dut.GetStopFreq(1);

                System.Collections.Generic.List<double> testFreqsFromDBList = new System.Collections.Generic.List<double>();
                decimal tempFreq;
                decimal freqInHertz = 0;

                // Each row's Parameter1 is converted to Hz and kept only if it lies in the
                // inclusive start-stop range; it is stored in MHz, so 2,500,000,000 Hz becomes
                // 2500.
                foreach (System.Data.DataRow row in TestPoints.Rows)
                {
                    tempFreq = 0;
                    freqInHertz = GetFrequencyInHertz(ref tempFreq, row, "Parameter1");

                    if (freqInHertz >= testStartFreqHz && freqInHertz <= testStopFreqHz)
                        testFreqsFromDBList.Add(Convert.ToDouble(freqInHertz / 1000000));
                }

                // Index-aligned with testFreqsFromDBList and with the trace points read below.
                double[] MHzFreqsFromDB = testFreqsFromDBList.ToArray();

                ProgressBar = ProgressBar + 5;

                int traceNum = 1;

                string strParametersToMeas = "Magnitude";
                string strUnits = "(dB)";
                // MAG selects trace 1 in dB and PHASE selects trace 2 in degrees, matching how
                // Initialize built the traces.
                if (strParameter.ToUpper(locale).Contains("PHASE"))
                {
                    traceNum = 2;
                    strParametersToMeas = "Phase";
                    strUnits = "(deg)";
                }

                ReportActivity("Setting Active trace to " + traceNum + "...");
                dut.SetActiveTrace(1, traceNum);

                System.Threading.Thread.Sleep(1000);

                ReportActivity("Setting DUT to Hold mode...");
                // Hold mode means the data read below comes from the single sweep triggered in the
                // loop.
                dut.SetHoldFunction(1, (VectorNetworkAnalyzer_Base.HoldMode)
                    Convert.ToInt32(VectorNetworkAnalyzer_Base.HoldMode.Hold));

                double traceCheckedVal = 0; // Highest Trace Value
                double traceCheckedFreq = 0; // Stimulus Freq of highest value
                ProgressBar = ProgressBar + 5;

                System.Collections.Generic.List<double> upperLimitlineValues = new System.Collections.Generic.List<double>();
                System.Collections.Generic.List<double> lowerLimitlineValues = new System.Collections.Generic.List<double>();

                // Sized to the number of kept frequencies and zero-filled. It stays all zeros if
                // no reading has a nonzero absolute value, and then traceCheckedVal also stays 0.
                double[] ReadTraceReturn = new double[testFreqsFromDBList.Count];

                // The loop runs only for iter 0, so the limit lists get exactly one entry per
                // point.
                for (int iter = 0; iter < 1; iter++)
                {
                    ReportActivity("Triggering Sweep..");
                    dut.TriggerSweep();

                    System.Threading.Thread.Sleep(500);

                    ReportActivity("Retrieving trace data ...");

                    string command = "";

                    // The loop below indexes this array up to the kept point count; a shorter
                    // array throws IndexOutOfRangeException and returns Error.
                    double[] ReadTrace1 = dut.GetTraceData(1,
                        testFreqsFromDBList.Count, ref command);
                    bool traceUpdated = false;

                    for (int pointIndex = 0; pointIndex < testFreqsFromDBList.Count; ++pointIndex)
                    {
                        // Rounded to three decimals before comparing, so 0.12345 is treated as
                        // 0.123.
                        ReadTrace1[pointIndex] = Math.Round(ReadTrace1[pointIndex], 3);

                        // Keeps the reading with the largest absolute value, sign included. Ties
                        // keep the earlier point, so readings of -0.3, 0.2 and 0.3 keep -0.3 at
                        // the first frequency.
                        if (Math.Abs(ReadTrace1[pointIndex]) > Math.Abs(traceCheckedVal))
                        {
                            traceCheckedVal = ReadTrace1[pointIndex];
                            traceCheckedFreq = MHzFreqsFromDB[pointIndex];
                            traceUpdated = true;
                        }

                        if (iter == 0)
                        {
                            upperLimitlineValues.Add(upperLimitValue);
                            lowerLimitlineValues.Add(lowerLimitValue);
                        }

                    }

                    if (traceUpdated)
                    {
                        // The whole rounded trace is copied, not just the peak point.
                        Array.Copy(ReadTrace1, ReadTraceReturn, testFreqsFromDBList.Count);
                    }
                }

                ProgressBar = ProgressBar + 15;

                //!<summary>
                //!Save trace data to *.txt file and generate TestTelemetryDLL data file
                //!</summary>
                SaveTraceToText(measurementFileName, "Frequency (MHz)", //X Axis
                    testFreqsFromDBList.ToArray(), strParametersToMeas + " " + strUnits, //Y Axis
                    ReadTraceReturn,
                    "Upper Limit", upperLimitlineValues.ToArray(), "Lower Limit", lowerLimitlineValues.ToArray()); //Limit array args --optional

                // Reports the same frequencies, trace values and limit lines that were written to
                // the text file.
                ReportData(TestDescription + " (" + MeasurementDescription + ")", MHzFreqsFromDB, ReadTraceReturn, upperLimitlineValues.ToArray(), lowerLimitlineValues.ToArray(),
                    "", "");


                System.Threading.Thread.Sleep(2000);

                ReturnCode tempReturnCode = ReturnCode.FAIL;
                // PASS needs both the absolute peak within upperLimitValue and a Yes at prompt 2.
                // With an upper limit of 0.5, a peak of -0.4 passes if bDone is true and fails if
                // it is false.
                if (Math.Abs(traceCheckedVal) <= upperLimitValue && bDone)
                {
                    tempReturnCode = ReturnCode.PASS;
                }

                ProgressBar = 95;
                System.Data.DataTable SaveVerTestResults = null;

                SaveResultsIntoDatabase(Convert.ToBoolean(tempReturnCode), traceCheckedVal, traceCheckedVal + " " + strUnits,
                    traceCheckedFreq, traceCheckedFreq + " MHz", measurementFileName, ref
                    SaveVerTestResults, false);
                returnCode = tempReturnCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Only the local variable is passed by ref, so args[0] still holds the session
                // object after this call.
                ReturnVNAToContinuousSweepCloseDUTSession(ref dut, 1);
                returnCode = ReturnCode.Default;
            }
            catch (Exception e)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref dut, 1);
                ReportError(e.Message);
                returnCode = ReturnCode.Error;
            }
            finally
            {
                // Progress is set to 100 on every exit path, including errors.
                ProgressBar = 100;
            }

            return (int)returnCode;
        }

        /// <summary>
        /// Reads the session from args[0] outside the try, so that entry must be present.
        /// </summary>
        public int MechanicalStability_1Port_Terminate(int iteration, ref
            System.Collections.Generic.List<object> args)
        {
            ReturnCode returnCode = ReturnCode.Default;

            Rendalor_MS46000x dut = (Rendalor_MS46000x)(args[0]);

            try
            {
                ProgressBar = 98;

                // The try only sets progress and PASS; the session is released in finally whatever
                // the outcome.
                returnCode = ReturnCode.PASS;
            }
            catch (System.Threading.ThreadAbortException)
            {
                returnCode = ReturnCode.Default;
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                returnCode = ReturnCode.Error;
            }
            finally
            {
                // Runs after both catch blocks as well, so the analyzer is released on every path
                // that reaches the try.
                ReturnVNAToContinuousSweepCloseDUTSession(ref dut, 1);
                ProgressBar = 0;
            }

            return (int)returnCode;
        }

        /// <summary>
        /// GetCurrentMethod().Name yields "Drift", so renaming this method changes the name
        /// MultipleMeasurements receives.
        /// </summary>
        public int Drift()
        {
            // A ref argument needs a variable, so this is copied into a local object first.
            object tempRef = this;
            return MultipleMeasurements(ref tempRef, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }
    }
}
