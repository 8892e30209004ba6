/*
 * Runs two instrument test sequences against a vector network analyzer: a one-port drift test
 * split into initialize, iterate and terminate stages, and the setup stage of a cable stability
 * test. Drift_1Port_Initialize reads a comma-separated stimulus string from the spec row and
 * configures two S11 traces, one log magnitude and one phase. It normalizes them against memory,
 * waits through a warm-up period and a test period, then reads both traces from one triggered
 * sweep. It appends the traces, start frequency and stop frequency to args, and
 * Drift_1Port_Iterate reads them back by position, checks each in-range test point against its
 * limits, and reports and saves the result. CableStability hands itself and its own method name to
 * MultipleMeasurements. CableStability_Initialize configures S12/S21 magnitude and phase traces,
 * normalizes them, applies limit lines and walks the operator through prompts before leaving the
 * open analyzer object in args.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Microsoft.VisualBasic;

//Required NameSpaces
using Rendalor.Instrument.VectorNetworkAnalyzer;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    internal partial class Verification : Common
    {
        #region Public Functions

        #region Drift Methods

        #region Drift Tests

        #region Drift_1Port Tests

        #region Drift_1Port_Verification
        /// <summary>
        /// Drift_1Port Verification using Initialize--Iterate--Terminate Mechanism
        /// </summary>
        /// <param name="iteration">Iteration Count</param>
        /// <param name="args">args</param>
        /// <returns>Return code</returns>
        public int Drift_1Port_Initialize(int iteration, ref List<Object> args)
        {
            // Return Flag
            ReturnCode returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            // Declared outside the try so the finally block can reach it on every path; it stays
            // null if a failure happens before the analyzer object is constructed.
            Rendalor_MS46000x vna = null;
            try
            {
                // Progress starts at 1 and grows in fixed steps through the method; the finally
                // block resets it to 0 whatever the outcome.
                this.ProgressBar = 1;

                #region Fetch Test Parameters from Database

                // Fetch Test Specification parameters
                DataRow SpecRow = GetSpecsRow("SParameter,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");

                // Validate ResultSet
                if (SpecRow == null)
                {
                    // A missing spec row aborts before any instrument is touched; the generic
                    // catch reports the message and returns COMMAND_ERROR.
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // The stimulus field is read by position, and indexes 0 to 13 are used here, so a
                // shorter list throws IndexOutOfRangeException into the generic catch. Convert
                // parses with the current culture, so decimal separators in the field must match
                // the machine's culture.
                string[] Stim = SpecRow["Stimulas"].ToString().Split(new[] { ',' });

                // VNA Settings
                int testPointCount = Convert.ToInt32(Stim[0].Trim());   // Specify Number of Sweeps to Include in Averaging
                // Parsed as long and handed to SetDUTIFBW once the preset is done.
                long ifBandwidth = Convert.ToInt64(Stim[1].Trim());             // IFBandwidth DUT Measurement Setting
                // A value that truncates to -999 means the port power is left at its default; see
                // the branch below.
                double port1Power = Convert.ToDouble(Stim[2].Trim());             // Port 1 power level for system
                float magPerDiv = Convert.ToSingle(Stim[3].Trim());               // Y per division scale for magnitude
                float phasePerDiv = Convert.ToSingle(Stim[4].Trim());               // Y per division scale for phase
                float phaseRefLvl = Convert.ToSingle(Stim[5].Trim());               // reference level
                int refPos = Convert.ToInt32(Stim[6].Trim());                     // Reference line position
                // Tolerance handed to CheckDutTemperature before any timed waits begin.
                double convTolerance = Convert.ToDouble(Stim[8].Trim());          // Convector Temp Tolerance
                // Seconds; multiplied by 1000 for Thread.Sleep, so 30 gives a 30000 ms wait before
                // the first normalization.
                int refSweepTimeInSec = Convert.ToInt32(Stim[9].Trim());             // Set Time for DUT First Sweep before Change in Condition
                // Minutes; each minute becomes sixty one-second sleeps in the warm-up loop.
                double warmUpTimeInMins = Convert.ToDouble(Stim[10].Trim());       // Set Time for DUT Sweep after Change in Condition
                // Minutes of the second wait, which runs after the second normalization and before
                // the final sweep.
                double testTimeInMins = Convert.ToDouble(Stim[11].Trim());         // Set Time for DUT Sweep after Change in Condition

                this.ProgressBar += 3;

                #endregion

                // Prompt 1 is shown before any session opens; Cancel ends the test through the
                // generic catch as COMMAND_ERROR, with the finally block receiving a null vna.
                if (this.ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Failed to get 'Test Prompt' from Database");
                }

                #region Initialize and Configure DUT

                // Create VNA Object
                vna = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)this.devInfo.InterfaceType, this.devInfo.InterfaceAddress);

                // Open Session for VNA pass the first parameter (Connection ID only if you require specific connection types)
                ReportActivity("Opening DUT session...");
                // From here on, any exception still reaches the finally block with this same vna
                // reference.
                vna.OpenSession(20000, false);

                // Parsed with Convert.ToUInt32 and widened to ulong, so text outside the uint
                // range throws OverflowException. These values are read only after the session
                // opens because they feed the preset call.
                ulong DutNVRam = Convert.ToUInt32(Stim[12].Trim());               // DUT NVRAM to use for this test (Set to 0 if no change is to be made)
                ulong ProgRam = Convert.ToUInt32(Stim[13].Trim());                // DUT Program to run for this test (Set to 0 if no change is to be made)

                // The preset is issued before the IF bandwidth, power and frequency settings, so
                // those settings are applied after it.
                PerformPresetWithCond(vna, DutNVRam, ProgRam);
                this.ProgressBar += 3;

                // Configure Vna IFBandwidth setting
                SetDUTIFBW(vna, ifBandwidth);
                
                // Configure Vna Port1 Power setting
                if ((int)port1Power != -999)
                {
                    // Reached when the truncated power is not -999. For example, -10.0 sets -10
                    // dBm, while -999.5 truncates to -999 and takes the default branch.
                    ReportActivity("Setting DUT Port1 Power to " + port1Power + " dBm...");
                    vna.SetPortPower(1, 1, port1Power);
                }
                else
                {
                    ReportActivity("DUT will be run at default port power setting...");
                }

                // Filled with the spec's test-point table through the shared adapter; the same
                // table drives both the point count and the frequency list.
                DataTable dt = new DataTable();
                GetSpecDataTable(adapter, ref dt);
                // The count parsed from stimulus index 0 is reset here and refilled by
                // GetTestPointsCountStartAndStopFrequency, which also sets startFreq by ref and
                // returns the stop frequency.
                testPointCount = 0;
                decimal startFreq = 0;
                // Start and stop are in Hz. They are divided by 1000000 for the next call, and
                // Drift_1Port_Iterate compares them with test-point frequencies in Hz.
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(vna, dt, ref testPointCount, ref startFreq);
                // Dividing by 1000000 turns Hz into MHz, so 1500000000 becomes 1500. "Parameter1"
                // is the same key that Drift_1Port_Iterate passes to GetFrequencyInHertz when
                // reading test points.
                SetDUTDiscreteFrequencyListFilterLow(vna, SpecRow, dt, startFreq / 1000000, stopFreq / 1000000, 1, testPointCount, "Parameter1");
                
                #region Configure Magnitude and Phase Traces Setting
                this.ProgressBar += 5;

                ReportActivity("Setting DUT Trace count to 2 ...");
                // Two traces on channel 1, both measuring S11. Trace 1 is log magnitude and trace
                // 2 is phase, so Iterate can choose either one by index from the same measurement.
                vna.SetTraceCount(1, 2);

                ReportActivity("Setting DUT Trace Display format to 2 rows and 1 column...");
                vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                ReportActivity("Setting trace 1 response to S11...");
                vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S11);

                ReportActivity("Setting Trace 1 display type to Log Magnitude...");
                vna.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LogarithmicMagInDb);

                ReportActivity("Setting trace 2 response to S11...");
                vna.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S11);

                ReportActivity("Setting Trace 2 display type to Phase...");
                vna.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.PhaseInDegree);


                // Each trace is made active before its scale is set. Index 1 takes the magnitude
                // scale and index 2 takes the phase scale.
                for (int traceIndex = 1; traceIndex <= 2; traceIndex++)
                {
                    ReportActivity("Setting Active trace to " + traceIndex + "...");
                    vna.SetActiveTrace(1, traceIndex);

                    if (traceIndex == 1)
                    {
                        ReportActivity("Setting DUT trace-1 magnitude Y scale to " + magPerDiv.ToString(this.locale) + " dB per division...");
                        vna.SetTracePerDivScale(1, traceIndex, magPerDiv);

                        // Both branches use phaseRefLvl (stimulus index 5), so the magnitude trace
                        // and the phase trace share a single reference level value.
                        ReportActivity("Setting DUT trace-1 magnitude reference level to " + phaseRefLvl.ToString(this.locale) + " dB...");
                        vna.SetTraceReferenceLevel(1, traceIndex, phaseRefLvl);
                    }
                    else
                    {
                        ReportActivity("Setting DUT trace-2 phase Y Scale to " + phasePerDiv.ToString(this.locale) + " deg per division...");
                        vna.SetTracePerDivScale(1, traceIndex, phasePerDiv);

                        ReportActivity("Setting DUT trace-2 phase reference level to " + phaseRefLvl.ToString(this.locale) + " deg...");
                        vna.SetTraceReferenceLevel(1, traceIndex, phaseRefLvl);
                    }

                    // The same graticule position is applied to both traces.
                    ReportActivity("Setting DUT reference position to graticule" + refPos.ToString(this.locale) + "...");
                    vna.SetTraceReferencePosition(1, traceIndex, refPos);
                }
                #endregion
                #endregion

                // A false result aborts before any waiting or normalization starts, and the
                // finally block still receives the open session.
                if (!CheckDutTemperature(vna, convTolerance, 70d, 10))
                {
                    throw new OperationCanceledException("DUT Failed to reach correct temperature range");
                }

                ReportActivity("Please wait " + refSweepTimeInSec +
                    " Seconds for full sweep to complete on both traces prior to first normalization...");
                // Thread.Sleep blocks without pumping UI messages, unlike the minute loops below,
                // which call DoEvents every second.
                System.Threading.Thread.Sleep(refSweepTimeInSec * 1000);

                #region Normalize the traces
                //Normalize the traces
                for (int iTrace = 1; iTrace <= 2; iTrace++)
                {
                    // The trace must be active before it is stored, because the store, math and
                    // display calls below take only the channel number.
                    ReportActivity("Setting Active trace to " + iTrace + "...");
                    vna.SetActiveTrace(1, iTrace);

                    // A one-second pause between activating the trace and storing it to memory.
                    System.Threading.Thread.Sleep(1000);
                    ReportActivity("Storing current trace to memory...");
                    vna.StoreTraceToMemory(1);

                    ReportActivity("Setting trace Math operation to division...");
                    vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    // After this call the trace shows data divided by memory, so later readings
                    // show change relative to the moment of the store.
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                }

                this.ProgressBar += 5;
                #endregion

                #region Enter Warm-Up Period

                ReportActivity("Begin initial conditioning prior to test...");

                // Stays empty unless engineering mode asks for a value.
                string UserInputTimer = string.Empty;
                string warmUpInputTimer;

                // Allow User to enter a value within the Engineering Settings
                if (IsEngineeringMode)
                {
                    warmUpInputTimer = Microsoft.VisualBasic.Interaction.InputBox("Enter DUT warm up time (in Minutes). Note: Default value is " + warmUpTimeInMins + " minutes",
                                                                                "WarmUpTime",
                                                                                System.Convert.ToString(warmUpTimeInMins), -1, -1);

                    UserInputTimer = Microsoft.VisualBasic.Interaction.InputBox("Enter DUT test time (in Minutes). Note: Default value is " + testTimeInMins + " minutes",
                                                                                "TestTime",
                                                                                System.Convert.ToString(testTimeInMins), -1, -1);

                    // Rounded to whole minutes. Math.Round uses banker's rounding, so 2.6 becomes
                    // 3 and 2.5 becomes 2.
                    warmUpTimeInMins = System.Convert.ToInt32(Math.Round(Convert.ToDouble(warmUpInputTimer), 0));
                    testTimeInMins = System.Convert.ToInt32(Math.Round(Convert.ToDouble(UserInputTimer), 0));
                }

                // WarmUp Time
                for (int i = 0; i < warmUpTimeInMins; i++)
                {
                    // The loop compares an int against a double, so a fractional time from the
                    // spec such as 2.5 runs three full minutes (i = 0, 1, 2), and zero or a
                    // negative value skips the wait. The displayed count includes the current
                    // minute: 3, 2, 1.
                    ReportActivity("Please wait...Remaining time before beginning test: " + (warmUpTimeInMins - i) + " minutes...");
                    for (int j = 0; j < 60; j++)
                    {
                        // DELAY ONE SECOND.
                        System.Threading.Thread.Sleep(1000);
                        // DoEvents after each second keeps the window's message loop running
                        // during the long wait.
                        Application.DoEvents();
                    }
                }
                this.ProgressBar += 10;

                //// Now that the data set is complete, do another normalization
                for (int iTrace = 1; iTrace <= 2; iTrace++)
                {
                    // Storing memory again after the warm-up makes the test period measure drift
                    // relative to the warmed-up state, not the cold one.
                    ReportActivity("Setting Active trace to " + iTrace + "...");
                    vna.SetActiveTrace(1, iTrace);

                    System.Threading.Thread.Sleep(1000);
                    ReportActivity("Storing current trace to memory...");
                    vna.StoreTraceToMemory(1);

                    ReportActivity("Setting trace Math operation to division...");
                    vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                }

                // Test Time
                for (int i = 0; i < testTimeInMins; i++)
                {
                    // Same one-minute loop as the warm-up: a fractional count runs up to the next
                    // whole minute.
                    ReportActivity("Please wait...Remaining time to test completion: " + (testTimeInMins - i) + " minutes...");
                    for (int j = 0; j < 60; j++)
                    {
                        // DELAY ONE SECOND.
                        System.Threading.Thread.Sleep(1000);
                        Application.DoEvents();
                    }

                }

                this.ProgressBar += 30;
                #endregion

                #region Data Collection

                ReportActivity("Set DUT to sweep hold state...");
                // Hold is set before the single triggered sweep, so the data read below comes from
                // that sweep.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                System.Threading.Thread.Sleep(200);

                ReportActivity("Trigger new single sweep please wait for full sweep to complete...");
                vna.TriggerSweep();
                // A fixed 500 ms wait follows the trigger; no sweep-complete check is made before
                // reading.
                System.Threading.Thread.Sleep(500);

                // The point count from channel 1 sizes each GetTraceData request.
                long numPoints = vna.GetSweepPoint(1); // Get the number of points
                List<double[]> trace = new List<double[]>();

                // Filled by ref on each read and overwritten by the next one; only the data arrays
                // are kept.
                string xtraInfo = "";
                for (int traceNum = 1; traceNum <= 2; traceNum++)
                {
                    ReportActivity("Setting Active trace to " + traceNum + " and acquiring trace data...");
                    vna.SetActiveTrace(1, traceNum);
                    System.Threading.Thread.Sleep(200);

                    // trace[0] holds trace 1 (magnitude) and trace[1] holds trace 2 (phase);
                    // Drift_1Port_Iterate relies on this order.
                    double[] dataset = vna.GetTraceData(1, Convert.ToInt32(numPoints), ref xtraInfo);
                    trace.Add(dataset);
                }

                this.ProgressBar = 85;

                // Iterate reads args[0] as List<double[]> and args[1] and args[2] as boxed
                // decimals in Hz. This only lines up if args arrives empty, and the order and
                // types must stay in step with the casts there.
                args.Add(trace);
                args.Add(startFreq);
                args.Add(stopFreq);
                // Success is set only after all three items are in args.
                returnFlag = ReturnCode.CONTINUE_WITH_SUCCESS;
                #endregion

                #region Exception Handling

            }
            catch (System.Threading.ThreadAbortException)
            {
                // An aborted thread yields TERMINATE_WITH_ERROR with no error report.
                returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            }
            catch (Exception ex)
            {
                this.ReportError(ex.Message);
                // Any other exception, including the cancellations and validation failures thrown
                // above, is reported and mapped to COMMAND_ERROR.
                returnFlag = ReturnCode.COMMAND_ERROR;
            }
            #endregion

            #region Clean Up

            finally
            {
                // Runs on success, error and abort alike, so the session is always handed to
                // ReturnVNAToContinuousSweepCloseDUTSession; vna may still be null here.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                this.ProgressBar = 0;
            }
            #endregion

            // The ReturnCode is returned as its underlying int.
            return ((int)returnFlag);

        }

        #endregion

        #region Iterate Method
        /// <summary>
        /// Iterate Function, run on each iteration of the test
        /// </summary>
        /// <param name="iteration">Iteration Count</param>
        /// <param name="args">args</param>
        /// <returns>DUT_1Port_Iterate status</returns>
        public int Drift_1Port_Iterate(int iteration, ref List<Object> args)
        {
            // Return Flag
            ReturnCode returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            // These casts run before the try, so a missing or wrongly typed entry throws out of
            // the method instead of becoming COMMAND_ERROR.
            List<double[]> dataset = (List<double[]>)args[0];
            // Unboxing requires an exact match, so the stored object must be a decimal, as
            // Initialize adds it.
            decimal startFreq = (decimal)args[1];
            decimal stopFreq = (decimal)args[2];

            try
            {
                #region Return Test Results
                // Progress runs 5, then 95, then 100 in the finally block.
                this.ProgressBar = 5;

                #region Fetch Test Parameters from Database

                // Fetch Test Specification parameters
                DataRow SpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas");

                // Validate ResultSet
                if (SpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string testName = SpecRow["TestDescription"].ToString();
                string measurementName = SpecRow["MeasurementDescription"].ToString();
                // The unit string is used as the data column header in the text file and is
                // appended to the saved result texts.
                string unit = SpecRow["SpecUnits"].ToString();
                #endregion

                System.Data.DataTable dt = new DataTable();
                // This is the same stimulus list Initialize parses. Index 7 is skipped there and
                // read only here.
                string[] Stim = SpecRow["Stimulas"].ToString().Split(new[] { ',' });
                string Param = Convert.ToString(Stim[7].Trim());
                // Case-insensitive through ToUpper with the locale. Any value other than MAG or
                // PHASE throws ArgumentException, which ends up as COMMAND_ERROR.
                if (Param.ToUpper(locale) != "MAG" && Param.ToUpper(locale) != "PHASE")
                {
                    throw new System.ArgumentException("Incorrect setting in stimulus field for argument 7 expected either 'MAG' or 'PHASE', the value returned is: " + Param);
                }
                // Test points are fetched again by testID. A false return is reported and then
                // thrown, so the catch reports the message a second time.
                if (!adapter.GetTestPoints(ref dt, this.testID))
                {
                    this.ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                // An empty point table counts as an error rather than an automatic pass.
                if (dt.Rows.Count == 0)
                {
                    this.ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                // The newly allocated array is replaced at once by a reference to one of the
                // stored traces.
                double[] trace = new double[dataset[0].Length];
                // MAG selects dataset[0] (log magnitude trace) and PHASE selects dataset[1] (phase
                // trace).
                if (Param.ToUpper(locale).Contains("MAG"))
                {
                    trace = dataset[0];
                }
                else
                {
                    trace = dataset[1];
                }
                // Index into the trace that advances only for rows inside the start-stop range.
                // In-range rows are matched to trace points by order, so the table order must
                // follow the frequency list sent to the analyzer.
                int xAxis = 0;
                int failCounter = 0;
                decimal loadFreq;
                // Tracks the value with the largest magnitude, starting at 0. If no row is in
                // range, or every value is 0, both stay 0.
                double actualData = 0;
                double actualFreq = 0;
                List<double> Frequency = new List<double>();
                List<double> Strace = new List<double>();
                List<double> upperLimit = new List<double>();
                List<double> lowerLimit = new List<double>();
                double dUpperLimit;
                double dLowerLimit;
                double flout = 0;
                double floattrace = 0;
                foreach (DataRow testPointRow in dt.Rows)
                {

                    decimal reqFreq = 0;


                    // reqFreq is passed by ref. The returned value is in Hz, like startFreq and
                    // stopFreq.
                    loadFreq = (GetFrequencyInHertz(ref reqFreq, testPointRow, "Parameter1"));



                    // Both bounds are inclusive; rows outside them are skipped without advancing
                    // xAxis.
                    if (loadFreq >= startFreq && loadFreq <= stopFreq)
                    {
                        dUpperLimit = Convert.ToDouble(testPointRow["TestPointTestSpecUpperLimit"]);
                        dLowerLimit = Convert.ToDouble(testPointRow["TestPointTestSpecLowerLimit"]);

                        // Hz to MHz rounded to six decimals, so 1234567890 Hz becomes 1234.56789.
                        flout = Math.Round((double)loadFreq / 1000000, 6);
                        // The value is rounded to three decimals before the limit check, so 0.0504
                        // becomes 0.05 and is tested as 0.05.
                        floattrace = Math.Round(trace[xAxis], 3);
                        // A value equal to either limit passes; each point outside the limits adds
                        // one failure.
                        if ((floattrace < dLowerLimit) || (floattrace > dUpperLimit))
                        {
                            failCounter++;
                        }
                        // The comparison is on magnitude but the sign is kept: -0.3 replaces 0.2.
                        // On a tie the earlier point stays.
                        if (Math.Abs(floattrace) > Math.Abs(actualData))
                        {
                            actualData = floattrace;
                            actualFreq = flout;
                        }
                        // The four lists grow together, one entry per in-range point, so they
                        // always have equal lengths.
                        Frequency.Add(flout);
                        Strace.Add(floattrace);
                        upperLimit.Add(dUpperLimit);
                        lowerLimit.Add(dLowerLimit);
                        xAxis++;
                    }
                }
                // One call reports the whole curve with its limits, labelled by test and
                // measurement description.
                ReportData(testName + " (" + measurementName + ")", Frequency, Strace, upperLimit, lowerLimit, "", "");

                System.Threading.Thread.Sleep(2000);
                #region Set Test Result

                ReturnCode val;
                // No failures continues the run; any failure returns TERMINATE_WITH_SUCCESS
                // instead.
                if (failCounter == 0)
                {
                    val = ReturnCode.CONTINUE_WITH_SUCCESS;
                }
                else
                {
                    val = ReturnCode.TERMINATE_WITH_SUCCESS;
                }

                this.ProgressBar = 95;

                DataTable limitTable = null;
                // Writes frequency in MHz, the selected trace and both limit columns to
                // measurementFileName.
                this.SaveTraceToText(this.measurementFileName, "Frequency (MHz)", Frequency.ToArray(), unit, Strace.ToArray(), "Upper Limit", upperLimit.ToArray(), "Lower Limit", lowerLimit.ToArray());
                // Saves the worst value and its frequency with text forms; for example, -0.312
                // with unit dB becomes "-0.312 dB", and 1234.5 becomes "1234.5 MHz".
                SaveResultsIntoDatabase(Convert.ToBoolean(val), actualData, actualData + " " + unit, actualFreq, actualFreq + " MHz", measurementFileName, ref limitTable, false);


                #endregion

                returnFlag = val;
                #endregion

                #region Exception Handling
            }
            catch (System.Threading.ThreadAbortException)
            {
                returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            }
            catch (Exception ex)
            {
                this.ReportError(ex.Message);
                returnFlag = ReturnCode.COMMAND_ERROR;
            }

            #endregion

            #region Clean Up

            finally
            {
                // Progress ends at 100 whatever the outcome, unlike Initialize, which resets to 0.
                this.ProgressBar = 100;
            }
            #endregion

            return ((int)returnFlag);

        }

        #endregion

        #region Terminate Method
        /// <summary>
        /// Terminate Function, called once at end of all iterations
        /// </summary>
        /// <param name="iteration">Iteration Count</param>
        /// <param name="args">args</param>
        /// <returns>DUT_1Port_Terminate Status</returns>
        public int Drift_1Port_Terminate(int iteration, ref List<Object> args)
        {
            // Return Flag
            ReturnCode returnFlag = ReturnCode.TERMINATE_WITH_ERROR;

            try
            {
                #region Return Test Results


                // No cleanup or results are produced here; with nothing in the try that can fail,
                // the method returns CONTINUE_WITH_SUCCESS.
                returnFlag = ReturnCode.CONTINUE_WITH_SUCCESS;


                #endregion

                #region Exception Handling
            }
            catch (System.Threading.ThreadAbortException)
            {
                returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            }
            catch (Exception ex)
            {
                this.ReportError(ex.Message);
                returnFlag = ReturnCode.COMMAND_ERROR;
            }
            #endregion

            #region Clean Up

            finally
            {
                // Progress is reset to 0 at the end of the run.
                this.ProgressBar = 0;
            }
            #endregion

            return ((int)returnFlag);

        }

        #endregion

        #endregion  //-- end - Drift_1Port Tests

        #endregion //-- end - Drift Tests

        #endregion  // -- end - Drift Methods

        #region Cable Stability Methods

        #region Cable Stability
        /// <summary>
        /// Automation For Cable Stability
        /// </summary>
        /// <returns>Return code</returns>
        public int CableStability()
        {
            // The instance is boxed into an object so it can be passed by ref.
            System.Object Obj = this;
            // Reflection supplies the string "CableStability", so renaming this method changes the
            // name handed to MultipleMeasurements.
            return base.MultipleMeasurements(ref Obj, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }
        #endregion

        #region Cable Stability Iteration1
        /// <summary>
        /// Automation For Cable Stability Iteration 1
        /// </summary>
        /// <param name="iteration">Iteration Count</param>
        /// <param name="args">args</param>
        /// <returns>Return code</returns>
        public int CableStability_Initialize(int iteration, ref List<Object> args)
        {
            // Return Flag
            ReturnCode returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            // Declared outside the try so both catch blocks can close it; on success it is not
            // closed here.
            Rendalor_MS46000x vna = null;
            try
            {
                this.ProgressBar = 1;

                // Fetch Test Specification parameters
                DataRow SpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
                // Validate ResultSet
                if (SpecRow == null)
                {
                    // Aborts before any prompt or instrument work.
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Uses stimulus indexes 0 to 10; indexes 7 to 10 are each further split on ':'
                // into limit-line segment lists.
                string[] Stim = SpecRow["Stimulas"].ToString().Split(new[] { ',' });

                // VNA Settings
                int testPointCount = Convert.ToInt32(Stim[0].Trim());   // Specify Number of Sweeps to Include in Averaging
                // Per-division scale for traces 1 and 2; traces 3 and above take phase_PerDiv
                // instead.
                float mag_PerDiv = Convert.ToSingle(Stim[1].Trim());   // Y per division scale for mag and phase
                // This one reference level is applied to every trace, magnitude and phase alike.
                float mag_RefLvl = Convert.ToSingle(Stim[2].Trim());      // Reference level for phase traces
                int refPos = Convert.ToInt32(Stim[3].Trim());            // Reference line position
                // Cast to int and then to the IFBandwidth enum, so 1000.7 becomes 1000. C# allows
                // an int that matches no enum member to convert without error.
                double dIFBW = Convert.ToDouble(Stim[4].Trim());  //IF Bandwidth
                float phase_PerDiv = Convert.ToSingle(Stim[5].Trim());        // Y per division scale for phase traces
                // Two gives four traces in a 2x2 layout. Any other value doubles into the trace
                // count with a 2x4 layout, so 4 gives eight traces.
                int TrCount = Convert.ToInt32(Stim[6].Trim());  // Trace count
                // Magnitude segment frequencies and values are given separately and paired later
                // by LimitLineFreqSegments.
                string[] Mag_LimitLineFreqSegments = Stim[7].Trim().Split(new[] { ':' });
                string[] Mag_LimitLineValues = Stim[8].Trim().Split(new[] { ':' });
                string[] Phase_LimitLineFreqSegments = Stim[9].Trim().Split(new[] { ':' });
                string[] Phase_LimitLineValues = Stim[10].Trim().Split(new[] { ':' });


                this.ProgressBar += 3;

                // Cancel at the first prompt aborts before any session is opened.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Failed to get Test prompt' from Database");
                }

                #region Configure DUT

                #region Configure Generic Settings
                // Create VNA Object
                vna = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)this.devInfo.InterfaceType, this.devInfo.InterfaceAddress);

                // Open Session for VNA pass the first parameter (Connection ID only if you require specific connection types)
                ReportActivity("Opening DUT session...");
                // From here on, the catch blocks are responsible for closing this session.
                vna.OpenSession(20000, false);

                this.ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                // Preset runs before the sweep type, IF bandwidth and trace settings, so they are
                // applied after it.
                vna.Preset(false);

                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

                ReportActivity("Setting DUT IF Bandwidth to " + dIFBW.ToString(this.locale) + " Hz...");
                vna.SetIFBW(1, (VectorNetworkAnalyzer_Base.IFBandwidth)(int)dIFBW);

                ReportActivity("Setting Active Channel to 1...");
                vna.SetActiveChannel(1);
                System.Threading.Thread.Sleep(500);

                ReportActivity("Setting DUT Trace count to " + (TrCount * 2) + " ...");
                // Trace count is TrCount doubled: one magnitude and one phase trace per entry.
                vna.SetTraceCount(1, TrCount * 2);

                if (TrCount == 2) // 4 traces
                {
                    ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
                    vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C2);
                }
                else // 8 traces
                {
                    ReportActivity("Setting DUT Trace Display format to 2 rows and 4 columns...");
                    vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C4);
                }
                #endregion

                this.ProgressBar += 3;

                #region Configure Trace 1 - Magnitude - S12
                ReportActivity("Setting Trace 1 to Log Magnitude measurement mode...");
                // Traces 1 and 2 are log magnitude (S12, S21) and traces 3 and 4 are phase (S12,
                // S21). The normalization loop below relies on this split when it chooses scales
                // and limits by trace index.
                vna.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LogarithmicMagInDb);

                ReportActivity("Setting Parameter type trace 1 to S12...");
                vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S12);

                #region Configure Trace 2 - Magnitude - S21
                ReportActivity("Setting Trace 2 to Log Magnitude measurement mode...");
                vna.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.LogarithmicMagInDb);

                ReportActivity("Setting Parameter type trace 2 to S21...");
                vna.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S21);
                #endregion

                #region Configure Trace 3 - Phase - S12
                System.Threading.Thread.Sleep(500);
                this.ProgressBar += 3;

                ReportActivity("Setting Trace 3 to Phase measurement mode...");
                vna.SetTraceFormat(1, 3, VectorNetworkAnalyzer_Base.DisplayType.PhaseInDegree);

                ReportActivity("Setting Parameter type trace 3 to S12...");
                vna.SetMeasurementParameter(1, 3, Rendalor_MS46000x.MeasurementParameter.S12);
                #endregion

                #region Configure Trace 4 - Phase - S21
                ReportActivity("Setting Trace 4 to Phase measurement mode...");
                vna.SetTraceFormat(1, 4, VectorNetworkAnalyzer_Base.DisplayType.PhaseInDegree);

                ReportActivity("Setting Parameter type trace 4 to S21...");
                vna.SetMeasurementParameter(1, 4, Rendalor_MS46000x.MeasurementParameter.S21);
                #endregion
                #endregion

                #region Configure DUT Frequency Settings
                System.Threading.Thread.Sleep(500);
                this.ProgressBar += 3;
                System.Data.DataTable dt = new DataTable();
                GetSpecDataTable(adapter, ref dt);
                decimal startFreq = 0;
                // The count parsed from stimulus index 0 is reset and refilled from the point
                // table, as in the drift test.
                testPointCount = 0;
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(vna, dt, ref testPointCount, ref startFreq);
                // Start and stop in Hz are divided down to MHz; "Parameter1" names the frequency
                // key in the point table.
                SetDUTDiscreteFrequencyListFilterLow(vna, SpecRow, dt, startFreq / 1000000, stopFreq / 1000000, 1, testPointCount, "Parameter1");
                this.ProgressBar += 3;

                ReportActivity("Reading Start Frequency...");
                // The start frequency is overwritten with the value the instrument reports;
                // afterwards it is read only for the message below.
                startFreq = vna.GetStartFreq(1);
                ReportActivity("Reported Start Frequency is: " + (startFreq / 1000000) + " MHz...");
                #endregion
                ReportActivity("Please wait 5 seconds to allow DUT to sweep through all traces...");
                // A fixed five-second wait before prompt 2, so the operator sees fully swept
                // traces.
                System.Threading.Thread.Sleep(5000);

                // Show Verification
                if (ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Cable Stability Test...");
                }

                // Defaults that every loop pass overwrites before use.
                float magTolerance = mag_PerDiv;
                decimal[] TstPnt_Freq = null;
                decimal[] TstPnt_Mags = null;
                double[] fLineMags = null;
                double[] fLinePhase = null;
                string unit = " dB...";

                #region Normalize all the traces
                // Normalize all the traces
                for (int iTrace = 1; iTrace <= (TrCount * 2); iTrace++)
                {
                    // The loop runs TrCount*2 times; with TrCount 2 it covers traces 1 to 4.
                    ReportActivity("Setting Active trace to " + iTrace + "...");
                    vna.SetActiveTrace(1, iTrace);
                    System.Threading.Thread.Sleep(500);

                    ReportActivity("Storing Current trace to memory...");
                    // Stores and divides by memory as in the drift test, so each trace then shows
                    // deviation from its state at this moment.
                    vna.StoreTraceToMemory(1);

                    ReportActivity("Setting trace Math operation to division...");
                    vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);


                    // Traces 1 and 2 take the magnitude scale, magnitude limit-line arrays and the
                    // dB unit.
                    if (iTrace < 3)
                    {
                        magTolerance = mag_PerDiv;
                        LimitLineFreqSegments(Mag_LimitLineFreqSegments, Mag_LimitLineValues, out TstPnt_Freq, out TstPnt_Mags, out fLineMags, out fLinePhase);
                        unit = " dB...";
                    }
                    // Every trace above 2 takes phase settings, so with eight traces, traces 3 to
                    // 8 all use the phase scale and limits.
                    if (iTrace > 2)
                    {
                        magTolerance = phase_PerDiv;
                        LimitLineFreqSegments(Phase_LimitLineFreqSegments, Phase_LimitLineValues, out TstPnt_Freq, out TstPnt_Mags, out fLineMags, out fLinePhase);
                        unit = " deg...";
                    }
                    this.ReportActivity("Setting Trace " + iTrace + " magnitude Y scale to " + magTolerance.ToString(this.locale) + unit);

                    vna.SetTracePerDivScale(1, iTrace, magTolerance);

                    this.ReportActivity("Setting Trace " + iTrace + " Reference Level to " + mag_RefLvl.ToString(this.locale) + unit);
                    vna.SetTraceReferenceLevel(1, iTrace, mag_RefLvl);

                    this.ReportActivity("Setting Trace " + iTrace + " reference position to graticule " + refPos.ToString(this.locale) + "...");
                    vna.SetTraceReferencePosition(1, iTrace, refPos);

                    // Limits are cleared only when trace 1 is active; limits set on later traces
                    // are added without a prior clear.
                    if (iTrace == 1)
                    {
                        // Clear only the first trace
                        ReportActivity("Clear current Limit segment...");
                        vna.ClearLimitsOnActiveTrace(1);
                    }
                    // Limit arrays come from the LimitLineFreqSegments call made for this trace's
                    // group in this same pass.
                    SetLimitLines(vna, 1, TstPnt_Freq, TstPnt_Mags, fLineMags, fLinePhase, unit);

                    ReportActivity("Turning On Limits Display...");
                    vna.SetLimitDisplayState(1, Rendalor.Instrument.InstrumentObject.State.ON);

                    ReportActivity("Turning On Limits Test...");
                    System.Threading.Thread.Sleep(1000);
                }
                #endregion

                // Show Verification
                if (ShowTestPrompt(3, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Cable Stability Test...");
                }

                this.ReportActivity("Please wait 10 seconds to allow DUT to sweep through all traces after change in position...");
                System.Threading.Thread.Sleep(10000);

                // Show Verification
                if (ShowTestPrompt(4, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Cable Stability Test...");
                }

                this.ReportActivity("Please wait 10 seconds to allow DUT to sweep through all traces after change in position...");
                System.Threading.Thread.Sleep(10000);

                // Yes, No and Cancel are all possible here: Cancel aborts, Yes sets reversed, and
                // No leaves it false.
                MsgBoxResult ReverseSetting = ShowTestPrompt(5, MsgBoxStyle.YesNoCancel);
                if (ReverseSetting == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Cable Stability Test...");
                }
                bool reversed = false;
                if (ReverseSetting == MsgBoxResult.Yes)
                {
                    reversed = true;
                }
                this.ProgressBar += 3;
                // Stored for the next stage in order: [0] the still-open analyzer, [1] reversed,
                // [2] testPointCount, [3] stopFreq in Hz. On success the session stays open, and
                // ownership passes with args.
                args.Add(vna);
                args.Add(reversed);
                args.Add(testPointCount);
                args.Add(stopFreq);
                returnFlag = ReturnCode.CONTINUE_WITH_SUCCESS;
                #endregion

                #region Exception Handling
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Closing is done in each catch rather than in finally, so a successful run keeps
                // the session open for later stages.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                returnFlag = ReturnCode.TERMINATE_WITH_ERROR;
            }
            catch (Exception ex)
            {
                // Cancellations from any prompt land here; the session is closed before the
                // message is reported.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                this.ReportError(ex.Message);
                returnFlag = ReturnCode.COMMAND_ERROR;
            }
            #endregion

            #region Clean Up

            finally
            {
                // Progress resets to 0 on every path, including success.
                this.ProgressBar = 0;
            }
            #endregion

            return ((int)returnFlag);
        }

        #endregion

        #endregion

        #endregion

    }
}
