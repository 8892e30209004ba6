using System;
using System.Collections.Generic;
using System.Threading;
using System.Data;
using System.Diagnostics;

using Microsoft.VisualBasic;
using Rendalor.Instrument;
using Rendalor.TestLibrary.Common;
using Rendalor.Instrument.VectorNetworkAnalyzer;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    internal partial class Verification : Common
    {
        /// <summary>
        /// Builds the drift/stability setup from the spec row's Stimulas field. On Pass it appends
        /// four items to args in a fixed order: the open vna session, the list of trace arrays, the
        /// point count and the stop frequency. The caller relies on that order. On any exception
        /// the VNA is put back to continuous sweep and the session is closed, so args is left
        /// untouched.
        /// </summary>
        public int DriftComplexLimits_Initialize(int iteration, ref List<object> args)
        {
            // Starts as OperatorCancelled and becomes Pass only after every step and every
            // args.Add has finished.
            var rc = GenericTestClass.ReturnCode.OperatorCancelled;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;
                // The column list must include Stimulas, which is spelled this way in the
                // database. The lookup below indexes the column by that exact name.
                var specRow = this.GetSpecsRow("SParameter,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
                if (specRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");
                // The Stimulas field is comma separated with at least 19 entries, indexes 0 to 18.
                // Entry 19 is optional. A shorter list throws IndexOutOfRangeException when its
                // missing entries are read, and that is reported as Fail. Entries 14 to 17 hold
                // colon-separated frequency lists, so they must not contain commas.
                var Stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
                // argument 0 is Primary Display maximum reference value to set on trace magnitude display
                var PriDisplayMax = Convert.ToSingle(Stimulus[0].Trim());
                // argument 1 is Secondary Display maximum reference value to set on trace phase display
                var SecDisplayMax = Convert.ToSingle(Stimulus[1].Trim());
                // argument 2 is Reference level for trace displays
                var refLevel = Convert.ToSingle(Stimulus[2].Trim());
                // argument 3 is Reference position value to set on trace displays
                var refPosition = Convert.ToInt32(Stimulus[3].Trim());
                // argument 4 is IF bandwidth
                long IFBW = Convert.ToInt32(Stimulus[4].Trim());
                // argument 5 is Smoothing point count
                var Smoothing = Convert.ToInt32(Stimulus[5].Trim());
                // argument 6 is S-Parameter type to test
                var S = Convert.ToString(Stimulus[6].Trim());
                // argument 7 is whether Hold mode is used in collecting data points
                var PostSweepControl = Convert.ToString(Stimulus[7].Trim());
                // argument 8 is Number of ports to test
                var numOfPorts = Convert.ToInt32(Stimulus[8].Trim());
                // argument 9 is not used in this test procedure
                // argument 10 is Smoothing point count wait
                var SmoothingWaitTime = Convert.ToInt32(Stimulus[10].Trim());
                // argument 11 is VNA warm-up time in minutes default 60 minutes
                var WarmUpTime = Convert.ToDouble(Stimulus[11].Trim());
                // argument 12 is initial conditioning time done after VNA normalization default 0 minutes
                var CondTime = Convert.ToDouble(Stimulus[12].Trim());
                // argument 13 is run time for sweep data captured default is 15 minutes each per guardbanding spreadsheets
                var CaptureTime = Convert.ToDouble(Stimulus[13].Trim());
                // argument 14 contains the 4 frequency entries for magnitude limit 1-4
                var MagLimitFreqSegments = Strings.Split(Stimulus[14].Trim().ToString(), ":");
                // argument 15 contains the 4 frequency entries for magnitude limit 5-8
                var MagLimitFreqSegments2 = Strings.Split(Stimulus[15].Trim().ToString(), ":");
                // argument 16 contains the 4 frequency entries for phase limit 1-4
                var PhaLimitFreqSegments = Strings.Split(Stimulus[16].Trim().ToString(), ":");
                // argument 17 contains the 4 frequency entries for phase limit 5-8
                var PhaLimitFreqSegments2 = Strings.Split(Stimulus[17].Trim().ToString(), ":");
                // argument 18 whether Phase compensation is used or not
                var PhaseCompensation = false;
                // argument 19 whether High isolation mode is used or not
                var HighIsolation = false;
                // Entry 18 is required and must be a literal true or false, because
                // Convert.ToBoolean rejects anything else. Entry 19 is read only when it is
                // present, so older stimulus strings with 19 entries still work and leave high
                // isolation off.
                PhaseCompensation = Convert.ToBoolean(Stimulus[18]);
                if((Stimulus.Length > 19))
                    HighIsolation = Convert.ToBoolean(Stimulus[19]);
                ProgressBar += 3;
                var SParameter = specRow["SParameter"].ToString();
                // Both checks run before any instrument session is opened, so a bad stimulus fails
                // without touching the DUT.
                if (((S.ToUpper(locale) != "TRANS") && (S.ToUpper(locale) != "REFL")))
                    throw new System.ArgumentException("Incorrect setting in stimulus field for argument 6, S-Parameter response type expected either 'TRANS' or 'REFL', the value returned is: " + S);
                if (((PostSweepControl.ToUpper(locale) != "CONT") && (PostSweepControl.ToUpper(locale) != "HOLD")))
                    throw new System.ArgumentException("Incorrect setting in stimulus field for argument 7 post sweep control expected either 'CONT' or 'HOLD', the value returned is: " + PostSweepControl);
                // activate prompts for opening test connections and unit conditions
                if ((this.ShowTestPrompt(1U, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel))
                    throw new OperationCanceledException("Failed to get test prompt setup instructions from Database");
                VectorNetworkAnalyzerFactory.ModelNumber aVNAModelNumber = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // validate model number and convert to supported VNA class type
                if ((VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref aVNAModelNumber)))
                {
                    // The cast assumes every model the factory accepts is an MS46000x. Any other
                    // type throws InvalidCastException here, which is reported as Fail.
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(aVNAModelNumber, (Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                }
                else
                {
                    throw new System.Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }
                this.ReportActivity("Opening DUT session...");
                ((VectorNetworkAnalyzer_Base)vna).OpenSession(100000, false, true, true);
                ProgressBar += 3;
                this.ReportActivity("Resetting DUT to default setup...");
                // Preset must come before every setting below, because it would wipe them. Phase
                // compensation is forced off until the temperature check passes, so drift during
                // warm-up is not compensated.
                vna.Preset(false);

                // Turn HighIsolation on or OFF
                if (HighIsolation == true)
                {
                    this.ReportActivity("Turning on High Isolation Mode...");
                    vna.SetHighIsolationState(InstrumentObject.State.ON, 1);
                }
                else
                {
                    this.ReportActivity("Turning off High Isolation Mode...");
                    vna.SetHighIsolationState(InstrumentObject.State.OFF, 1); // Default off measurement mode
                }

                // Turn Phase compensation OFF before running test
                this.ReportActivity("Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                // Turn IF Calibration OFF for all drift and stability tests
                this.ReportActivity("Setting IF calibration state to OFF...");
                // IF calibration stays off for the whole run, so internal recalibration does not
                // shift data mid-capture.
                vna.SetIfCalState(InstrumentObject.State.OFF);

                // Check to see that the DUT has reached required temperature environment before continuing
                if ((this.CheckDutTemperature(vna, WarmUpTime, 70, 33) == false))
                    throw new OperationCanceledException("DUT Failed to reach correct temperature range");

                // Turn phase compensation ON after DUT has reached the required temperature for test
                if (PhaseCompensation == true)
                {
                    vna.SetPhaseCompensationState(1, InstrumentObject.State.ON);
                    this.ReportActivity("Set Phase compensation ON...");
                }
                else
                {
                    this.ReportActivity("Turning off Phase Compensation...");
                    vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);
                }

                // Set the number traces based on how many ports we they specify in our DB stimulus (6 just as an example)
                this.ReportActivity("Setting DUT Trace count to " + (numOfPorts * 2) + " ...");
                // Every branch below assumes two traces per port: the first numOfPorts traces are
                // magnitude and the next numOfPorts are phase. For example, 4 ports gives traces
                // 1-4 as Mag and traces 5-8 as Phase. All later loops and the limit split at
                // traceIndex > numOfPorts depend on this layout.
                vna.SetTraceCount(1, numOfPorts * 2);
                ProgressBar += 3;

                int traceIndex;
                string traceType;

                // this section assumes the measurement parameter can be any ending such as mags or phases and the traces type set based on what the length of the stimulus states
                // e.g. transmision 2 ports would just be S21 and S12, however, if argument 11 stimulus was loaded with MAG, PHA, MAG, PHA it would just use
                // the first two entries mags to end up with MAG, PHA, MAG, PHA
                if (numOfPorts == 1)
                {
                    this.ReportActivity("Mode = Refection, Number of Ports to be tested = 1, Setting Parameter type to " + SParameter + "...");

                    // Set the DUT Display format
                    this.ReportActivity("Setting DUT Trace Display format to 2 rows and 1 column...");
                    // Single-port mode uses the spec row's SParameter for both traces and ignores
                    // the TRANS/REFL value. Its name must parse as a MeasurementParameter enum
                    // member, or Enum.Parse throws.
                    vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R2C1);
                    // Set trace 1 measurement parameter
                    // Note both traces will have same S-Parameter but they will just be phase and magnitude/linear etc
                    vna.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), SParameter));

                    // Setting trace 1 type = Magnitude
                    this.ReportActivity("Set trace 1 display type = Mag, Set S-Parameter response to " + SParameter + "...");
                    vna.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), SParameter));
                    vna.SetTraceFormat(1, 1, Rendalor_MS46000x.DisplayType.Mag);

                    // Setting trace 2 type = Phase
                    this.ReportActivity("Set trace 2 type = Phase, Set S-Parameter response to " + SParameter + "...");
                    vna.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), SParameter));
                    vna.SetTraceFormat(1, 2, Rendalor_MS46000x.DisplayType.Phase);

                    // Pauses are given after layout and trace changes before the next command is
                    // issued.
                    Thread.Sleep(500);
                }
                else
                {

                    // Set the DUT Display format
                    switch (numOfPorts)
                    {
                        case 2:
                            this.ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
                            vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R2C2);
                            break;
                        case 4:
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 2 columns...");
                            vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R4C2);
                            break;
                        case 6:
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 4 columns...");
                            vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R4C4);
                            break;
                        case 8:
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 4 columns...");
                            vna.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R4C4);
                            break;
                        default:
                            // Only 1, 2, 4, 6 and 8 ports are accepted. Any other count throws
                            // here, after the trace count has already been set.
                            throw new System.ArgumentException("Invalid number of ports defined on stimulus field expected 2, 4, 6, 8 value received is: " + numOfPorts.ToString(locale) + "...");
                    }

                    Thread.Sleep(500);

                    // set traces for transmission mode
                    if (S.ToUpper(locale) == "TRANS")
                    {
                        this.ReportActivity("Mode = Transmission, Number of Ports to be tested = " + numOfPorts.ToString(locale) + "...");
                        // Since transmission loop through one time for Magnitudes then again for Phase
                        for (traceIndex = 1; traceIndex < numOfPorts + 1; traceIndex++)
                        {
                            traceType = "S";
                            // Consecutive traces are paired into reverse transmission terms. Odd
                            // index i gives S(i+1)i and even index gives S(i-1)i, so 4 ports
                            // produce S21, S12, S43, S34. The string is built from digits, so port
                            // numbers up to 9 keep the "Sxy" form; S109 would not parse.
                            if ((traceIndex % 2) > 0)
                            {
                                traceType = traceType + (1 + traceIndex).ToString(locale) + traceIndex.ToString(locale);
                            }
                            else
                            {
                                traceType = traceType + (traceIndex - 1).ToString(locale) + traceIndex.ToString(locale);
                            }
                            vna.SetMeasurementParameter(1, traceIndex, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), traceType));
                            this.ReportActivity("Set display type = LogMag, Set S-Parameter response to " + traceType + "...");
                            vna.SetTraceFormat(1, traceIndex, Rendalor_MS46000x.DisplayType.Mag);
                            Thread.Sleep(500);
                        }
                        for (traceIndex = 1; traceIndex < numOfPorts + 1; traceIndex++)
                        {
                            traceType = "S";
                            if ((traceIndex % 2) > 0)
                            {
                                traceType = traceType + (1 + traceIndex).ToString(locale) + traceIndex.ToString(locale);
                            }
                            else
                            {
                                traceType = traceType + (traceIndex - 1).ToString(locale) + traceIndex.ToString(locale);
                            }
                            vna.SetMeasurementParameter(1, traceIndex + numOfPorts, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), traceType));
                            this.ReportActivity("Set display type = Phase, Set S-Parameter response to " + traceType + "...");
                            vna.SetTraceFormat(1, traceIndex + numOfPorts, Rendalor_MS46000x.DisplayType.Phase);
                            Thread.Sleep(500);
                        }
                    }

                    // set traces for reflection mode
                    if (S.ToUpper(locale) == "REFL")
                    {
                        this.ReportActivity("Mode = Reflection, Number of Ports to be tested = " + numOfPorts.ToString(locale) + "...");
                        // Since reflection loop through one time for Magnitudes then again for Phase
                        for (traceIndex = 1; traceIndex < numOfPorts + 1; traceIndex++)
                        {
                            traceType = "S";
                            // Reflection traces use Sii for each port, for example S11, S22, S33,
                            // S44.
                            traceType = traceType + traceIndex.ToString(locale) + traceIndex.ToString(locale);
                            vna.SetMeasurementParameter(1, traceIndex, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), traceType));
                            this.ReportActivity("Set display type = LogMag, Set S-Parameter response to " + traceType + "...");
                            vna.SetTraceFormat(1, traceIndex, Rendalor_MS46000x.DisplayType.Mag);
                            Thread.Sleep(500);
                        }
                        for (traceIndex = 1; traceIndex < numOfPorts + 1; traceIndex++)
                        {
                            traceType = "S";
                            traceType = traceType + traceIndex.ToString(locale) + traceIndex.ToString(locale);
                            vna.SetMeasurementParameter(1, traceIndex + numOfPorts, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), traceType));
                            this.ReportActivity("Set display type = Phase, Set S-Parameter response to " + traceType + "...");
                            vna.SetTraceFormat(1, traceIndex + numOfPorts, Rendalor_MS46000x.DisplayType.Phase);
                            Thread.Sleep(500);
                        }
                    }
                }

                // Set IF bandwidth
                SetDUTIFBW(vna, IFBW);
                ProgressBar += 5;

                // create our front panel setting discrete frequencies from our specification database subset
                var driftSpecs = new DataTable();
                this.GetSpecDataTable(adapter, ref driftSpecs);

                // Get the Start and Count frequencies from the specifications and check these against the instrument
                var testStartFrequency = new decimal(0.0D);
                int numberOfDBRows = 0;
                // Returns the stop frequency in Hz and sets numberOfDBRows and the start frequency
                // through the ref parameters. numberOfDBRows is later used as both the point count
                // for smoothing and the read length for trace data.
                decimal testStopFrequency = GetTestPointsCountStartAndStopFrequency(vna, driftSpecs, ref numberOfDBRows, ref testStartFrequency);

                // Set the DUT front panel frequencies with FilterLow option
                SetDUTDiscreteFrequencyListFilterLow(vna, specRow, driftSpecs, testStartFrequency / 1000000, testStopFrequency / 1000000, 1, numberOfDBRows, "Parameter1");
                ProgressBar += 5;

                // A value of 0 for Smoothing disables smoothing and skips the settling wait
                // entirely.
                if ((Smoothing != 0))
                {
                    var smoothingLevel = 0.0F;
                    // translate smoothing in Hz to smoothing %
                    this.ReportActivity("Compute smoothing percentage to yield: " + Smoothing + " points on the VNA smoothing window...");
                    // The instrument takes the aperture as a percentage of the sweep points, so
                    // the requested point count is converted using the number of frequency points.
                    smoothingLevel = ComputeSmoothingPercentageFromSmoothingPoints(numberOfDBRows, Smoothing);
                    this.ReportActivity("Completed calculation VNA smoothing will be set to: " + smoothingLevel + " %...");

                    this.ReportActivity("Begin set smoothing on all traces...");
                    for (traceIndex = 1; traceIndex < (numOfPorts * 2) + 1; traceIndex++)
                    {
                        this.ReportActivity("Set trace-" + traceIndex.ToString(locale) + " active, set smoothing " + smoothingLevel.ToString(locale) + "% and apply smoothing...");
                        vna.SetSmoothingAperture(1, traceIndex, smoothingLevel);
                        vna.SetSmoothingState(1, traceIndex, InstrumentObject.State.ON);
                        Thread.Sleep(200);
                    }
                    this.ReportActivity("Please wait to allow DUT to sweep through all traces...");
                    // Entry 10 is in seconds. The wait lets the smoothed traces settle before they
                    // are stored as the normalization reference.
                    Thread.Sleep(SmoothingWaitTime * 1000);
                }
                else
                    this.ReportActivity("No smootihng is utilized...");

                // loop through all traces and perform normalization
                this.ReportActivity("Begin normalization on all traces...");
                // Normalization has to come after smoothing. Each trace is divided by its own
                // memory copy, so at this point the display reads as a delta from the stored
                // reference, starting at 0 dB and 0 deg.
                for (traceIndex = 1; traceIndex < (numOfPorts * 2) + 1; traceIndex++)
                {
                    // Set active trace
                    this.ReportActivity("Setting Active trace to " + traceIndex + "...");
                    vna.SetActiveTrace(1, traceIndex);
                    Thread.Sleep(500);

                    // Clear limits after smoothing complete and set for normalization in next step
                    this.ReportActivity("Clear limit segments on trace " + traceIndex.ToString(locale) + "...");
                    vna.ClearLimitsOnActiveTrace(1);

                    // Store trace to memory
                    this.ReportActivity("Storing trace " + traceIndex.ToString(locale) + " to memory...");
                    vna.StoreTraceToMemory(1);

                    // Set Normalization
                    this.ReportActivity("Setting trace Math operation on trace " + traceIndex.ToString(locale) + " to division...");
                    vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);
                    this.ReportActivity("Displaying new normalized trace " + traceIndex.ToString(locale) + " = (current trace / memory trace)");
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                }
                ProgressBar += 3;

                // Specify an initial conditioning time.  This is built into the test procedure to allow the VNA to run internal calibration loops an normalization routines
                this.ReportActivity("Begin initial conditioning prior to test...");

                // This section allows the users to be able override default times for condition and measure times
                // This section will only allow us to override the specs if we are in Engineering mode
                var InputBuffer = string.Empty;
                if (this.IsEngineeringMode == true)
                {
                    var CondTimeBuffer = Interaction.InputBox("Enter DUT initial conditioning time (in Minutes). Note: Default value is " + CondTime + " minutes", "initial conditioning time", Convert.ToString(CondTime));
                    InputBuffer = Interaction.InputBox("Enter DUT test time (in Minutes). Note: Default value is " + CaptureTime + " minutes", "TestTime", Convert.ToString(CaptureTime));
                    // In engineering mode the entered minutes are rounded to whole minutes, for
                    // example 2.6 becomes 3. Text that is not a number throws FormatException and
                    // fails the test. If the input box is cancelled it returns an empty string,
                    // which also throws here.
                    CondTime = Convert.ToInt32(System.Math.Round(Convert.ToDouble(CondTimeBuffer), 0));
                    CaptureTime = Convert.ToInt32(System.Math.Round(Convert.ToDouble(InputBuffer), 0));
                }

                // The wait runs in whole minutes. A fractional spec value of 2.5 runs 3 one-minute
                // passes. DoEvents keeps the UI responsive during the sleep.
                for (var i = 0; i < CondTime; i++)
                {
                    this.ReportActivity("Please wait...Remaining time before beginning test: " + (CondTime - i) + " minutes...");
                    for (var j = 0; j < 60; j++)
                    {
                        Thread.Sleep(1000);
                        System.Windows.Forms.Application.DoEvents();
                    }
                }
                ProgressBar += 3;

                // loop and process all traces with limits, Y-axis and reference settings
                // initialize per division setting to PriDisplayMax (magnitude displays)
                float DisplayMax = PriDisplayMax;
                decimal[] currentLimitType = null;
                decimal[] currentMaxAmpLimits = null;
                double[] currentXSegmentUnits = null;
                double[] currentYSegmentUnits = null;
                var limitUnits = " dB...";

                for (traceIndex = 1; traceIndex < (2 * numOfPorts) + 1; traceIndex++)
                {
                    this.ReportActivity("Setting Active trace to " + traceIndex + "...");
                    vna.SetActiveTrace(1, traceIndex);
                    Thread.Sleep(500);

                    // Store trace to memory
                    this.ReportActivity("Storing trace " + traceIndex.ToString(locale) + " to memory...");
                    // The memory is refreshed after conditioning, so drift is measured from the
                    // conditioned state and not from the first normalization.
                    vna.StoreTraceToMemory(1);

                    // Condition Y-axis DisplayMax is reference from the top of the graticule setSecondaryMaxAmplitude
                    if (traceIndex > numOfPorts)
                    {
                        DisplayMax = SecDisplayMax;
                        this.LimitLineFreqSegments(PhaLimitFreqSegments, PhaLimitFreqSegments2, out currentLimitType, out currentMaxAmpLimits, out currentXSegmentUnits, out currentYSegmentUnits);
                        limitUnits = " deg...";
                    }
                    else
                    {
                        DisplayMax = PriDisplayMax;
                        this.LimitLineFreqSegments(MagLimitFreqSegments, MagLimitFreqSegments2, out currentLimitType, out currentMaxAmpLimits, out currentXSegmentUnits, out currentYSegmentUnits);
                        limitUnits = " dB...";
                    }

                    // set our per division value for the display
                    // we want the reference line to be 10 squares from the top of the graticule
                    // we set the reference line 10 squares in with the function SetTraceReferencePosition 
                    this.ReportActivity("Setting Trace " + traceIndex.ToString(locale) + " magnitude Y scale to " + DisplayMax.ToString(locale) + limitUnits);
                    // The per-division scale is set from the display maximum. Together with the
                    // reference level and position below, it puts the zero-drift line at graticule
                    // refPosition.
                    vna.SetTracePerDivScale(1, traceIndex, DisplayMax);

                    this.ReportActivity("Setting Trace " + traceIndex.ToString(locale) + " Reference Level to " + refLevel.ToString(locale) + limitUnits);
                    vna.SetTraceReferenceLevel(1, traceIndex, refLevel);

                    this.ReportActivity("Setting Trace " + traceIndex.ToString(locale) + " reference position to graticule " + refPosition.ToString(locale) + "...");
                    vna.SetTraceReferencePosition(1, traceIndex, refPosition);
                    Thread.Sleep(500);

                    // apply limit lines on traces including test and display
                    SetLimitLines(vna, 1, currentLimitType, currentMaxAmpLimits, currentXSegmentUnits, currentYSegmentUnits, limitUnits);

                    this.ReportActivity("Turning On Limits Display...");
                    vna.SetLimitDisplayState(1, InstrumentObject.State.ON);
                    this.ReportActivity("Turning On Limits Test...");
                    Thread.Sleep(1000);
                    ProgressBar += 2;
                }

                // Phase compensation is triggered only after the limits are in place. The traces
                // are then stored to memory again, so the compensated state becomes the drift
                // reference.
                if ((PhaseCompensation == true))
                {
                    this.ReportActivity("Trigger Phase Compensation ON...");
                    vna.TriggerPhaseCompensation(1);
                    this.ReportActivity("Wait for phase compensation 15 seconds...");
                    // The 15 seconds is a fixed wait for the compensation to finish before the
                    // memory is stored.
                    Thread.Sleep(15000);

                    for (traceIndex = 1; traceIndex < (2 * numOfPorts) + 1; traceIndex++)
                    {
                        this.ReportActivity("Setting Active trace to " + traceIndex + "...");
                        vna.SetActiveTrace(1, traceIndex);
                        Thread.Sleep(500);

                        // Store trace to memory
                        this.ReportActivity("Storing trace " + traceIndex.ToString(locale) + " to memory...");
                        vna.StoreTraceToMemory(1);
                    }
                }

                // Wait for the data capture time
                for (var i = 0; i < CaptureTime; i++)
                {
                    this.ReportActivity("Please wait...Remaining time to test completion: " + (CaptureTime - i) + " minutes...");
                    for (var j = 0; j < 60; j++)
                    {
                        Thread.Sleep(1000);
                        System.Windows.Forms.Application.DoEvents();
                    }
                }

                // Check to see if we want to Hold after data capture to pause DUT to upload data or run continuous
                // Hold uses our post test reference trace information initially stored to memory and normalized real time data
                // Once we have a deltal trace between real time and reference trace the Fixed and Movable criteria will be checked.
                if (PostSweepControl.ToUpper(locale) == "HOLD")
                {
                    this.ReportActivity("Setting DUT to Hold mode...");
                    // Hold freezes the sweep, so all traces are read from the same final sweep. In
                    // CONT mode each trace may come from a different sweep.
                    vna.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.On);
                    Thread.Sleep(500);
                }
                else
                    this.ReportActivity("Skip setting of sweep mode let DUT sweep continuously without interruption...");

                var traceDataList = new List<double[]>();
                for (traceIndex = 1; traceIndex < (2 * numOfPorts) + 1; traceIndex++)
                {
                    this.ReportActivity("Setting Active trace to " + traceIndex + "...");
                    vna.SetActiveTrace(1, traceIndex);

                    this.ReportActivity("Reading trace data...");
                    var traceData = string.Empty;
                    // normalized test data collection
                    var traceArray = vna.GetTraceData(1, Convert.ToInt32(numberOfDBRows), ref traceData);
                    traceDataList.Add(traceArray);
                }

                if (PostSweepControl.ToUpper(locale) == "HOLD")
                {
                    this.ReportActivity("All Stability data has been captured setting DUT to continuous sweep mode...");
                    vna.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Off);
                }
                else
                    this.ReportActivity("All Stability data has been captured DUT to remain in continuous sweep mode...");

                ProgressBar = 85;
                // The session is handed to the caller still open and is not closed on this path.
                args.Add(vna);
                args.Add(traceDataList);
                args.Add(numberOfDBRows);
                args.Add(testStopFrequency / 1000000);  // Iterate takes the maximum test frequency in MHz
                rc = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // On abort or failure the VNA is released from hold and the session is closed. vna
                // may still be null if the failure happened before Create.
                this.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                rc = GenericTestClass.ReturnCode.OperatorCancelled;
            }
            catch (System.Exception e2)
            {
                this.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                this.ReportError(e2.Message);
                rc = GenericTestClass.ReturnCode.FAIL;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)rc;
        }
    }
}
