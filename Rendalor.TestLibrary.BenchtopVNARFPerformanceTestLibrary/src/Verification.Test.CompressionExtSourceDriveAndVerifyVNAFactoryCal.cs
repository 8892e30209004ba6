/*
 * Measures receiver compression with an external signal generator driving the analyzer, and
 * prepares an analyzer for a factory-cal check. The compression Iterate step reads limits and a
 * comma-separated stimulus list from the spec row. It loads per-frequency source cal power pairs
 * from the station database and checks receiver levels with the source off and then on. At each
 * test point it stores a trace taken at the low cal power as memory, then reads the peak of the
 * high-power trace divided by that memory. The highest reading is judged against the limits and
 * saved with one result row per point. Terminate and the catch blocks return the analyzer to
 * continuous sweep and reset and close the generator, while VerifyVNAFactoryCal_Initialize opens
 * and configures a new analyzer session and appends it to args.
 */
namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Threading;
    using System.Windows.Forms;
    using Rendalor.TestLibrary.Common;
    using Rendalor.Instrument.SignalGenerator;
    using Rendalor.Instrument.VectorNetworkAnalyzer;
    using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
    using Microsoft.VisualBasic;

    public partial class Verification : Common
    {
        /// <summary>
        /// Runs one compression pass with args [0]=analyzer, [1]=generator, [2]=port count (one A receiver a port) for
        /// the power-off check, [3]=start frequency in Hz, [4]=stop frequency in Hz. Returns the
        /// PASS/FAIL/SKIP/EXCEPTION code as an int, or 0 when no source cal data is found.
        /// </summary>
        public int CompressionExtSourceDrive_Iterate(int iteration, ref List<object> args)
        {
            // The result stays FAIL unless the maximum compression point lands strictly inside the
            // limits after the measurement loop.
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.FAIL;

            // These casts run outside the try block, so a missing entry or wrong type in args
            // throws out of the method without reaching the catch handlers or the cleanup in them.
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            Rendalor_MG3690x synth = (Rendalor_MG3690x)args[1];
            int numberOfPorts = (int)args[2];
            decimal startFreq_Hz = (decimal)args[3];
            decimal stopFreq_Hz = (decimal)args[4];

            try
            {
                // Progress starts at 1 and is raised in steps through the run; the finally block
                // forces it to 100 on every exit path.
                ProgressBar = 1;

                DataRow sweepSpecDataRow = GetSpecsRow("TestDescription,MeasurementDescription,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Stimulas");
                if (sweepSpecDataRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");
                // Splits with no count limit and a binary compare. Fields 0 to 6 and 8 to 16 are
                // read below, so a list with fewer than 17 fields throws IndexOutOfRangeException,
                // which the general catch turns into EXCEPTION.
                string[] stimVal = Strings.Split(sweepSpecDataRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                string testName = sweepSpecDataRow["TestDescription"].ToString();
                string measName = sweepSpecDataRow["MeasurementDescription"].ToString();
                double upLimit = Convert.ToDouble(sweepSpecDataRow["UpperLimit"]);
                double dnLimit = Convert.ToDouble(sweepSpecDataRow["LowerLimit"]);
                int dut_dataPoints = Convert.ToInt32(stimVal[0].Trim());
                float dut_yScaleResolution = Convert.ToSingle(stimVal[1].Trim());
                float dut_refPosition1 = Convert.ToSingle(stimVal[2].Trim());
                float dut_refLevel1 = Convert.ToSingle(stimVal[3].Trim());
                int dut_spanPoints = Convert.ToInt32(stimVal[4].Trim());
                long dut_ifbw = Convert.ToInt64(stimVal[5].Trim());
                int dut_averageCount = Convert.ToInt32(stimVal[6].Trim());
                // This value is set as the generator power for the power-on receiver check, not
                // for the compression points.
                double dut_minNoiseFloorPowerLevel = Convert.ToDouble(stimVal[8].Trim());
                // Despite its name, synthPower is used below as a frequency in MHz and multiplied
                // by 1,000,000; a field of 1000 sets both generator and analyzer center to
                // 1,000,000,000 Hz.
                decimal synthPower = Convert.ToDecimal(stimVal[9].Trim());
                // lowLevel is the highest marker reading allowed on each A receiver with the
                // source off; highLevel is the lowest reading allowed on refPort with the source
                // on.
                double lowLevel = Convert.ToDouble(stimVal[10].Trim());
                double highLevel = Convert.ToDouble(stimVal[11].Trim());
                // testPort appears only in log text. refPort names the numerator receiver for both
                // later checks, compAEB the denominator for the compression parameter, and
                // synthPort the drive port for it.
                string testPort = Convert.ToString(stimVal[12].Trim());
                string refPort = Convert.ToString(stimVal[13].Trim());
                string compAEB = Convert.ToString(stimVal[14].Trim());
                string synthPort = Convert.ToString(stimVal[15].Trim());
                // Compared against each test point's frequency in its own units, not in Hz, to
                // decide when the operator prompt is shown.
                decimal checkPwrAboveFreq = Convert.ToDecimal(stimVal[16].Trim());

                DataTable dtTestPoints = new DataTable();
                // Fills dtTestPoints with the rows for testID; a failed read and an empty table
                // both end the run through the general catch.
                if (!adapter.GetTestPoints(ref dtTestPoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }
                if (dtTestPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                // Counts test points whose frequency in Hz is at or below the stop frequency. This
                // count sizes the source cal array, caps how many cal rows are read, and divides the
                // progress step, so a zero count fails at the progress division below.
                int pointsUpToStopFreqCount = 0;
                foreach (DataRow TestPointsDataRow in dtTestPoints.Rows)
                {
                    decimal tempFrequency = 0;
                    // The ref value set here is the same kind the main loop compares with the
                    // rounded cal frequency, while the returned Hz value decides the count.
                    decimal tempFreqInHertz = base.GetFrequencyInHertz(ref tempFrequency, TestPointsDataRow, "Parameter1");
                    if (stopFreq_Hz >= tempFreqInHertz)
                        pointsUpToStopFreqCount++;
                }

                DataTable dtDUT = new DataTable();
                // Gives an empty table shaped like TestPointResults; one row with TestPointID and
                // Result is added per measured point and the table is handed to
                // SaveResultsIntoDatabase.
                if (!adapter.GetTableColumnSchema(ref dtDUT, "TestPointResults"))
                    throw new NullReferenceException("Test point frequency table schema does not exist...");

                // Each slot is filled from one cal row below. If fewer usable cal rows exist than
                // the count, the later slots stay null, and the main loop throws
                // NullReferenceException on reaching them.
                double[][] sourceCalValue = new double[pointsUpToStopFreqCount][];

                String bbgSourceCalData = String.Empty;
                CharacterizationHelper characterizationHelper = null;
                // Looks up asset index 1 and receives its source cal reference in
                // bbgSourceCalData, which together with the StationData.mdb path builds the helper
                // used for every cal lookup below.
                int bbgAssetIndex = 1;
                if (FindAssetNumber(bbgAssetIndex, ref bbgSourceCalData))
                    characterizationHelper = new CharacterizationHelper(Path.Combine(ATEDataFolder, "StationData.mdb"), bbgSourceCalData);
                else
                {
                    ReportError("Can't find Source Cal data!");
                    ShowExecMessage("Can't find source cal data for the bridge/coupler!" + "\n" +
                                    "Please cal using the appropriate bridge/coupler using Asset Utility.\n", MsgBoxStyle.OkOnly);
                    return 0;
                }

                // The model is only logged; nothing below branches on it.
                string bbgModel = characterizationHelper.LookupModel();
                ReportActivity("Coupler Model : " + bbgModel.ToString());

                // Quick check to see if the Source cal data exists in the database.
                ReportActivity("Retrieving bridge/coupler source cal values from local database...");
                ReportActivity(Environment.NewLine);
                ReportActivity("Frequency (MHz)" + "\t" + "Synth Set Power Low" + "\t" + "Synth Set Power High" + "\t" +
                    "PowerMeter Reading Low" + "\t" + "PowerMeter Reading High");
                // nRow counts accepted cal rows and is the slot index; nCol stays 0, so columns 0
                // to 4 of each slot hold frequency, low set power, high set power and the two
                // readings.
                List<string[]> synthSourceCalValueRows = new List<string[]>();
                int nRow = 0;
                int nCol = 0;
                int colIndex = 0;
                if (characterizationHelper.LookupAllSourceCalValues(ref synthSourceCalValueRows))
                {
                    foreach (string[] sourceCalValueRows in synthSourceCalValueRows)
                    {
                        // Stops once as many cal rows are stored as there are test points up to
                        // the stop frequency, so extra cal rows are ignored.
                        if (nRow >= pointsUpToStopFreqCount) break;

                        // Null or empty rows are skipped without advancing nRow, so slot n holds
                        // the nth usable cal row, not the nth row returned.
                        if ((sourceCalValueRows != null) && (sourceCalValueRows.Length > 0))
                        {
                            ReportActivity(String.Join("\t\t\t", sourceCalValueRows));
                            colIndex = sourceCalValueRows.Count();
                            // The slot is sized to the field count, so a row with fewer than five
                            // fields throws IndexOutOfRangeException here; extra fields widen the
                            // slot but are never read.
                            sourceCalValue[nRow] = new double[colIndex];
                            // Rounding to two decimals lets the main loop compare this frequency
                            // exactly with the test point value; a field of "1000.004" becomes
                            // 1000.0.
                            sourceCalValue[nRow][nCol] = Math.Round(Convert.ToDouble(sourceCalValueRows[0].ToString()), 2); // Freq
                            sourceCalValue[nRow][nCol + 1] = Math.Round(Convert.ToDouble(sourceCalValueRows[1].ToString()), 2); // Low power level
                            sourceCalValue[nRow][nCol + 2] = Math.Round(Convert.ToDouble(sourceCalValueRows[2].ToString()), 2); // High power level
                            sourceCalValue[nRow][nCol + 3] = Math.Round(Convert.ToDouble(sourceCalValueRows[3].ToString()), 2); // Low Power Reading
                            sourceCalValue[nRow][nCol + 4] = Math.Round(Convert.ToDouble(sourceCalValueRows[4].ToString()), 2); // High Power Reading
                            nRow++;
                        }
                    }
                    ReportActivity(Environment.NewLine);
                }
                else
                {
                    ReportError("Can't find bridge/coupler source cal data!");
                    ShowExecMessage("Can't find source cal data for the birdge/coupler!" + "\n" +
                                    "Please cal using the appropriate bridge/coupler using Asset Utility.\n", MsgBoxStyle.OkOnly);
                    return 0;
                }

                ReportActivity("Setting No of datapoints to " + dut_dataPoints + " for compression measurement...");
                // Sets the point count on channel 1, the channel every later parameter, trace and
                // marker call uses.
                vna.SetSweepPoint(1, dut_dataPoints);
                Thread.Sleep(500);

                // Set DUT IFBW to 100 Hz to make reader read the powers more accurately
                SetDUTIFBW(vna, 100);
                // Uses the same helper with the fixed values 7, -70 and 10 so the low power-off
                // readings of the pre-check fit on screen.
                SetDUTRefPosRefLevYScaleRes(vna, 7, -70, 10);

                // The -999 start is overwritten by each marker read before any comparison uses it.
                decimal lastPowerReading = -999;
                vna.SetMarkerState(1, Rendalor_MS46000x.State.ON);
                // This is for preliminary check, if noise Floor or any power set before the test is too high
                for (int i = 1; i <= numberOfPorts; i++)
                {
                    ReportActivity("Setting user defined Parameter type for reciever threshold Pre-check with power OFF to A" + Convert.ToString(i) + "...");
                    vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.USR,
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_A" + Convert.ToString(i)),
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_1"),
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "PORT" + Convert.ToString(i)));
                    // Waits one second after the parameter change before the marker is moved to
                    // the peak and read.
                    Thread.Sleep(1000);
                    vna.SetMarkerToPeak(1);
                    lastPowerReading = Math.Round(vna.GetMarkerY(1), 2);
                    // With lowLevel -60, a reading of -55.3 is above the limit and throws, so the
                    // run ends as EXCEPTION before the generator is switched on.
                    if (lastPowerReading > (decimal)lowLevel)
                        throw new ArgumentOutOfRangeException("Reference receiver A" + Convert.ToString(i) + "/1 Threshold check with power OFF " +
                            " FAILED, Signal level to high. Measured value is " + lastPowerReading + " dB, maximum value allowed is " + lowLevel + " dB...");
                    ReportActivity("Reference reciever A" + Convert.ToString(i) + " Threshold check with power OFF PASSED, signal level returned = " + lastPowerReading + "...");
                }

                // Progress goes from 1 to 21, the base for the per-point increment computed later.
                ProgressBar += 20;
                ReportActivity("Set DUT IFBW and Average Count...");
                SetDUTIFBW(vna, dut_ifbw);
                vna.SetAverageCount(dut_averageCount);
                vna.SetAverageType(Rendalor_MS46000x.AverageType.SWE);
                // Averaging is left off here; each point switches it on only while waiting for a
                // settled trace.
                vna.SetAverageState(Rendalor_MS46000x.State.OFF);
                // The reference level moves from -70 to 0 for the power-on readings.
                SetDUTRefPosRefLevYScaleRes(vna, 7, Convert.ToSingle(0), 10);
                ReportActivity("Set Signal Generator RF Output to ON...");
                synth.SetRFOutputOn();
                ReportActivity("Set Signal Generator RF power to " + dut_minNoiseFloorPowerLevel + " dBm...");
                // Output is enabled first, then power and frequency are set for the power-on
                // check.
                synth.SetPower(dut_minNoiseFloorPowerLevel);
                ReportActivity("Set Signal Generator frequency to " + (synthPower / 1000000) + " MHz...");
                synth.SetFreq(synthPower * 1000000, Rendalor_MS46000x.FrequencyUnit.Hz);
                ReportActivity("Setting DUT center frequency to " + (synthPower / 1000000) + " MHz...");
                vna.SetCenterFreq(synthPower * 1000000, Rendalor_MS46000x.FrequencyUnit.Hz);
                string synthPortVal = string.Empty;
                // Maps B1 to B4 onto PORT1 to PORT4. Any other refPort leaves synthPortVal empty,
                // and Enum.Parse of an empty string throws, ending the run as EXCEPTION.
                switch (refPort)
                {
                    case "B1":
                        synthPortVal = "PORT1";
                        break;
                    case "B2":
                        synthPortVal = "PORT2";
                        break;
                    case "B3":
                        synthPortVal = "PORT3";
                        break;
                    case "B4":
                        synthPortVal = "PORT4";
                        break;
                }
                ReportActivity("Setting user defined Parameter type for receiver threshold Pre-check with power ON to: " + refPort + " Synthesizer Driving...");
                vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.USR,
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + refPort),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_1"),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), synthPortVal));
                Thread.Sleep(1000);
                vna.SetMarkerToPeak(1);
                lastPowerReading = Math.Round(vna.GetMarkerY(1), 2);
                // The reverse of the power-off check: a reading below highLevel throws, a reading
                // equal to it passes.
                if (lastPowerReading < (decimal)highLevel)
                    throw new ArgumentOutOfRangeException("Test receiver " + refPort + " Threshold check with power applied" +
                        " FAILED, Signal level to low. Measured value is " + lastPowerReading + " dB, mimimum value allowed is " + highLevel + " dB...");
                ReportActivity("Reference reciever " + refPort + " Threshold check with power applied PASSED, signal level returned = " + lastPowerReading + "...");

                ReportActivity("Setting user defined Parameter type for compresison test to: " + testPort + " " + synthPort + " Driving...");
                // The compression parameter uses refPort over compAEB with synthPort driving; this
                // setting stays for the whole point loop.
                vna.SetMeasurementParameter(1, 1, Rendalor_MS46000x.MeasurementParameter.USR,
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + refPort),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + compAEB),
                    (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), synthPort));
                Thread.Sleep(1000);

                // Starting at decimal.MinValue makes the first point's result always become the
                // maximum.
                decimal compressionResult = decimal.MinValue;
                decimal maxCompressionPoint = decimal.MinValue;
                decimal tempFreq = 0;
                decimal currentSynthFreq = 0;
                // These start values are replaced by cal values from columns 1 and 2 at every
                // point before use.
                double tempPower = 7;
                double tempPower2 = 22.001;

                Application.DoEvents();
                // Integer division: with progress 21 and 10 points the step is 73 / 10 = 7,
                // reaching 91 after the loop. A count of zero throws DivideByZeroException, which
                // ends as EXCEPTION.
                int freqIncrement = (94 - ProgressBar) / (pointsUpToStopFreqCount);
                float tempProgress = ProgressBar;

                ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
                vna.SetRfRangingState(Rendalor_MS46000x.RFRangingState.SETNORMALLOW);
                nRow = 0;
                colIndex = 0;
                // Test points are walked in table order and paired by position with cal slots, so
                // both lists must share one frequency order or the check below stops the run.
                foreach (DataRow TestPointsDataRow in dtTestPoints.Rows)
                {
                    // Convert the frequency first to Hertz
                    decimal currentVNAFreq = 0;
                    decimal currentVNAFreqInHertz = base.GetFrequencyInHertz(ref currentVNAFreq, TestPointsDataRow, "Parameter1");
                    // The && short-circuits, so the prompt appears only at the point whose
                    // frequency equals checkPwrAboveFreq; pressing Cancel throws
                    // OperationCanceledException, which the general catch reports as EXCEPTION.
                    if ((currentVNAFreq == checkPwrAboveFreq) && (ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel))
                        throw new OperationCanceledException();
                    colIndex = 0;
                    // Column 0 of the slot is the cal frequency; 1000 and 1000.00 compare equal as
                    // decimals, while any other difference throws and stops the run.
                    currentSynthFreq = Math.Round(Convert.ToDecimal(sourceCalValue[nRow][colIndex]), 2);
                    if (currentVNAFreq != currentSynthFreq)
                        throw new OperationCanceledException("test frequency : " + currentVNAFreq.ToString() + "does not match with source cal frequency : " + currentSynthFreq.ToString());

                    ReportActivity("Set DUT averaging state to OFF");
                    vna.SetAverageState(Rendalor_MS46000x.State.OFF);

                    // Reference position and level are set only at the first point and then kept;
                    // note that dut_spanPoints supplies the position.
                    if (nRow == 0)
                    {
                        ReportActivity("Setting DUT: Reference position to graticule " + dut_spanPoints.ToString() + ", Reference Level = " + dut_refLevel1.ToString() + " dB...");
                        vna.SetTraceReferencePosition(1, 1, dut_spanPoints);
                        vna.SetTraceReferenceLevel(1, 1, dut_refLevel1);
                    }
                    ReportActivity("Setting DUT: Y Scale resolution = " + dut_yScaleResolution.ToString() + " dB...");
                    vna.SetTracePerDivScale(1, 1, dut_yScaleResolution);
                    ReportActivity("Displaying trace data...");
                    // Shows plain data before the low-power trace is taken, so the new memory
                    // trace is not itself a ratio to the previous point's memory.
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DATA);
                    ReportActivity("Setting DUT center frequency to " + currentVNAFreq + " MHz...");
                    vna.SetCenterFreq(currentVNAFreqInHertz, Rendalor_MS46000x.FrequencyUnit.Hz);

                    colIndex = 1;
                    // Column 1 is the low set power used as the normalization level at this
                    // frequency.
                    tempPower = sourceCalValue[nRow][colIndex];
                    ReportActivity("Set Signal Generator RF power to 'Low-Normalization' level " + tempPower.ToString() + " dBm...");
                    synth.SetPower(tempPower);

                    ReportActivity("Set Signal Generator frequency to " + currentVNAFreq + " MHz...");
                    synth.SetFreq(currentVNAFreqInHertz, Rendalor_MS46000x.FrequencyUnit.Hz);

                    Thread.Sleep(500);

                    ReportActivity("Set DUT averaging state to ON");
                    // Averaging is turned on only after power and frequency are set, so the
                    // counter fills with sweeps at the new settings; a failed wait throws and ends
                    // the run.
                    vna.SetAverageState(Rendalor_MS46000x.State.ON);
                    ReportActivity("wait for sweep-by-sweep ave counter to fill...");
                    bool bWFACTF = WaitForAvergingCounterToFill(vna);
                    if (!bWFACTF)
                    {
                        ReportError("Error while waiting for sweep-by-sweep average counter to fill. Please contact Test Engineer for further assistance.");
                        throw new NullReferenceException("Error while waiting for sweep-by-sweep average counter to fill. Please contact Test Engineer for further assistance.");
                    }

                    ReportActivity("Storing trace data at 'Low-Normalization'power set level = " + tempPower.ToString() + " dB to memory...");
                    // The averaged low-power trace becomes the reference. Division is set once at
                    // the first point and stays for the later points.
                    vna.StoreTraceToMemory(1);
                    if (nRow == 0)
                    {
                        ReportActivity("Setting trace Math operation to division...");
                        vna.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);
                    }
                    ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                    // The display now shows the live trace divided by the stored low-power trace,
                    // so the change from low to high power shows as deviation from that reference.
                    vna.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DTM);
                    ReportActivity("Setting DUT: Y Scale resolution = " + dut_refPosition1.ToString() + " dB...");
                    // dut_refPosition1 is used here as the per-division scale of the normalized
                    // view.
                    vna.SetTracePerDivScale(1, 1, dut_refPosition1);
                    ReportActivity("Set DUT averaging state to OFF");
                    vna.SetAverageState(Rendalor_MS46000x.State.OFF);

                    colIndex = 2;
                    // Column 2 is the high set power that drives the receiver toward compression.
                    tempPower2 = sourceCalValue[nRow][colIndex];
                    ReportActivity("Set Signal Generator RF power to 'High-Compression' level " + tempPower2.ToString() + " dBm...");
                    synth.SetPower(tempPower2);
                    Thread.Sleep(500);

                    ReportActivity("Set DUT averaging state to ON");
                    vna.SetAverageState(Rendalor_MS46000x.State.ON);
                    ReportActivity("wait for sweep-by-sweep ave counter to fill...");
                    bWFACTF = WaitForAvergingCounterToFill(vna);
                    if (!bWFACTF)
                    {
                        ReportError("Error while waiting for sweep-by-sweep average counter to fill. Please contact Test Engineer for further assistance.");
                        throw new NullReferenceException("Error while waiting for sweep-by-sweep average counter to fill. Please contact Test Engineer for further assistance.");
                    }
                    ReportActivity("Peak Marker and query compression result...");
                    vna.SetMarkerToPeak(1);
                    // The peak of the normalized trace after averaging at high power is the
                    // compression result for this frequency.
                    compressionResult = Math.Round(vna.GetMarkerY(1), 2);
                    ReportActivity("Compression result at " + (currentVNAFreqInHertz / 1000000).ToString() + " MHz = " + compressionResult.ToString() + " dB...");
                    // Keeps the largest result and its frequency in the point's own units; ties
                    // keep the earlier frequency.
                    if (compressionResult > maxCompressionPoint)
                    {
                        maxCompressionPoint = compressionResult;
                        tempFreq = currentVNAFreq;
                    }
                    ReportActivity("Sending compression result to chart...");
                    ReportData(testName + " (" + measName + ")", Convert.ToDouble(currentVNAFreq),
                                Convert.ToDouble(compressionResult), upLimit, dnLimit, "", "");
                    // One row per point carries the test point ID and its rounded result into the
                    // saved result table.
                    DataRow dRow = dtDUT.NewRow();
                    dRow["TestPointID"] = TestPointsDataRow["TestPointID"];
                    dRow["Result"] = compressionResult;
                    dtDUT.Rows.Add(dRow);
                    tempProgress += freqIncrement;
                    ProgressBar = Convert.ToInt32(tempProgress);
                    nRow++;
                    // Ends the loop after as many points as there are cal slots, so points past
                    // the count are never measured.
                    if (nRow >= pointsUpToStopFreqCount) break;
                }
                // Both bounds are strict: with limits 1.0 and -1.0, a maximum of exactly 1.0 gives
                // FAIL.
                if (((double)maxCompressionPoint < upLimit) && ((double)maxCompressionPoint > dnLimit))
                    ret = GenericTestClass.ReturnCode.PASS;
                else
                    ret = GenericTestClass.ReturnCode.FAIL;

                ProgressBar = 95;
                // Saves the maximum with a " dBm" label and its frequency with a " MHz" label,
                // along with the per-point rows in dtDUT.
                SaveResultsIntoDatabase(Convert.ToBoolean(ret), Convert.ToDouble(maxCompressionPoint), maxCompressionPoint + " dBm", Convert.ToDouble(tempFreq), Convert.ToDouble(tempFreq) + " MHz", "", ref dtDUT, false);
                return Convert.ToInt32(ret);
            }
            catch (ThreadAbortException)
            {
                // On abort the analyzer goes back to continuous sweep and its session is closed,
                // then the generator is reset and its session closed; setting synth to null clears
                // only this local.
                base.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                synth.Reset();
                if (synth != null)
                {
                    synth.CloseSession();
                    synth = null;
                }
                return (int)GenericTestClass.ReturnCode.SKIP;
            }
            catch (Exception exc)
            {
                // Same cleanup as on abort, but the message is reported and the code is EXCEPTION.
                base.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                synth.Reset();
                if (synth != null)
                {
                    synth.CloseSession();
                    synth = null;
                }
                ReportError(exc.Message);
                return (int)GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // Runs on every exit, including the early return of 0 and the successful return,
                // so progress always ends at 100.
                ProgressBar = 100;
            }
        }

        /// <summary>
        /// Does no measuring. The try only sets progress and marks PASS, and the finally block
        /// closes both instruments on every path.
        /// </summary>
        public int CompressionExtSourceDrive_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.FAIL;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            Rendalor_MG3690x synth = (Rendalor_MG3690x)args[1];
            try
            {
                ProgressBar = 98;
                ret = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                ret = GenericTestClass.ReturnCode.SKIP;
            }
            catch (Exception exc)
            {
                ReportError(exc.Message);
                ret = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // Runs whether the try passed or threw, returning the analyzer to continuous
                // sweep, closing its session, and resetting and closing the generator taken from
                // args.
                base.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                synth.Reset();
                if (synth != null)
                {
                    synth.CloseSession();
                    synth = null;
                }
            }
            return (int)ret;
        }

        #region Perform VNA Factory Calibration Data
        /// <summary>
        /// `this` cannot be passed by ref, so it is copied into a local object.
        /// GetCurrentMethod().Name yields "VerifyVNAFactoryCal", which MultipleMeasurements
        /// receives with that object.
        /// </summary>
        public int VerifyVNAFactoryCal()
        {
            object self = this;
            return base.MultipleMeasurements(ref self, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }
        #endregion

        #region Setup DUT settings
        /// <summary>
        /// Reads stimulus fields 1 to 4 and the S-parameter, opens and presets a new analyzer
        /// session, then sets a single Log-Mag trace, reference position, level, scale and IFBW.
        /// The analyzer is added to args only when every step succeeds.
        /// </summary>
        public int VerifyVNAFactoryCal_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.FAIL;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;
                DataRow sweepSpecDataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (sweepSpecDataRow == null)
                    throw new NullReferenceException("Failed to get test specifications from Database");
                // Field 0 is not read here; fewer than five fields throws
                // IndexOutOfRangeException, ending as EXCEPTION before any session is opened.
                string[] stimVal = Strings.Split(sweepSpecDataRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                float tempScaleReso = Convert.ToSingle(stimVal[1].Trim());
                float tempSpanFreqMHz = Convert.ToSingle(stimVal[2].Trim());
                int tempSpanPoint = Convert.ToInt32(stimVal[3].Trim());
                int tempIFBW = Convert.ToInt32(stimVal[4].Trim());
                string SParameter = sweepSpecDataRow["SParameter"].ToString();
                // Interface type and address come from devInfo; this object is created here and
                // owned by the later steps through args.
                vna = new Rendalor_MS46000x((Rendalor_MS46000x.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vna.OpenSession(10000, false, true, true);
                ProgressBar += 5;
                // Preset runs before layout and scaling so those settings apply to a known start
                // state.
                vna.Preset(false);
                ProgressBar += 20;
                base.SetDUTSngTraceLayoutFormatSParamResponse(vna, SParameter, Rendalor_MS46000x.DisplayType.LogMag, "Log-Mag");

                // The helper gets tempSpanPoint, tempSpanFreqMHz and tempScaleReso in that order,
                // matching the 7, -70, 10 order used in Iterate.
                base.SetDUTRefPosRefLevYScaleRes(vna, tempSpanPoint, tempSpanFreqMHz, tempScaleReso);
                SetDUTIFBW(vna, tempIFBW);
                ProgressBar += 60;
                // Appended, not inserted, so it sits at the next free index of args.
                args.Add(vna);
                ret = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // If the failure came before construction, vna is still null and the cleanup
                // helper receives a null reference.
                base.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ret = GenericTestClass.ReturnCode.SKIP;
            }
            catch (Exception exc)
            {
                base.ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ReportError(exc.Message);
                ret = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // Unlike Iterate, which ends at 100, this finally resets progress to 0 on every
                // path.
                ProgressBar = 0;
            }
            return (int)ret;
        }
        #endregion
    }
}
