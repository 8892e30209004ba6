/*
 * Runs two operator-assisted checks on a benchtop vector network analyzer, each split into
 * Initialize, Iterate and Terminate steps that pass state through the shared args list. The LED
 * check sets up a single trace, switches it to the S-parameter named in the spec row, asks the
 * operator a yes/no question and saves that answer as the result. The mechanical stability check
 * opens 4 or 8 magnitude and phase traces, stores each one to memory and divides by it, so later
 * readings show only drift from that baseline, and adds symmetric limit lines. It then holds the
 * sweep, takes one sweep on a chosen trace, finds its largest deviation and reports and saves it.
 * Every step maps a thread abort to NotPerformed and any other exception to EXCEPTION, closing the
 * instrument session on the way out.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Data;
using Microsoft.VisualBasic;
using System.Reflection;
using System.Windows.Forms;

using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.Instrument;
using Rendalor.DatabaseLibrary;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    partial class Verification : Common
    {


        /// <summary>
        /// Passes itself and its own name, read by reflection, to the base MultipleMeasurements and
        /// returns its int result unchanged; the three methods below carry this name as a prefix.
        /// </summary>
        public int LEDCheckDistributedVNA()
        {
            // The ref parameter is typed object, so the instance has to sit in a local of exactly
            // that type before it can be passed by ref.
            object vernif = this;
            return base.MultipleMeasurements(ref vernif, MethodInfo.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Opens a session, presets the instrument and leaves one channel with one active trace, so
        /// that Iterate only has to pick the S-parameter. The instrument goes into args only after
        /// every setup call succeeds.
        /// </summary>
        public int LEDCheckDistributedVNA_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            Rendalor_MS46000x vNA = null;

            try
            {
                // Progress rises in steps of 3 during setup and is always put back to 0 in the
                // finally block, whatever the outcome.
                base.ProgressBar += 3;
                vNA = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                // This check allows 60000 for the open timeout, while the mechanical stability
                // setup allows 20000.
                vNA.OpenSession(60000);
                base.ProgressBar += 3;
                ReportActivity("Resetting DUT to default setup...");
                // The preset clears earlier channel and trace settings, so every setting below has
                // to come after it.
                vNA.Preset(false);
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                vNA.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1);
                vNA.SetActiveChannel(1);
                base.ProgressBar += 3;
                ReportActivity("Setting DUT Trace count to 1 ...");
                vNA.SetTraceCount(1, 1);
                ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                vNA.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                vNA.SetActiveTrace(1, 1);
                // args[0] must be the instrument, because both later steps cast args[0] to
                // Rendalor_MS46000x.
                args.Add(vNA);
                res = ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // A half-opened session is closed and the local is cleared, so no instrument
                // reaches args when setup fails.
                if (vNA != null)
                {
                    vNA.CloseSession();
                    vNA = null;
                }
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {
                if (vNA != null)
                {
                    vNA.CloseSession();
                    vNA = null;
                }
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                ProgressBar = 0;
            }
            return (int)res;
        }

        /// <summary>
        /// Reads the port and S-parameter from the spec row, applies the parameter to trace 1 of
        /// channel 1, and turns the operator's yes/no answer into PASS or FAIL.
        /// </summary>
        public int LEDCheckDistributedVNA_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            Rendalor_MS46000x vNA = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 20;
                // GetSpecsRow returns null when the row is missing; that case becomes an exception
                // and so an EXCEPTION result.
                DataRow dr = GetSpecsRow("Stimulas, SParameter");
                if (dr == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                String paramater = dr["SParameter"].ToString();
                // The Stimulas column holds only a port number for this check; it is trimmed and
                // converted, and the port is used only in the activity message.
                int port = Convert.ToInt32(dr["Stimulas"].ToString().Trim());
                ReportActivity("Testing Port " + port + "...");
                ReportActivity("Setting Parameter type to " + paramater + "...");
                // Enum.Parse is case-sensitive and throws ArgumentException for an unknown name,
                // which the general catch turns into EXCEPTION.
                vNA.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), paramater));

                res = ReturnCode.NotPerformed;
                string status = string.Empty;
                MsgBoxResult msgboxResult = MsgBoxResult.Cancel;
                msgboxResult = base.ShowTestPrompt(1, MsgBoxStyle.YesNo); ;
                // Only three answers are handled: Cancel raises an exception, No gives FAIL with
                // status "Fail", and any other answer gives PASS with status "Pass".
                if (msgboxResult == MsgBoxResult.Cancel)
                    throw new Exception("Unable to retrive the Test Setup from Database");
                else if (msgboxResult == MsgBoxResult.No)
                {
                    res = ReturnCode.FAIL;
                    status = "Fail";
                }
                else
                {
                    res = ReturnCode.PASS;
                    status = "Pass";
                }
                ProgressBar = 95;
                DataTable specTable = null;
                // The result is saved with the status text only, with a zero frequency and empty
                // frequency and file fields, because this check measures nothing numeric.
                this.SaveResultsIntoDatabase(Convert.ToBoolean(res), Convert.ToDouble(res), status, 0, "", "", ref specTable);
            }
            catch (ThreadAbortException)
            {
                // On an abort or error the session is closed here, so the Terminate step may later
                // find an instrument whose session is already closed.
                if (vNA != null)
                {
                    vNA.CloseSession();
                    vNA = null;
                }
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {
                if (vNA != null)
                {
                    vNA.CloseSession();
                    vNA = null;
                }
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                // Progress ends at 100 whether the step passed, failed or threw.
                ProgressBar = 100;
            }
            return (int)res;
        }

        /// <summary>
        /// Does no work in its try block; its real job is the finally block, which closes the
        /// session Initialize put in args[0].
        /// </summary>
        public int LEDCheckDistributedVNA_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            // The cast happens before the try, so an args list without an instrument at index 0
            // throws out of this method instead of becoming EXCEPTION.
            Rendalor_MS46000x vNA = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;
                res = ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                // Closing sits in finally so that the session is released even when the try block
                // is interrupted.
                if (vNA != null)
                {
                    vNA.CloseSession();
                    vNA = null;
                }
                ProgressBar = 0;
            }
            return (int)res;
        }

        /// <summary>
        /// Same entry pattern as LEDCheckDistributedVNA: the reflected method name is handed to
        /// MultipleMeasurements together with the instance.
        /// </summary>
        public int MechanicalStability()
        {
            object vernif = this;
            return base.MultipleMeasurements(ref vernif, MethodInfo.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Reads the sweep settings from the spec row and builds twice totalTraces traces. It
        /// stores each trace to memory as a baseline and draws symmetric limits, then asks the
        /// operator whether the traces stayed within them. args is filled in the order Iterate
        /// unboxes it.
        /// </summary>
        public int MechanicalStability_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            Rendalor_MS46000x vNA = null;

            try
            {
                bool enableSave = false;
                ProgressBar = 1;
                // Stimulas is a comma-separated list read by position: 0 count, 1 magnitude scale,
                // 2 reference level, 3 reference position, 4 IF bandwidth, 5 phase scale, 6
                // totalTraces, 7 magnitude limit, 8 phase limit. Iterate reads index 9.
                DataRow dr = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
                if (dr == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // Strings.Split with a limit of -1 returns every piece; fewer than nine pieces
                // cause an IndexOutOfRangeException, and a non-numeric piece causes a
                // FormatException, both ending as EXCEPTION.
                String[] splitParameter = Strings.Split(dr["Stimulas"].ToString(), ",", -1, CompareMethod.Binary); ;
                int count = Convert.ToInt32(splitParameter[0].Trim());
                float YScale = Convert.ToSingle(splitParameter[1].Trim());
                float refLevel = Convert.ToSingle(splitParameter[2].Trim());
                int reference = Convert.ToInt32(splitParameter[3].Trim());
                double ifbw = Convert.ToDouble(splitParameter[4].Trim());
                float YScale_phase = Convert.ToSingle(splitParameter[5].Trim());
                int totalTraces = Convert.ToInt32(splitParameter[6].Trim());
                float lowerLimitValue = Convert.ToSingle(splitParameter[7].Trim());
                float upperLimitValue = Convert.ToSingle(splitParameter[8].Trim());

                ProgressBar += 3;
                // The first prompt comes before the instrument is opened, so cancelling it leaves
                // no session to clean up.
                if (base.ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Failed to get Test prompt' from Database");
                }

                vNA = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vNA.OpenSession(20000); // Timeout in ms
                ProgressBar += 3;
                ReportActivity("Resetting DUT to default setup...");
                vNA.Preset(false);
                ReportActivity("Setting DUT Sweep type to " + "Linear" + " ...");
                vNA.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);
                ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                // The double is truncated to int and cast to the enum, for example 1000.0 becomes
                // 1000; the cast does not check that the number names a defined member.
                vNA.SetIFBW(1, (VectorNetworkAnalyzer_Base.IFBandwidth)(int)ifbw);
                ReportActivity("Set Active Channel to 1...");
                vNA.SetActiveChannel(1);
                Thread.Sleep(500);
                ReportActivity("Setting DUT Trace count to " + (totalTraces * 2) + " ...");
                // Each port gets a magnitude trace and a phase trace, so totalTraces 2 gives 4
                // traces and totalTraces 4 gives 8.
                vNA.SetTraceCount(1, totalTraces * 2);
                // Only 2 selects the 2×2 layout; any other value selects 2×4 and the S33/S44
                // magnitude setup below.
                if (totalTraces == 2)
                {
                    ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
                    vNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C2);
                }
                else
                {
                    ReportActivity("Setting DUT Trace Display format to 2 rows and 4 columns...");
                    vNA.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C4);
                }
                ProgressBar += 3;
                // Traces 1 and 2 are always S11 and S22 magnitude; traces 3 and 4 are phase when
                // totalTraces is 2 and S33/S44 magnitude otherwise, and traces 5 to 8 are phase
                // only when it is 4.
                ReportActivity("Setting Trace 1 to Log Magnitude measurement mode...");
                vNA.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude);
                ReportActivity("Setting Parameter type trace 1 to S11...");
                vNA.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.S11);
                ReportActivity("Setting Trace 2 to Log Magnitude measurement mode...");
                vNA.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude);
                ReportActivity("Setting Parameter type trace 2 to S22...");
                vNA.SetMeasurementParameter(1, 2, Rendalor_MS46000x.MeasurementParameter.S22);
                Thread.Sleep(500);
                ProgressBar += 3;
                if (totalTraces == 2)
                {
                    ReportActivity("Setting Trace 3 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 3, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 3 to S11...");
                    vNA.SetMeasurementParameter(1, 3, Rendalor_MS46000x.MeasurementParameter.S11);
                    ReportActivity("Setting Trace 4 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 4, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 4 to S22...");
                    vNA.SetMeasurementParameter(1, 4, Rendalor_MS46000x.MeasurementParameter.S22);
                }
                else
                {
                    ReportActivity("Setting Trace 3 to Log Magnitude measurement mode...");
                    vNA.SetTraceFormat(1, 3, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude);
                    ReportActivity("Setting Parameter type trace 3 to S33...");
                    vNA.SetMeasurementParameter(1, 3, Rendalor_MS46000x.MeasurementParameter.S33);
                    ReportActivity("Setting Trace 4 to Log Magnitude measurement mode...");
                    vNA.SetTraceFormat(1, 4, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude);
                    ReportActivity("Setting Parameter type trace 4 to S44...");
                    vNA.SetMeasurementParameter(1, 4, Rendalor_MS46000x.MeasurementParameter.S44);
                }
                Thread.Sleep(500);
                ProgressBar += 3;
                if (totalTraces == 4)
                {
                    ReportActivity("Setting Trace 5 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 5, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 5 to S11...");
                    vNA.SetMeasurementParameter(1, 5, Rendalor_MS46000x.MeasurementParameter.S11);
                    ReportActivity("Setting Trace 6 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 6, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 6 to S22...");
                    vNA.SetMeasurementParameter(1, 6, Rendalor_MS46000x.MeasurementParameter.S22);
                    ReportActivity("Setting Trace 7 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 7, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 7 to S33...");
                    vNA.SetMeasurementParameter(1, 7, Rendalor_MS46000x.MeasurementParameter.S33);
                    ReportActivity("Setting Trace 8 to Phase measurement mode...");
                    vNA.SetTraceFormat(1, 8, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                    ReportActivity("Setting Parameter type trace 8 to S44...");
                    vNA.SetMeasurementParameter(1, 8, Rendalor_MS46000x.MeasurementParameter.S44);
                    Thread.Sleep(500);
                }
                // The spec table is loaded here so the helper below can work out the sweep span
                // and the point count.
                DataTable spec = new DataTable();
                base.GetSpecDataTable(adapter, ref spec);
                decimal rfStartFreq = 0, rfStopFreq = 0;
                // count restarts at zero and is passed by ref, so the value handed to Iterate is
                // whatever the helper leaves there, not the Stimulas entry.
                count = 0;
                rfStopFreq = GetTestPointsCountStartAndStopFrequency(vNA, spec, ref count, ref rfStartFreq);
                // The start and stop frequencies are divided by 1,000,000 here and in the
                // messages, so rfStartFreq and rfStopFreq are held in Hz.
                SetDUTDiscreteFrequencyListFilterLow(vNA, dr, spec, rfStartFreq / 1000000, rfStopFreq / 1000000, 1, count, "Parameter1");
                
                ProgressBar += 3;
                ReportActivity("Reading Start Frequency...");
                // The start frequency is read back from the instrument and replaces the helper's
                // value, so the limit segments begin where the instrument actually starts.
                rfStartFreq = vNA.GetStartFreq(1);
                ReportActivity("Reported Start Frequency is: " + (rfStartFreq / 1000000) + " MHz...");
            
                ReportActivity("Please wait 5 seconds to allow DUT to sweep through all traces...");
                // The pause lets a full sweep of all traces finish before each trace is stored as
                // its memory baseline.
                Thread.Sleep(5000);                
                float scale = YScale;
                double upperPhase = lowerLimitValue;
                string units = " dB...";
                // Runs over traces 1 to totalTraces*2. Each trace's current data becomes its
                // memory, and the display shows data divided by memory, so an unmoved setup reads
                // near zero.
                for (int trace = 1; trace < (totalTraces * 2) + 1; trace++)
                {
                    ReportActivity("Setting Active trace to " + trace + "...");
                    vNA.SetActiveTrace(1, trace);
                    Thread.Sleep(500);
                    ReportActivity("Storing Current trace to memory...");
                    vNA.StoreTraceToMemory(1);
                    ReportActivity("Setting trace Math operation to division...");
                    vNA.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);
                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    vNA.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);
                    // Because && binds tighter than ||, this reads (totalTraces == 4 && trace < 5)
                    // || trace < 3. With totalTraces 2, traces 1–2 take magnitude settings and 3–4
                    // phase; with 4, traces 1–4 take magnitude settings and 5–8 phase.
                    if (totalTraces == 4 && trace < 5 || (trace < 3))
                    {
                        scale = YScale;
                        upperPhase = lowerLimitValue;
                        units = " dB...";
                    }
                    if ((totalTraces == 2 && trace > 2) || (trace > 4))
                    {
                        scale = YScale_phase;
                        upperPhase = upperLimitValue;
                        units = " deg...";
                    }
                    // scale, upperPhase and units carry over from the previous pass when neither
                    // condition above matches.
                    ReportActivity("Setting Trace " + trace + " magnitude Y scale to " + scale.ToString(locale) + units);
                    vNA.SetTracePerDivScale(1, trace, scale);
                    ReportActivity("Setting Trace " + trace + " Reference Level to " + refLevel.ToString(locale) + units);
                    vNA.SetTraceReferenceLevel(1, trace, refLevel);
                    ReportActivity("Setting Trace " + trace + " reference position to graticule " + reference.ToString(locale) + "...");
                    vNA.SetTraceReferencePosition(1, trace, reference);
                    ReportActivity("Clear current Limit segment...");
                    // Old segments are cleared first so that each trace ends with exactly one
                    // upper and one lower segment.
                    vNA.ClearLimitsOnActiveTrace(1);
                    ReportActivity("Add Segment Upper range: " + (rfStartFreq / 1000000) + " to " + (rfStopFreq / 1000000) + " MHz...");
                    ReportActivity("Set Segment limits: " + upperPhase + " to " + upperPhase + units);
                    // The limits are flat across the span and mirror each other. For example, a
                    // magnitude limit of 0.5 in Stimulas index 7 gives +0.5 above and −0.5 below;
                    // phase traces use index 8 the same way.
                    vNA.AddLimitSegmentUpper(1, rfStartFreq, rfStopFreq, (double)upperPhase, (double)upperPhase);
                    ReportActivity("Add Segment Lower range: " + (rfStartFreq / 1000000) + " to " + (rfStopFreq / 1000000) + " MHz...");
                    ReportActivity("Set Segment limits: " + (-upperPhase) + " to " + (-upperPhase) + units);
                    vNA.AddLimitSegmentLower(1, rfStartFreq, rfStopFreq, -(double)upperPhase, -(double)upperPhase);
                    ReportActivity("Turning On Limits Display...");
                    vNA.SetLimitDisplayState(1, Rendalor_MS46000x.State.ON);
                    ReportActivity("Turning On Limits Test...");
                    Thread.Sleep(1000);
                }
                // Cancel aborts the test; No leaves enableSave false, which makes Iterate report
                // FAIL whatever it measures.
                MsgBoxResult Answer = base.ShowTestPrompt(2, MsgBoxStyle.YesNoCancel);
                if (Answer == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Mechanical Stability Test...");
                }
                enableSave = false;
                if (Answer == MsgBoxResult.Yes)
                {
                    enableSave = true;
                }
                ProgressBar += 3;                
                // Iterate unboxes these as Rendalor_MS46000x, bool, int and decimal at indices 0
                // to 3; unboxing needs the exact type, so changing the type or order of any value
                // breaks that step.
                args.Add(vNA);
                args.Add(enableSave);
                args.Add(count);
                args.Add(rfStopFreq);
                res = ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {                
                // On abort or error the local instrument goes to TurnOffVnaAndClose by ref, and
                // nothing has been added to args yet.
                TurnOffVnaAndClose(ref vNA, 1);
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {                
                TurnOffVnaAndClose(ref vNA, 1);
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                ProgressBar = 0;
            }
            return (int)res;
        }

        /// <summary>
        /// Takes one held sweep on the trace named by Stimulas index 9 and builds the frequency
        /// axis from the database test points. It records the point with the largest absolute value
        /// and passes only if that peak is within UpperLimit and the operator said Yes during
        /// Initialize.
        /// </summary>
        public int MechanicalStability_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            // These casts run before the try, so a missing or wrongly typed args entry throws out
            // of the method instead of becoming EXCEPTION.
            Rendalor_MS46000x vNA = (Rendalor_MS46000x)args[0];
            bool enableSave = (bool)args[1];
            int count = (int)args[2];
            decimal rfStopFreq = (decimal)args[3];
            try
            {
                ProgressBar = 5;
                DataRow dr = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas");
                if (dr == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                String[] splitParameter = Strings.Split(dr["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Index 9 of the same Stimulas list chooses which baseline-divided trace this
                // measurement reads.
                int trace = Convert.ToInt32(splitParameter[9].Trim());
                ProgressBar += 3;
                String sTestDescription = dr["TestDescription"].ToString();
                string sMeasurementDescription = dr["MeasurementDescription"].ToString();
                string measType = "Phase";
                string units = "(deg)";
                // The check is case-insensitive because of ToUpper: any Measurement text
                // containing "mag" gives Mag and dB, and everything else is treated as phase in
                // degrees.
                if (dr["Measurement"].ToString().ToUpper().Contains("MAG"))
                {
                    measType = "Mag";
                    units = "(dB)";
                }
                double lowerLimitValue = Convert.ToDouble(dr["LowerLimit"]);
                double upperLimitValue = Convert.ToDouble(dr["UpperLimit"]);
                DataTable testPoints = new DataTable();
                if (!adapter.GetTestPoints(ref testPoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }
                if (testPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }
                List<double> dFreqList = new List<double>();
                int cnt = 0;
                decimal rfFreq, dPoints = 0;
                // At most count rows are read: cnt rises after each row and the loop breaks once
                // cnt reaches count. For example, count 3 reads rows 0 to 2, and a count of 0 or
                // less still reads one row. Rows above rfStopFreq × 1,000,000 Hz are skipped but
                // still counted.
                foreach (DataRow testPoint in testPoints.Rows)
                {
                    rfFreq = 0;
                    dPoints = GetFrequencyInHertz(ref rfFreq, testPoint, "Parameter1");
                    if (dPoints <= rfStopFreq * 1000000)
                    {
                        // Stored in MHz, to match the axis used for reporting and for the saved
                        // file.
                        dFreqList.Add((double)(dPoints / 1000000));
                    }
                    cnt++;
                    if (cnt > count - 1)
                    {
                        break;
                    }
                }
                double[] dFrequencyArray = dFreqList.ToArray();
                ReportActivity("Setting Active trace to " + trace + "...");
                vNA.SetActiveTrace(1, trace);
                Thread.Sleep(500);
                ReportActivity("Setting DUT to Hold mode...");
                // Hold stops free-running sweeps, so the data read below comes from the single
                // triggered sweep.
                vNA.SetHoldFunction(1,VectorNetworkAnalyzer_Base.HoldMode.Hold);
            
                double dMagPhaseValue = 0;
                double dFrequency = 0;
                ProgressBar += 5;
                List<double> upperLimitArray = new List<double>();
                List<double> lowerLimitArray = new List<double>();
                // Stays all zeros unless some point is non-zero, because the copy below only
                // happens when a peak was found.
                double[] measTrace = new double[dFreqList.Count];
                // The loop body runs once, with i always 0, so the limit arrays get exactly one
                // entry per frequency.
                for (int i = 0; i < 1; i++)
                {              
                    ReportActivity("Triggering Sweep..");
                    vNA.TriggerSweep();
                    Thread.Sleep(500);
                    ReportActivity("Retrieving trace data ...");
                    string unit = string.Empty;
                    // The number of points requested matches the filtered frequency list, so index
                    // j lines up with dFrequencyArray[j].
                    double[] MeasuredArray = vNA.GetTraceData(1, dFreqList.Count, ref unit);
                    #region 
                    bool enableAssignArray = false;
                    // Each value is rounded to 3 places, then compared by absolute value against
                    // the peak so far, which starts at 0. For example, −0.2, 0.35, −0.4 give a
                    // peak of −0.4 at the third frequency, keeping its sign.
                    for (int j = 0; j < dFreqList.Count; j++)
                    {
                        MeasuredArray[j] = Math.Round(MeasuredArray[j],3);
                        if (Math.Abs(MeasuredArray[j]) > Math.Abs(dMagPhaseValue))
                        {
                            dMagPhaseValue = MeasuredArray[j];
                            dFrequency = dFrequencyArray[j];
                            enableAssignArray = true;
                        }
                        if (i == 0)
                        {
                            upperLimitArray.Add(upperLimitValue);
                            lowerLimitArray.Add(lowerLimitValue);
                        }
                    }
                    if (enableAssignArray)
                    {
                        Array.Copy(MeasuredArray, measTrace, dFreqList.Count);
                    }
                    #endregion

                }
                ReportActivity("Setting DUT to continuous sweep...");
                // Continuous sweep is restored before reporting, so the instrument is free-running
                // again even if a later report or save throws.
                vNA.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous);
                this.ReportData(sTestDescription + " (" + sMeasurementDescription + ")", dFrequencyArray, measTrace, upperLimitArray.ToArray(), lowerLimitArray.ToArray(), "", "");
                ReportActivity("Storing Trace data to measurement file...");
                base.SaveTraceToText(measurementFileName, "Frequency (MHz)", dFrequencyArray, measType, measTrace, "Upper Limit", upperLimitArray.ToArray(), "Lower Limit", lowerLimitArray.ToArray());
                // Only UpperLimit is used in the pass test, against the peak's absolute value;
                // LowerLimit only appears in the report and file. For example, a limit of 0.5 and
                // a peak of −0.4 pass only if enableSave is true.
                if (Math.Abs(dMagPhaseValue) <= upperLimitValue && enableSave != false)
                {
                    res = ReturnCode.PASS;
                }
                else
                {
                    res = ReturnCode.FAIL;
                }
                ProgressBar = 95;
                DataTable specTable = null;
                // The signed peak is saved as the value, with its units, and its frequency in MHz;
                // a peak of 0 leaves the frequency at 0.
                this.SaveResultsIntoDatabase(Convert.ToBoolean(res), dMagPhaseValue, dMagPhaseValue + " " + units, dFrequency, dFrequency + " MHz", measurementFileName,ref specTable);
            }
            catch (ThreadAbortException)
            {
                
                // The helper receives the instrument by ref, so the local may be changed by it;
                // Terminate still reads its own copy from args.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vNA, 1);
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vNA, 1);
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                ProgressBar = 100;
            }
            return (int)res;
        }

        /// <summary>
        /// Only marks progress and returns PASS; the finally block always returns the instrument to
        /// continuous sweep and closes its session through the shared helper.
        /// </summary>
        public int MechanicalStability_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode res = ReturnCode.NotPerformed;
            Rendalor_MS46000x vNA = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;

                res = ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                res = ReturnCode.NotPerformed;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                res = ReturnCode.EXCEPTION;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vNA, 1);
                ProgressBar = 0;
            }
            return (int)res;
        }

        /// <summary>
        /// Same reflective entry as the other tests, using this method's own name as the prefix for
        /// its step methods.
        /// </summary>
        public int MechanicalStability_1Port()
        {
            object vernif = this;
            return base.MultipleMeasurements(ref vernif, MethodInfo.GetCurrentMethod().Name);
        }


    }
}
