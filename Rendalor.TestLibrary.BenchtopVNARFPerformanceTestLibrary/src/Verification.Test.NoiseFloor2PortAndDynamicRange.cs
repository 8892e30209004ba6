/*
 * Runs noise-floor and dynamic-range verification on a vector network analyzer. Each test is a
 * trio of Initialize, Iterate and Terminate methods that share data through the args list.
 * NoiseFloor_2Port_Initialize configures the analyzer, averages several held sweeps per trace in
 * linear power, and appends a trace-by-point dB array and the point count.
 * NoiseFloor_2Port_Iterate reads these back, limit-checks the in-range database test points of one
 * trace, and records the lowest value. DynamicRange_Initialize sums stored max-power and
 * noise-floor results point by point, and DynamicRange_Iterate checks those sums against one lower
 * limit. Each stage returns a ReturnCode as int, and the Iterate stages return
 * default(ReturnCode), the enum's zero value, when a limit fails.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using Microsoft.VisualBasic;
using Rendalor;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification
        : Common
    {
        /// <summary>
        /// Opens the analyzer, applies the trace, scale, smoothing, IF bandwidth and power setup,
        /// then takes numSweeps held sweeps and reduces them to one dB value per trace point. On
        /// success it appends two entries to args, in the order NoiseFloor_2Port_Iterate reads
        /// them, and returns QuitCode. Any exception is reported and mapped to an error code, and
        /// the finally block hands the analyzer reference back in every case.
        /// </summary>
        public int NoiseFloor_2Port_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;

            Rendalor_MS46000x analyzer = null;

            try
            {
                ProgressBar = 1;

                // Of this row, only the comma-separated Stimulas column is read by this method;
                // every test setting below is parsed from it.
                DataRow dataRow = this.GetSpecsRow(
                    "StartFreq" +
                    ",StartFreqUnits" +
                    ",StopFreq" +
                    ",StopFreqUnits" +
                    ",Measurement" +
                    ",TestDescription" +
                    ",MeasurementDescription" +
                    ",GroupDescription" +
                    ",Stimulas");

                // A missing spec row becomes an exception, so the general catch reports the
                // message and returns InvalidConditionErrorCode.
                if (dataRow == null)
                {
                    throw new System.NullReferenceException("Failed to get test specifications from Database");
                }

                // Extract stimulas from table
                string[] stimulas = Strings.Split(dataRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Stimulas layout used here: 0 point count, 1 Y scale, 2 reference level, 3
                // reference position, 4 smoothing aperture, 5 IF bandwidth, 6 power offset in dB,
                // 7 port power, 8 sweep count, 9 calibration file name. Items 0 to 9 must all be
                // present and parse, or the index or conversion throws into the catch.
                int numDataPoints = Convert.ToInt32(stimulas[0].Trim());
                float yScale = Convert.ToSingle(stimulas[1].Trim());
                float rlevel = Convert.ToSingle(stimulas[2].Trim());
                int rPosition = Convert.ToInt32(stimulas[3].Trim());
                float smoothingAperture = Convert.ToSingle(stimulas[4].Trim());
                long ifbw = Convert.ToInt64(stimulas[5].Trim());
                double powerOffset = Convert.ToDouble(stimulas[6].Trim());
                float testPort1Power = Convert.ToSingle(stimulas[7].Trim());
                int numSweeps = Convert.ToInt32(stimulas[8].Trim());
                string calFileName = Convert.ToString(stimulas[9].Trim());

                int lastIdx = stimulas.GetUpperBound(0);
                bool useFreq2 = false;
                string testFreq2SP1 = String.Empty;
                string testFreq2SP2 = String.Empty;

                // Items 14 and 15, when present, name the two S-parameters measured instead of S12
                // and S21. They must match MeasurementParameter member names, or Enum.Parse below
                // throws.
                if (lastIdx > 13)         // set if items present
                {
                    testFreq2SP1 = Convert.ToString(stimulas[14].Trim());
                    testFreq2SP2 = Convert.ToString(stimulas[15].Trim());
                    useFreq2 = true;
                }

                bool calOfSmoothing = false;
                int numCalPoints = 0;
                float calSmoothingAperatureVal = 0;
                // Item 16, when present, is a smoothing width in points. The aperture percentage
                // is then derived later from the analyzer's real point count, and until then
                // calSmoothingAperatureVal stays 0. Without item 16, the fixed aperture from item
                // 4 is used as is.
                if (lastIdx > 15)        // set if items present
                {
                    calOfSmoothing = true;
                    numCalPoints = Convert.ToInt32(stimulas[16].Trim());
                }
                else
                {
                    calSmoothingAperatureVal = smoothingAperture;
                }

                //Opens VNA and sets up what is common for all tests during initialization phase
                ProgressBar += 3;
                // Cancelling the operator prompt throws OperationCanceledException, which the
                // general catch reports as InvalidConditionErrorCode before any instrument is
                // contacted.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new System.OperationCanceledException();
                }

                // Interface type and address come from devInfo. The finally block receives
                // analyzer by ref whether or not this constructor was reached, so it may still be
                // null there.
                analyzer = new Rendalor_MS46000x(
                    (InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                    devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                analyzer.OpenSession(900000, false, true, true);
                ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                analyzer.Preset(false);

                // For each trace turn off smoothing then turn it on to very low value. This is
                // to not fool the analyzer into thinking that it was just calibrated. This will stop
                // the SFP port from getting disabled by the OS since calibration does not suddenly
                // occur after the battery of verification tests have completed
                ReportActivity("Turning smoothing on then off for each trace to band aid a FW bug that kills the SFP...");
                // Traces 1 and 2 of channel 1 are switched on at calSmoothingAperatureVal, which
                // is still 0 here when item 16 was given. After a one-second wait, both are
                // switched back off at aperture 0.
                for (int i = 1; i < 3; i++)
                {
                    analyzer.SetSmoothingAperture(1, i, calSmoothingAperatureVal);
                    analyzer.SetSmoothingState(1, i, InstrumentObject.State.ON);
                }
                System.Threading.Thread.Sleep(1000);
                for (int i = 1; i < 3; i++)
                {
                    analyzer.SetSmoothingAperture(1, i, 0);
                    analyzer.SetSmoothingState(1, i, InstrumentObject.State.OFF);
                }

                // Recall saved cal file from the VNA 
                ReportActivity("Recalling Calibration data file on internal disk. Location and file name = " + calFileName);
                // Recalls the named calibration first, so the correction state checked next
                // reflects that file. If the state reads OFF, the operator is told and the test is
                // cancelled before any measurement.
                analyzer.RecallCalibrationFile(calFileName);

                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State calState = analyzer.GetCorrectionsCalibrationState(1);
                if (calState == InstrumentObject.State.OFF)
                {
                    ShowExecMessage("Dut Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit", MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("DUT Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit");
                }

                // The analyzer's point count replaces item 0 of Stimulas, so the result arrays and
                // the count handed to Iterate match what GetTraceData returns.
                numDataPoints = (int)analyzer.GetSweepPoint(1);
                ReportActivity("DUT reports datapoint count = " + numDataPoints + "...");

                if (calOfSmoothing)
                {
                    ReportActivity("Compute smoothing percentage to yield: " + numCalPoints + " points on the VNA smoothing window...");
                    // Depends on numDataPoints from the analyzer, so it must come after
                    // GetSweepPoint; the result is used for every later smoothing step.
                    calSmoothingAperatureVal = ComputeSmoothingPercentageFromSmoothingPoints(numDataPoints, numCalPoints);
                    ReportActivity("Completed VNA smoothing will be set to: " + calSmoothingAperatureVal + " %...");
                }
                ProgressBar += 10;


                bool isVectorSweep = false;
                ReportActivity("Checking Dut Sweep Type...");
                // A segmented (FSEGMent) sweep makes every IF bandwidth change below run once per
                // segment. The same flag is passed as the last argument to SetDUTPower.
                if (analyzer.GetSweepType(1) == Rendalor_MS46000x.SweepType.FSEGMent)
                {
                    isVectorSweep = true;
                }

                // Trace i+1 measures tracesToSet[i], so this order fixes which row of dispPow each
                // parameter lands in. Iterate picks the row as item 10 of Stimulas minus one.
                string[] tracesToSet = { "S12", "S21" };
                if (useFreq2)
                {
                    tracesToSet[0] = testFreq2SP1;
                    tracesToSet[1] = testFreq2SP2;
                }

                ReportActivity("Setting DUT Trace count to " + tracesToSet.Length + " ...");
                analyzer.SetTraceCount(1, tracesToSet.Length);

                ReportActivity("Setting DUT Trace Display format to 2 rows and 1 columnm...");
                analyzer.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                for (int i = 0; i < tracesToSet.Length; i++)
                {
                    ReportActivity("Setting Trace " + (i + 1) + " SParameter type to " + tracesToSet[i] + "...");
                    analyzer.SetMeasurementParameter(1, i + 1,
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), tracesToSet[i]));
                }

                ReportActivity(
                    "For each trace, Set Y Scale to " + yScale + " dB" +
                    ", Ref Level to " + rlevel + " dB" +
                    ", Ref Position to " + rPosition + " dB...");
                // Analyzer trace numbers are 1-based, so these loops run from 1 to Length
                // inclusive, while the array loops elsewhere start at 0.
                for (int i = 1; i < tracesToSet.Length + 1; i++)
                {
                    analyzer.SetTracePerDivScale(1, i, yScale);
                    analyzer.SetTraceReferenceLevel(1, i, rlevel);
                    analyzer.SetTraceReferencePosition(1, i, rPosition);
                }

                ReportActivity("Set Smoothing for each trace to " + calSmoothingAperatureVal + " and turn On...");
                for (int i = 1; i < tracesToSet.Length + 1; i++)
                {
                    analyzer.SetSmoothingAperture(1, i, calSmoothingAperatureVal);
                    analyzer.SetSmoothingState(1, i, InstrumentObject.State.ON);
                }

                ReportActivity("Setting DUT Trace averaging to OFF...");
                analyzer.SetAverageState(1, InstrumentObject.State.OFF);
                ProgressBar += 5;

                int numPorts = analyzer.GetPortCount();
                int numSegs = analyzer.GetFrequencySegmentCount(1);

                // Setup runs at 1000 Hz IF bandwidth. The configured ifbw from item 5 applies only
                // to the measurement sweeps, and 1000 Hz is restored afterwards. On a segmented
                // sweep, the port power calls repeat on every segment pass with the same values.
                // Ports 3 and 4 get power only when the analyzer reports more than two ports.
                if (isVectorSweep)
                {
                    for (int i = 1; i < numSegs + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to 1000 Hz...");
                        analyzer.SetIFBW(1, i, 1000);

                        SetDUTPower(analyzer, 1, 1, testPort1Power, true);
                        SetDUTPower(analyzer, 1, 2, testPort1Power, true);

                        if (numPorts > 2)
                        {
                            SetDUTPower(analyzer, 1, 3, testPort1Power, true);
                            SetDUTPower(analyzer, 1, 4, testPort1Power, true);
                        }
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to 1000 Hz...");
                    analyzer.SetIFBW(1, 1000);

                    SetDUTPower(analyzer, 1, 1, testPort1Power, false);
                    SetDUTPower(analyzer, 1, 2, testPort1Power, false);
                    if (numPorts > 2)
                    {
                        SetDUTPower(analyzer, 1, 3, testPort1Power, false);
                        SetDUTPower(analyzer, 1, 4, testPort1Power, false);
                    }
                }
                ProgressBar += 3;

                // Hold stops free running, so each TriggerSweep starts a single sweep. One sweep
                // is taken here before smoothing is cycled off for three seconds and back on at
                // the chosen aperture.
                ReportActivity("Setting DUT to Sweep mode to Hold...");
                analyzer.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);

                ReportActivity("Triggering Sweep..");
                analyzer.TriggerSweep();
                System.Threading.Thread.Sleep(500);

                ReportActivity("Set Smoothing for each trace to 0 and turn OFF...");
                for (int i = 1; i < tracesToSet.Length + 1; i++)
                {
                    analyzer.SetSmoothingAperture(1, i, 0);
                    analyzer.SetSmoothingState(1, i, InstrumentObject.State.OFF);
                }
                System.Threading.Thread.Sleep(3000);
                ReportActivity("Set Smoothing for each trace to " + calSmoothingAperatureVal + " and turn ON...");
                for (int i = 1; i < tracesToSet.Length + 1; i++)
                {
                    analyzer.SetSmoothingAperture(1, i, calSmoothingAperatureVal);
                    analyzer.SetSmoothingState(1, i, InstrumentObject.State.ON);
                }

                if (isVectorSweep)
                {
                    for (int i = 1; i < numSegs + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                        analyzer.SetIFBW(1, i, ifbw);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                    analyzer.SetIFBW(1, ifbw);
                }
                ProgressBar += 3;

                // Rows are traces and columns are analyzer points. pow accumulates linear power
                // sums, and new arrays start at zero, so the first sweep adds to 0.
                double[,] pow = new double[tracesToSet.Length, numDataPoints];
                double[,] dispPow = new double[tracesToSet.Length, numDataPoints];

                // Each pass triggers one sweep and waits 500 ms before reading every trace.
                // GetTraceData must return at least numDataPoints dB values, or indexing tempPow
                // throws into the catch.
                for (int i = 0; i < numSweeps; i++)
                {
                    ReportActivity("Triggering Sweep " + (i + 1) + " of " + numSweeps + ". Sweep will take a while..");
                    analyzer.TriggerSweep();
                    System.Threading.Thread.Sleep(500);

                    for (int j = 0; j < tracesToSet.Length; j++)
                    {
                        ReportActivity("Setting Active trace to " + (j + 1) + "...");
                        analyzer.SetActiveTrace(1, j + 1);

                        ReportActivity("Retrieving trace data ...");
                        string pdem = "";
                        double[] tempPow = analyzer.GetTraceData(1, numDataPoints, ref pdem);

                        ReportActivity("Converting each trace point to linear, square it, and add to previous sweep to create sum of squares ...");
                        for (int k = 0; k < numDataPoints; k++)
                        {
                            // Converts the dB point to linear amplitude and adds its square. For
                            // -100 dB: 10^(-100/20) = 1e-5, squared 1e-10, added to that point's
                            // running sum.
                            double linPow = Math.Pow(10.0, (tempPow[k] / 20.0));
                            pow[j, k] = pow[j, k] + Math.Pow(linPow, 2);
                        }
                    }

                    ProgressBar += 2; // called in loop to update gui as app works
                }

                ReportActivity("For each trace point, find square root of sum of squares, convert to log and add " + powerOffset + " dB Power Offset...");
                for (int i = 0; i < tracesToSet.Length; i++)
                {
                    for (int j = 0; j < numDataPoints; j++)
                    {
                        // Dividing by numSweeps and taking the square root gives the RMS
                        // amplitude, which goes back to dB with the sign dropped by Math.Abs.
                        // Example with two sweeps at -100 dB: sum 2e-10, /2 = 1e-10, sqrt 1e-5,
                        // 20*log10 = -100, abs gives 100, plus an offset of 2 gives 102.
                        double sqrptpow = Math.Sqrt(pow[i, j] / numSweeps);

                        double tempDispPow = Math.Abs(20.0 * Math.Log10(sqrptpow));
                        dispPow[i, j] = tempDispPow + powerOffset;
                    }
                }

                // Returns IF bandwidth to 1000 Hz and the channel to continuous sweep before
                // handing results back.
                if (isVectorSweep)
                {
                    for (int i = 1; i < numSegs + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to 1000 Hz...");
                        analyzer.SetIFBW(1, i, 1000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to 1000 Hz...");
                    analyzer.SetIFBW(1, 1000);
                }

                ReportActivity("Setting DUT to continuous sweep mode...");
                analyzer.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.CONT);
                ProgressBar += 3;

                // Order matters: Iterate casts args[0] to double[,] and args[1] to int.
                args.Add(dispPow);
                args.Add(numDataPoints);

                retVal = ReturnCode.QuitCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // A thread abort maps to InternalErrorCode without reporting a message.
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                // close session in all cases
                this.ReturnVNAToContinuousSweepCloseDUTSession(ref analyzer, 1);
            }

            return (int)retVal;
        }

        /// <summary>
        /// Takes the dB array and point count from args and selects one trace by item 10 of
        /// Stimulas. It walks the database test points in order, pairing the nth row with the nth
        /// analyzer point. Rows inside start/stop are recorded with their limits. The lowest value
        /// is the worst case, and any point outside its limits turns the result into the zero
        /// ReturnCode. The trace is then written to the measurement file, plotted and saved to the
        /// database.
        /// </summary>
        public int NoiseFloor_2Port_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;

            // These casts run before the try, so a missing or mistyped args entry throws to the
            // caller instead of becoming an error code.
            double[,] calPow = (double[,])args[0];
            int numDataPoints = (int)args[1];
            try
            {
                ProgressBar = 5;

                DataRow dataRow = this.GetSpecsRow(
                    "StartFreq" +
                    ",StartFreqUnits" +
                    ",StopFreq" +
                    ",StopFreqUnits" +
                    ",Measurement" +
                    ",TestDescription" +
                    ",MeasurementDescription" +
                    ",Stimulas" +
                    ",SParameter");

                if (dataRow == null)
                {
                    throw new System.NullReferenceException("Failed to get test specifications from Database");
                }

                // Extract stimulas from table
                string[] stimulas = Strings.Split(dataRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Item 10 is the 1-based trace number: 1 selects the first entry of tracesToSet
                // and 2 the second. Any other value makes calPow indexing throw into the catch.
                int sParamPort = Convert.ToInt32(stimulas[10].Trim());

                int lastIdx = stimulas.GetUpperBound(0);
                bool useFreq2 = false;
                // Item 11 is parsed with Convert.ToBoolean, so it must read True or False,
                // ignoring case. When true, every point gets the same limits: LowerLimit from the
                // spec row and a fixed upper limit of 160.
                if (lastIdx > 10)        // set if available
                {
                    useFreq2 = Convert.ToBoolean(stimulas[11].Trim());
                }

                // When item 11 is false, these starting values are never used, since limits then
                // come from each test-point row.
                double lclSpec = double.MaxValue;
                double uclSpec = double.MinValue;
                if (useFreq2)
                {
                    lclSpec = Convert.ToDouble(dataRow["LowerLimit"]);
                    uclSpec = 160.0;
                }

                // This value is used when creating plot file legend since we remove units for plotting purposes and it now gets removed from measurement unit
                string refPlaneUnit = "dBm";
                // Item 12 is appended directly to the worst-case value for the database text. For
                // example, 102.5 and dBm give 102.5dBm, with no space.
                if (lastIdx > 11)        // set if available
                {
                    refPlaneUnit = Convert.ToString(stimulas[12].Trim());
                }

                // Value to user rename measurement legend in the produced plot
                string mLegend = "Noise Floor (dBm)";
                // Item 13 heads the measurement column in the file and names the data series in
                // the activity log.
                if (lastIdx > 12)        // set if available
                {
                    mLegend = Convert.ToString(stimulas[13].Trim());
                }

                // Get starting and stopping frequency for test in Hertz
                decimal startFreq = 0;
                // GetFrequencyInHertz gives the bounds in Hz. Parameter1 is multiplied by 1e6
                // below, so test points are treated as MHz: a 50 MHz point becomes 50,000,000 and
                // is kept if it lies within these bounds, inclusive.
                Decimal startFreqHzM = GetFrequencyInHertz(ref startFreq, dataRow, "StartFreq");

                decimal stopFreq = 0;
                Decimal stopFreqHzM = GetFrequencyInHertz(ref stopFreq, dataRow, "StopFreq");

                ProgressBar += 3;

                // External recorded test description and measurement ID
                string recordDescription = dataRow["TestDescription"].ToString();
                string measurementDescription = dataRow["MeasurementDescription"].ToString();

                DataTable dataTable = new DataTable();
                // A failed query and an empty table both throw into the catch, so the loop below
                // always has at least one row.
                if (adapter.GetTestPoints(ref dataTable, testID) == false)
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new System.NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                // If datatable does not have any rows then there are no test point entries for this test, exit test
                if (dataTable.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new System.NullReferenceException("No tests points available for test in database.");
                }
                ProgressBar += 10;


                // Create arrays the size of number of database testpoints for plot and limit vectors
                // variable to contain the frequency value at marker value

                double finalResult = double.MaxValue;
                double finalFreq = 0;
                double freqReport = 0;
                double freqReportMHz = 0;
                int indx = 0;
                int indxProcessed = 0;
                ProgressBar += 5;
                List<double> freqVal = new List<double>();
                List<double> returnData = new List<double>();
                List<double> upperLimit = new List<double>();
                List<double> lowerLimit = new List<double>();

                ReportActivity("Generating band " + mLegend + " data and determine worst case result...");
                ProgressBar += 10;

                // The first row's Parameter1Unit becomes the suffix of the frequency column
                // heading and of the frequency text saved to the database.
                string decimalPrecision = Convert.ToString(dataTable.Rows[0]["Parameter1Unit"]);
                Rendalor.TestLibrary.Common.GenericTestClass.ReturnCode testResult = ReturnCode.QuitCode;
                // indx advances for every row, in range or not, so row n is always paired with
                // calPow column n. indxProcessed counts only kept rows and indexes the limit
                // lists, which grow with them.
                foreach (DataRow aRow in dataTable.Rows)
                {
                    // convert frequency entries from decimal to Double (same as soft data) and test size same
                    Decimal frequency = Convert.ToDecimal(aRow["Parameter1"]);
                    if ((startFreqHzM <= frequency * 1000000) && (stopFreqHzM >= frequency * 1000000))
                    {
                        freqReportMHz = System.Math.Round((double)frequency, 6);
                        freqVal.Add(freqReportMHz);

                        freqReport = System.Math.Round(calPow[sParamPort - 1, indx], 2);
                        returnData.Add(freqReport);

                        if (useFreq2)           // then spec for both points are static
                        {
                            upperLimit.Add(uclSpec);
                            lowerLimit.Add(lclSpec);
                        }
                        else    // default normal condition
                        {
                            upperLimit.Add(Convert.ToDouble(aRow["TestPointTestSpecUpperLimit"]));
                            lowerLimit.Add(Convert.ToDouble(aRow["TestPointTestSpecLowerLimit"]));
                        }

                        // find worst case point in this subset of points
                        if (freqReport < finalResult)
                        {
                            finalResult = freqReport;
                            finalFreq = freqReportMHz;
                        }

                        // determini pass fail for this set
                        if (
                            (freqReport > upperLimit[indxProcessed]) ||
                            (freqReport < lowerLimit[indxProcessed]))
                        {
                            // Limits are inclusive, so a point equal to a limit passes. The result
                            // is never reset, so one failing point fails the whole test.
                            testResult = default(ReturnCode);
                        }

                        indxProcessed++; // increment array of processed points
                    }

                    // With numDataPoints = 3 and five rows, rows 0, 1 and 2 are read, then indx
                    // reaches 3, which is greater than 2, so the loop stops.
                    indx++; // increment frequency stimulus point

                    // exit prematurely if there are more stop points then there are overall points 
                    // this condition occurs when test point database says there is X datapoints  but
                    // VNA setup said number of points if different, make assumption limit points are correct
                    if (indx > numDataPoints - 1)
                        break;
                }
                ProgressBar += 10;

                ReportActivity("Storing Trace data to measurement file...");
                // All four columns have equal length, because each kept row adds exactly one entry
                // to each list.
                SaveTraceToText(
                    measurementFileName,
                    "Frequency " + decimalPrecision,
                    freqVal.ToArray(),
                    mLegend,
                    returnData.ToArray(),
                    "UpperLimit",
                    upperLimit.ToArray(),
                    "LowerLimit",
                    lowerLimit.ToArray());

                // transfer plotting data to GUI 
                ReportData(recordDescription + " (" + measurementDescription + ")", freqVal.ToArray(), returnData.ToArray(),
                    upperLimit.ToArray(), lowerLimit.ToArray(), "", "");
                System.Threading.Thread.Sleep(2000);  // finish getting the file locks so the graph can render


                ProgressBar = 95;

                // Comparing test result the in the database and log measurement results
                {
                    DataTable returnMeasurement = null;
                    // Convert.ToBoolean converts the ReturnCode's numeric value, so the zero
                    // failure value is stored as false.
                    this.SaveResultsIntoDatabase(
                        Convert.ToBoolean(testResult), finalResult, finalResult + refPlaneUnit,
                        finalFreq, finalFreq + " " + decimalPrecision,
                        measurementFileName, ref returnMeasurement, false);     // worst case mode

                    // The value returned is either QuitCode or default(ReturnCode), unless an
                    // exception replaced it.
                    retVal = testResult;
                }
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                // Runs even after an error, so progress always ends at 100.
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Only moves the progress indicator and returns QuitCode; the finally block leaves it at
        /// 0.
        /// </summary>
        public int NoiseFloor_2Port_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;
            try
            {

                ProgressBar = 98;


                retVal = ReturnCode.QuitCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Passes this object and the name DynamicRange, taken from reflection, to
        /// MultipleMeasurements. The three methods below share that name as prefix, and renaming
        /// this method changes the string passed.
        /// </summary>
        public int DynamicRange()
        {
            object obj = this;
            return base.MultipleMeasurements(ref obj, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Fetches the latest noise-floor measurement file and the max-power test-point results
        /// from the database, checks that their point counts match, and adds them point by point
        /// less a stimulus value. It appends the sums and their Hz frequencies to args for
        /// DynamicRange_Iterate. No instrument session is opened.
        /// </summary>
        public int DynamicRange_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;
            try
            {
                ProgressBar = 1;

                DataRow dataRow = this.GetSpecsRow(
                    "StartFreq" +
                    ",StartFreqUnits" +
                    ",StopFreq" +
                    ",StopFreqUnits" +
                    ",Measurement" +
                    ",TestDescription" +
                    ",MeasurementDescription" +
                    ",GroupDescription" +
                    ",Stimulas" +
                    ",SParameter");

                if (dataRow == null)
                {
                    throw new System.NullReferenceException("Failed to get test specifications from Database");
                }

                // Extract stimulas from table
                string[] stimulas = Strings.Split(dataRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);

                // Stimulas layout here: 1 is subtracted from each sum, 2 and 5 identify the
                // test-point query, 3 is the number of test points to query, and 4 and 6 identify
                // the measurement-file query.
                double testStim = Convert.ToDouble(stimulas[1].Trim());
                string noiseFloorTestDescription = Convert.ToString(stimulas[2].Trim());
                int numDataPoints = Convert.ToInt32(stimulas[3].Trim());
                string maxPwrMeasureDescription = Convert.ToString(stimulas[4].Trim());
                string maxPwrTestDescription = Convert.ToString(stimulas[5].Trim());
                string maxPwrMeasurementDescription = Convert.ToString(stimulas[6].Trim());

                string sParam = dataRow["SParameter"].ToString();
                // Takes the last character of SParameter as the port, so S21 gives 1 and test
                // names become 1_P1, 2_P1, and so on. Only a single digit is read.
                int drPort = Convert.ToInt32(sParam.Substring(sParam.Length - 1, 1));
                ProgressBar += 3;

                // Extract Noise Floor Max Power
                ReportActivity("Extracting Noise Floor test data from Database...");
                System.IO.StringReader sr = null;
                string theData = "";
                // A missing stored result cancels the test with a reported error, so this method
                // depends on an earlier run having stored its file.
                if (!adapter.GetMeasurementFileResultLatest(
                    devInfo.SerialNumber, devInfo.ModelNumber, maxPwrMeasureDescription,
                    sParam, maxPwrMeasurementDescription,
                    stationType, productStatus, ref theData, ""))
                {
                    ReportError("Result Data for Noise Floor test not found in Database for unit " + devInfo.SerialNumber +
                        ". Please make sure the Noise Floor tests have been run first. exit test..");
                    throw new System.OperationCanceledException("Result Data for Noise Floor test not found in Database for unit " + devInfo.SerialNumber);
                }

                double lastReadit = 0;
                List<double> returnNoiseFloorData = new List<double>();
                sr = new System.IO.StringReader(theData);
                // The first line is dropped as headers. For each later line, column 0 is kept in
                // lastReadit, which holds the final line's x after the loop, and column 1 is
                // appended. A line with fewer than two fields makes temp[1] throw.
                string aLine = sr.ReadLine();  // discard 1st line of data since its column headers
                do
                {
                    // File format x,y
                    aLine = sr.ReadLine();  // move down 1 new line
                    if (aLine != null)      // if not at the end of the file
                    {
                        // get x and y data from file
                        string[] temp = Strings.Split(aLine, ",", -1, CompareMethod.Binary);
                        lastReadit = Convert.ToDouble(temp[0]);
                        double readit = Convert.ToDouble(temp[1]);
                        returnNoiseFloorData.Add(readit);
                    }
                } while (aLine != null); // not at end of file
                sr.Close();
                sr = null;


                // Extract Max Power test  
                ReportActivity("Extracting Max Power test data from Database...");
                DataTable dataTable = new DataTable();
                List<double> returnMaxPFData = new List<double>();
                List<Decimal> followTestFreq = new List<decimal>();
                // Queries test points 1 to numDataPoints in turn. A failed query is only logged as
                // activity and the loop moves on, which can later cause the count check to fail.
                for (int i = 1; i < numDataPoints + 1; ++i) // iterate sparam 1 to N max test points
                {
                    string testName = i + "_P" + drPort;
                    if (!adapter.GetTestPointResultsLatest(
                        devInfo.SerialNumber, devInfo.ModelNumber, noiseFloorTestDescription,
                        testName, maxPwrTestDescription, stationType, productStatus, ref dataTable))
                    {
                        // not able to get results from database
                        // generic message for op 10 3 Port B or 20 3 Port B config
                        ReportActivity("Result data for Max Power test not found! Please make sure the required Max Power tests have been run first.  Note: for op.20 and frequency above 20 GHz test result is not expected to be found and this message should be ignored.");
                    }
                    else  // database has results for Max Power make sure it has results
                    {
                        foreach (DataRow aRow in dataTable.Rows)
                        {
                            decimal hzFreq = 0;
                            decimal followIt = GetFrequencyInHertz(ref hzFreq, aRow, "Parameter1");

                            // A row whose Hz frequency exceeds the file's last x ends both loops.
                            // For example, with numDataPoints 5 and a stop at i = 2, i is set to
                            // 5, break leaves the row loop, and ++i gives 6, which ends the outer
                            // loop.
                            if (hzFreq > (decimal)lastReadit) // max pwr and noise floor not the same size exit
                            {
                                i = numDataPoints; // exit for n
                                break;
                            }

                            // followTestFreq and returnMaxPFData grow together, so index n in each
                            // refers to the same row. DynamicRange_Iterate relies on this pairing.
                            followTestFreq.Add(followIt);

                            // Extract trace data from each row
                            double dbPow = Convert.ToDouble(aRow["Result"]);
                            returnMaxPFData.Add(dbPow);
                        }
                    }
                    dataTable = null;
                }


                // Counts must match exactly. A mismatch, such as a skipped test point, throws and
                // is reported through the general catch as InvalidConditionErrorCode.
                if (returnNoiseFloorData.Count != returnMaxPFData.Count)
                {
                    throw new System.IndexOutOfRangeException(
                        "The number of data points in database for the Max Power test do not match" +
                        Environment.NewLine +
                        "number of data points in database for Noise Floor" +
                        Environment.NewLine +
                        "Max Power database points = " + returnMaxPFData.Count + " : Noise Floor database points = " + returnNoiseFloorData.Count);
                }
                ProgressBar += 30;


                // calculate system dynamic range Max Power dB + - Noise Floor dB
                ReportActivity("Calculating System Dynamic Range from Max Power and Noise Floor Data...");
                List<double> returnSdr = new List<double>();
                int i2 = 0;
                foreach (double x in returnMaxPFData)
                {
                    double maxPwr = x;
                    // Pairs the values by position. For example, max power 8, noise floor 110 and
                    // stimulus 5 give 8 + 110 - 5 = 113.
                    double dndr = maxPwr + returnNoiseFloorData[i2] - testStim;  // includes Noise Floor and specification limit

                    returnSdr.Add(dndr);
                    i2++;
                }
                ProgressBar += 10;

                // Order matters: Iterate casts args[0] to List<double> and args[1] to
                // List<decimal> holding Hz.
                args.Add(returnSdr);
                args.Add(followTestFreq);
                retVal = ReturnCode.QuitCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }
        /// <summary>
        /// Filters the dynamic-range sums to the spec's start/stop range in Hz, records each in MHz
        /// with the single lower limit, and takes the lowest as worst case. It passes when that
        /// value is at least the limit, then writes the file, plots and saves the result.
        /// </summary>
        public int DynamicRange_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;

            // These casts run before the try, so a missing or mistyped args entry throws to the
            // caller.
            List<double> returnSdr = (List<double>)args[0];
            List<decimal> followTestFreq = (List<decimal>)args[1];

            try
            {
                ProgressBar = 5;

                DataRow dataRow = this.GetSpecsRow(
                    "StartFreq" +
                    ",StartFreqUnits" +
                    ",StopFreq" +
                    ",StopFreqUnits" +
                    ",Measurement" +
                    ",TestDescription" +
                    ",MeasurementDescription");

                if (dataRow == null)
                {
                    throw new System.NullReferenceException("Failed to get test specifications from Database");
                }


                // LCL spec for this test 
                double minDR = Convert.ToDouble(dataRow["LowerLimit"]);

                decimal startFreq = 0;
                Decimal startFreqHzM = GetFrequencyInHertz(ref startFreq, dataRow, "StartFreq");

                decimal stopFreq = 0;
                Decimal stopFreqHzM = GetFrequencyInHertz(ref stopFreq, dataRow, "StopFreq");

                ProgressBar += 3;

                // External recorded test description and measurement ID
                string recordDescription = dataRow["TestDescription"].ToString();
                string measurementDescription = dataRow["MeasurementDescription"].ToString();
                ProgressBar += 10;

                // Create arrays the size of number of database testpoints for plot and limit vectors
                // variable to contain the frequency value at marker value
                double finalResult = double.MaxValue;
                double finalFreq = 0;
                int indx = 0;

                ProgressBar += 5;
                List<double> freqVal_sdr = new List<double>();
                List<double> returnData_sdr = new List<double>();
                List<double> lowerLimit_sdr = new List<double>();

                ReportActivity("Generating band SDR data and determining worst case point...");
                ProgressBar += 10;

                // indx advances for every frequency, keeping returnSdr[indx] paired. Bounds are
                // inclusive Hz, and f / 1000000 converts to MHz: 2,500,000,000 Hz gives 2500.
                foreach (Decimal f in followTestFreq)
                {
                    if ((startFreqHzM <= f) && (stopFreqHzM >= f))
                    {
                        freqVal_sdr.Add(System.Math.Round((double)(f / 1000000), 6));
                        returnData_sdr.Add(System.Math.Round(returnSdr[indx], 2));
                        lowerLimit_sdr.Add(minDR);

                        // find worst case point in this subset of points
                        if (returnSdr[indx] < finalResult)
                        {
                            finalResult = System.Math.Round(returnSdr[indx], 2);
                            finalFreq = System.Math.Round((double)(f / 1000000), 6);
                        }
                    }
                    indx++; // increment frequency stimulus point
                }
                double[] freqVal_sdr_ARR = freqVal_sdr.ToArray();
                double[] returnData_sdr_ARR = returnData_sdr.ToArray();
                double[] lowerLimit_sdr_ARR = lowerLimit_sdr.ToArray();
                ProgressBar += 10;

                ReportActivity("Storing Trace data to measurement file...");
                // The lower-limit array fills both limit columns here, and ReportData also
                // receives it as both upper and lower limit.
                SaveTraceToText(
                    measurementFileName,
                    "Frequency (MHz)",
                    freqVal_sdr_ARR,
                    "Dynamic Range (dB)",
                    returnData_sdr_ARR,
                    "Fake Upper Spec",
                    lowerLimit_sdr_ARR,
                    "LowerLimit",
                    lowerLimit_sdr_ARR);

                // iter, plot title, freq axis, return data axis, UCL, LCL
                ReportData(recordDescription + " (" + measurementDescription + ")", freqVal_sdr_ARR, returnData_sdr_ARR,
                     lowerLimit_sdr_ARR, lowerLimit_sdr_ARR, "", "");

                // The limit is inclusive: a worst case equal to minDR passes.
                if (finalResult >= minDR)
                {
                    retVal = ReturnCode.QuitCode;
                }
                else
                {
                    retVal = default(ReturnCode);
                }
                ProgressBar = 95;

                // Comparing test result the in the database and log measurement results
                {
                    DataTable returnMeasurement = null;
                    // Convert.ToBoolean converts retVal's numeric value, so the zero failure value
                    // is stored as false.
                    this.SaveResultsIntoDatabase(
                        Convert.ToBoolean(retVal), finalResult, finalResult + " dB",
                        finalFreq, finalFreq + " MHz", measurementFileName, ref returnMeasurement, false);     // worst case mode
                    System.Threading.Thread.Sleep(2000);  // finish getting the file locks so the graph can render
                }

            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Only moves the progress indicator and returns QuitCode; the finally block leaves it at
        /// 0.
        /// </summary>
        public int DynamicRange_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode retVal = ReturnCode.InternalErrorCode;
            try
            {
                ProgressBar = 98;
                retVal = ReturnCode.QuitCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = ReturnCode.InternalErrorCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                retVal = ReturnCode.InvalidConditionErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Passes this object and the name DynamicRange3x1x_2Port, taken from reflection, to
        /// MultipleMeasurements, in the same way as DynamicRange.
        /// </summary>
        public int DynamicRange3x1x_2Port()
        {
            object obj = this;
            return base.MultipleMeasurements(ref obj, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

    }


}
