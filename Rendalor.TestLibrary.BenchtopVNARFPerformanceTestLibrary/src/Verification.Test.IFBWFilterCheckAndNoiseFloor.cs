/*
 * Runs two analyzer verification measurements as staged methods that pass state to each other
 * through the args list. The filter check steps through IF bandwidth and sweep point settings from
 * a spec table and compares the change in mean trace level between rows against limits. The noise
 * floor setup opens the analyzer, recalls a calibration and configures twelve four-port
 * transmission traces. It then averages repeated sweeps as RMS values and appends the analyzer,
 * the result array and the point count to args. A later stage reads one trace from that array by
 * position and checks it point by point against the test point limits. Each stage method taking
 * (iteration, args) returns a ReturnCode as int, maps ThreadAbortException to abortRet and reports
 * any other exception before returning errorTerminate.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Threading;

using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.Instrument.SignalGenerator;

using Rendalor.Instrument.SwitchDriver;

using Rendalor.TestLibrary.Common;

using Microsoft.VisualBasic;

using Rendalor.DatabaseLibrary;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification : Common
    {
        /// <summary>
        /// Measures the mean trace level for each spec row, where Parameter1 gives the IF bandwidth
        /// and Parameter2 the sweep point count, and checks the dB step from the previous row
        /// against that row's limits. It expects args[0] to hold the analyzer already. The cast
        /// sits before the try, so a missing or wrong-typed entry throws to the caller instead of
        /// becoming errorTerminate.
        /// </summary>
        public int IFBWFilterCheck_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret;
            ret = GenericTestClass.ReturnCode.abortRet;
            Rendalor_MS46000x VNA = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 1;

                DataRow specRow;
                // A null row is turned into an exception, so the generic handler reports it and
                // returns errorTerminate.
                specRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter,CenterFreqUnits");
                if (specRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string testDescription = specRow["TestDescription"].ToString();
                string measurementDescription = specRow["MeasurementDescription"].ToString();
                // Stimulas is a comma list read by position, and this test uses fields 3 through 7
                // (0-based). Fewer than eight fields throws IndexOutOfRangeException and a
                // non-integer field 3 throws FormatException, and both end as errorTerminate.
                string[] stimulas = Strings.Split(specRow["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                int numOfSweepsToAvg = Convert.ToInt32(stimulas[3].Trim());
                // SParameterType only appears in the activity message; the parameter sent to the
                // analyzer is built from fields 5 to 7.
                string SParameterType = Convert.ToString(stimulas[4].Trim());
                string MeasParam_Rx = Convert.ToString(stimulas[5].Trim());
                string MeasParam_Tx = Convert.ToString(stimulas[6].Trim());
                string FSEGMorHOLD = Convert.ToString(stimulas[7].Trim());

                ReportActivity("Setting user defined Parameter type to: " + SParameterType + " " + FSEGMorHOLD + " Driving...");
                // Trace 1 of channel 1 becomes a transmission response. Its receiver and source
                // names are fields 5 and 6 with an underscore prefixed, and field 7 is parsed as
                // given. This Enum.Parse overload is case-sensitive and throws ArgumentException
                // when no member matches.
                VNA.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "TransmissionResponse"),
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + MeasParam_Rx),
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "_" + MeasParam_Tx),
                        (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), FSEGMorHOLD));



                DataTable specsData = new DataTable();
                // Each row of this table drives one pass of the loop below, in table order.
                GetSpecDataTable((Adapter)adapter, ref specsData);
                ProgressBar += 10;

                DataTable resultData = new DataTable();
                // resultData takes the TestPointResults columns so result rows can be filled by
                // column name and handed to SaveResultsIntoDatabase.
                if (!adapter.GetTableColumnSchema(ref resultData, "TestPointResults"))
                {
                    throw new NullReferenceException("Test points results table schema does not exist.");
                }

                // Integer division happens before the subtraction, so 10 rows give 90/10 - 5 = 4
                // progress per row. An empty table throws DivideByZeroException, which is caught
                // as errorTerminate.
                float progInc = 90 / specsData.Rows.Count - 5;
                double Result = 0.0, prevResult=0.0, firstResult=0.0, IFBWResult = 0.0, upperLimit = 0.0, lowerLimit = 0.0, worstCaseResult = 0.0, tempMin = 0.0, tempMax = 0.0;
                // prevSweepPoints starts at 0, so the first row always sends its point count
                // unless that count is 0.
                long IFBWAtWorstCase = 0, prevSweepPoints = 0, currentSweepPoints = 0, currentIFBW = 0;
                double[] parsedTraceData;
                string strSweepComplete;
                int j = 0;

                // Success is assumed before the loop, and any limit failure lowers it to errorRet.
                // Later rows still run, so every point is measured and saved.
                ret = GenericTestClass.ReturnCode.noErrorRet;
                foreach (DataRow row in specsData.Rows)
                {
                    currentIFBW = Convert.ToInt64(row["Parameter1"]);
                    currentSweepPoints = Convert.ToInt64(row["Parameter2"]);
                    // The point count is sent only when it differs from the previous row's. Above
                    // 3000 points the method waits 2 s after the change before it sets the
                    // bandwidth.
                    if (currentSweepPoints != prevSweepPoints)
                    {
                        VNA.SetSweepPoint(currentSweepPoints);
                        prevSweepPoints = currentSweepPoints;
                        if (currentSweepPoints > 3000)
                        {
                            Thread.Sleep(2000);
                        }
                    }

                    SetDUTIFBW(VNA, currentIFBW);
                    // The accumulator is cleared for each row but shared by all sweeps of that
                    // row, so it sums numOfSweepsToAvg × currentSweepPoints linear values.
                    tempMax = 0.0;
                    for (int i = 1; i <= numOfSweepsToAvg; i++)
                    {
                        strSweepComplete = "";
                        ReportActivity("Acquiring data on IFBW filter set at " + currentIFBW + " Hz, sample count = " + i + " of " + numOfSweepsToAvg + "...");
                        VNA.TriggerSweep();
                        // Exactly currentSweepPoints values are requested and indexed below, so
                        // the returned array must be at least that long.
                        parsedTraceData = VNA.GetTraceData(1, (int)currentSweepPoints, ref strSweepComplete);
                        for (int k = 0; k < currentSweepPoints; k++)
                        {
                            // Each dB reading becomes a linear amplitude: -20 dB gives 10^(-1) =
                            // 0.1.
                            tempMax = tempMax + Math.Pow(10, parsedTraceData[k] / 20);
                        }
                    }

                    // The mean linear amplitude is converted back to dB. If every point of every
                    // sweep reads -20 dB, the mean is 0.1 and the result is -20 dB. With zero
                    // sweeps the division is 0/0 and the result is NaN.
                    IFBWResult = 20 * Math.Log10(tempMax / (numOfSweepsToAvg * currentSweepPoints));

                    // Only the first row sets the reference here, so the first row's Result is
                    // simply minus its Parameter3.
                    if (j == 0)
                    {
                        firstResult = IFBWResult;
                    }

                    // Go by the columns read, not the variable names. upperLimit holds Parameter3,
                    // the expected dB change from the previous row, while lowerLimit holds the
                    // spec upper limit and tempMin holds the spec lower limit.
                    upperLimit = Convert.ToDouble(row["Parameter3"]);
                    lowerLimit = Convert.ToDouble(row["TestPointTestSpecUpperLimit"]);
                    tempMin = Convert.ToDouble(row["TestPointTestSpecLowerLimit"]);
                    // The result is the measured step minus the expected step, rounded to 0.01 dB.
                    // For example, a previous level of -60.0, a current level of -50.3 and a
                    // Parameter3 of 10 give -50.3 + 60.0 - 10 = -0.3.
                    Result = Math.Round(IFBWResult - firstResult - upperLimit, 2);
                    // Keeps the result farthest from zero in either direction. The strict
                    // comparison keeps the earlier row on ties, and if every result is 0 the
                    // reported IFBW stays 0.
                    if (Math.Abs(Result) > Math.Abs(worstCaseResult))
                    {
                        worstCaseResult = Result;
                        IFBWAtWorstCase = currentIFBW;
                    }


                    // Compared with the spec upper limit, which is held in lowerLimit.
                    if (Result > lowerLimit)
                    {
                        ret = GenericTestClass.ReturnCode.errorRet;
                        ReportError(currentIFBW + " Hz IFBW filter result is out of tolerance on upper limit, upper test limit is: " + lowerLimit + " dB test result is: " + Result + " dB");
                    }

                    // tempMin holds the spec lower limit read above.
                    if (Result < tempMin)
                    {
                        ret = GenericTestClass.ReturnCode.errorRet;
                        ReportError(currentIFBW + " Hz IFBW filter result is out of tolerance on lower limit, lower test limit is: " + tempMin + " dB test result is: " + Result + " dB");
                    }

                    // Points are numbered from 1 in row order, and the limits are passed upper
                    // first, then lower.
                    ReportData(testDescription + " (" + measurementDescription + ")", j + 1, Result, lowerLimit, tempMin);

                    // One result row is written per spec row, keyed by that spec row's
                    // TestPointID.
                    DataRow row1 = resultData.NewRow();
                    row1["TestPointID"] = row["TestPointID"];

                    row1["Result"] = Result;
                    resultData.Rows.Add(row1);

                    // The reference moves to this row's level, so each later row is compared with
                    // the row before it, not with the first row.
                    firstResult = IFBWResult;
                    j = j + 1;

                    ProgressBar = ProgressBar + Convert.ToInt32(progInc);

                }
                ProgressBar = 95;

                // The overall outcome is passed as the return code converted to bool, which is
                // true for any nonzero underlying value. The largest-magnitude step error and its
                // IFBW are passed as the summary value and position.
                SaveResultsIntoDatabase(Convert.ToBoolean(ret), worstCaseResult, worstCaseResult + " dB", Convert.ToDouble(IFBWAtWorstCase), IFBWAtWorstCase + " Hz (IFBW Filter Setting)", "", ref resultData, false);
                ret = (GenericTestClass.ReturnCode)ret;
            }
            catch (ThreadAbortException)
            {
                // Both failure paths call ReturnVNAToContinuousSweepCloseDUTSession before
                // returning, while the success path leaves that call to IFBWFilterCheck_Terminate.
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA);
                ret = GenericTestClass.ReturnCode.abortRet;
            }
            catch (Exception e)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA);
                ReportError(e.Message);
                ret = GenericTestClass.ReturnCode.errorTerminate;
            }
            finally
            {
                ProgressBar = 100;
            }

            return ((int)ret);
        }

        /// <summary>
        /// Reads the same analyzer from args[0] outside the try and always passes it to
        /// ReturnVNAToContinuousSweepCloseDUTSession in the finally, whatever happened in the try.
        /// </summary>
        public int IFBWFilterCheck_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret;
            ret = GenericTestClass.ReturnCode.abortRet;
            Rendalor_MS46000x VNA = (Rendalor_MS46000x)args[0];


            try
            {
                ProgressBar = 98;
                ret = GenericTestClass.ReturnCode.noErrorRet;
            }
            catch (ThreadAbortException)
            {
                ret = GenericTestClass.ReturnCode.abortRet;
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                ret = GenericTestClass.ReturnCode.errorTerminate;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA);
            }

            return ((int)ret);
        }

        /// <summary>
        /// Passes this instance and its own method name to MultipleMeasurements and returns that
        /// call's result unchanged.
        /// </summary>
        public int NoiseFloor()
        {
            object classRef = this;
            // GetCurrentMethod gives "NoiseFloor" here, and the identical body in NoiseFloor_2Port
            // gives "NoiseFloor_2Port".
            return MultipleMeasurements(ref classRef, MethodInfo.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Does all the instrument work for the noise floor: setup, calibration recall and check,
        /// trace configuration, and numOfSweepsToAvg sweeps reduced to an RMS level per trace and
        /// point. The results go back to the caller only through the entries appended to args at
        /// the end.
        /// </summary>
        public int NoiseFloor_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret;
            ret = GenericTestClass.ReturnCode.abortRet;
            Rendalor_MS46000x VNA = null;

            try
            {
                ProgressBar = 1;

                DataRow specRow;
                specRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
                if (specRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // Fields 0 to 9 are required and must parse. Field 10 is read only by
                // NoiseFloor_Iterate, and field 11 is optional.
                string[] stimulas = Strings.Split(specRow["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                // This value must parse, but it is replaced by the analyzer's own point count
                // after the calibration recall.
                int pointCount = Convert.ToInt32(stimulas[0].Trim());
                float yScale = Convert.ToSingle(stimulas[1].Trim());
                float refLevel = Convert.ToSingle(stimulas[2].Trim());
                int refPosition = Convert.ToInt32(stimulas[3].Trim());
                 float smoothPercent = Convert.ToSingle(stimulas[4].Trim());
                long int_EtcalIFBW = Convert.ToInt64(stimulas[5].Trim());
                double dbCorrectionOffset = Convert.ToDouble(stimulas[6].Trim());
                float powerLevel = Convert.ToSingle(stimulas[7].Trim());
                int numOfSweepsToAvg = Convert.ToInt32(stimulas[8].Trim());
                string strFileLocationAndName = Convert.ToString(stimulas[9].Trim());

                ProgressBar = ProgressBar + 3;
                int upperBound = stimulas.GetUpperBound(0);
                bool higherpointcount = false;
                int desiredsmoothpoints = 0;
                float TempDouble = 0.0F;
                // An upper bound above 10 means at least 12 fields, so field 11 exists and gives a
                // smoothing width in points; its percentage is computed once the real point count
                // is known. Otherwise field 4's percentage is used directly.
                if (upperBound > 10)
                {
                        higherpointcount = true;
                    desiredsmoothpoints = Convert.ToInt32(stimulas[11].Trim());
                }
                else
                {
                    TempDouble = smoothPercent;
                }

                // Cancel raises OperationCanceledException, which the generic handler turns into
                // errorTerminate, not abortRet.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // Until this line VNA is null, and null is what the finally passes on if an
                // earlier step throws.
                VNA = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                //Open Session to DUT
                ReportActivity("Opening DUT session...");
                VNA.OpenSession(900000, false, true, true);

                ProgressBar = ProgressBar + 3;
                //Preset DUT
                ReportActivity("Resetting DUT to default setup...");
                VNA.Preset(false);

                ReportActivity("Turning smoothing on then off for each trace to band aid a FW bug that kills the SFP...");
                // Trace indices 1 through 16 get smoothing on at field 4's percentage, then after
                // 1 s are set off with aperture 0. This happens right after the preset and before
                // the trace count is set to 12.
                for (int flagCount = 1; flagCount < 17; flagCount++)
                {
                    VNA.SetSmoothingAperture(1, flagCount, smoothPercent);
                    VNA.SetSmoothingState(1, flagCount, (InstrumentObject.State)InstrumentObject.State.ON);
                }
                System.Threading.Thread.Sleep(1000);
                for (int flagCount = 1; flagCount < 17; flagCount++)
                {
                    VNA.SetSmoothingAperture(1, flagCount, 0);
                    VNA.SetSmoothingState(1, flagCount, (InstrumentObject.State)InstrumentObject.State.OFF);
                }


                ReportActivity("Recalling Calibration data file on internal disk. Location and file name = " + strFileLocationAndName);
                VNA.RecallCalibrationFile(strFileLocationAndName);

                ReportActivity("Checking Calibration Status...");
                // Only channel 1's correction state is checked. OFF shows a message box and then
                // cancels, which ends as errorTerminate.
                InstrumentObject.State CalibrationState = VNA.GetCorrectionsCalibrationState(1);
                if (CalibrationState == InstrumentObject.State.OFF)
                {
                    ShowExecMessage("Dut Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit", MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Dut Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit");
                }
                //Retrieve datapoint couint from DUT
                pointCount = (int)VNA.GetSweepPoint(1);
                ReportActivity("DUT reports datapoint count = " + pointCount + "...");

                // From here pointCount is the analyzer's channel 1 count, which sizes both arrays
                // and every GetTraceData request. That is why the smoothing percentage is derived
                // only after it is read.
                if(higherpointcount)
                {
                    ReportActivity("Compute smoothing percentage to yield: " + desiredsmoothpoints + " points on the VNA smoothing window...");
                    TempDouble = ComputeSmoothingPercentageFromSmoothingPoints(pointCount, desiredsmoothpoints);
                    ReportActivity("Completed VNA smoothing will be set to: " + TempDouble + " %...");
                }

                ProgressBar = ProgressBar + 10;
                bool bool_SegmentedSwitch = false;
                // Determine Segment Sweep mode
                ReportActivity("Checking Dut Sweep Type...");
                // Segmented mode decides, in every setting step below, whether IFBW and power are
                // set per segment or once for the channel.
                if (VNA.GetSweepType(1) == (Rendalor_MS46000x.SweepType)Rendalor_MS46000x.SweepType.FSEGMent)
                {
                    bool_SegmentedSwitch = true;
                }

                //Set trace count for the number of S-Params to measure
                String[] Sparams = new String[12];
                // These are the twelve ordered pairs of four ports with unequal indices. Their
                // order fixes trace numbers 1 to 12 and the first index of NoiseFloorArray, which
                // field 10 selects 1-based in NoiseFloor_Iterate (1 = S12, 12 = S43).
                Sparams[0] = "S12";
                Sparams[1] = "S13";
                Sparams[2] = "S14";
                Sparams[3] = "S21";
                Sparams[4] = "S23";
                Sparams[5] = "S24";
                Sparams[6] = "S31";
                Sparams[7] = "S32";
                Sparams[8] = "S34";
                Sparams[9] = "S41";
                Sparams[10] = "S42";
                Sparams[11] = "S43";

                ReportActivity("Setting DUT Trace count to " + Sparams.Length + " ...");
                VNA.SetTraceCount(1, Sparams.Length);

                //Set trace display format to 4 rows and 3 columns based on the number of traces
                ReportActivity("Setting DUT Trace Display format to 4 rows and 3 columns...");
                // Four rows by three columns holds exactly the twelve traces.
                VNA.SetTraceDisplayLayout(1, (VectorNetworkAnalyzer_Base.DisplayLayout)Rendalor_MS46000x.DisplayLayout.R4C3);


                //For each trace, set trace parameter to forward measurements
                for (int i = 0; i < Sparams.Length; i++)
                {
                    ReportActivity("Setting Trace " + (i + 1) + " SParameter type to " + Sparams[i] + "...");
                    // Trace numbers on the analyzer are 1-based, hence i + 1. Each name must match
                    // a MeasurementParameter member or Enum.Parse throws.
                    VNA.SetMeasurementParameter(1, i + 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), Sparams[i]));
                }

                //For each trace, Set Y Scale, Ref Level, and Ref Position
                ReportActivity("For each trace, Set Y Scale to " + yScale + " dB, Ref Level to " + refLevel + " dB, Ref Position to " + refPosition + " dB...");
                for (int i = 1; i < Sparams.Length + 1; i++)
                {
                    VNA.SetTracePerDivScale(1, i, yScale);
                    VNA.SetTraceReferenceLevel(1, i, refLevel);
                    VNA.SetTraceReferencePosition(1, i, refPosition);
                }

                //For each trace, Toggle Smoothing
                ReportActivity("Set Smoothing for each trace to " + TempDouble + " and turn On...");
                    for (int i = 1; i < Sparams.Length + 1; i++)
                    {
                        VNA.SetSmoothingAperture(1, i, TempDouble);
                        VNA.SetSmoothingState(1, i, (InstrumentObject.State)InstrumentObject.State.ON);
                    }

                //Set Average Switch to Off due to no variance in noisefloor
                ReportActivity("Setting DUT Trace averaging to OFF...");
                VNA.SetAverageState(1, (InstrumentObject.State)InstrumentObject.State.OFF);


                ProgressBar = ProgressBar + 5;


                //Query how many segments are present if in segmented mode.
                int numberofsegments = VNA.GetFrequencySegmentCount(1);
                // Set all segments IFBW to 1000Hz
                if (bool_SegmentedSwitch)
                {
                    // The segment count is queried in both modes but used only in the segmented
                    // branches. Here each segment gets a 1000 Hz IFBW and the same power on ports
                    // 1 to 4.
                    for (int i = 1; i < numberofsegments + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to " + 1000 + " Hz...");
                        VNA.SetIFBW(1, i, 1000);
                        // Set Power for all segments to powerLevel
                        ReportActivity("Setting Segment Power for each port to " + powerLevel + " dBm...");
                        VNA.SetPowerLevelFSEGM(1, 1, i, powerLevel);
                        VNA.SetPowerLevelFSEGM(1, 2, i, powerLevel);
                        VNA.SetPowerLevelFSEGM(1, 3, i, powerLevel);
                        VNA.SetPowerLevelFSEGM(1, 4, i, powerLevel);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + 1000 + " Hz...");
                    // Without segments, the channel IFBW and each of the four port powers are set
                    // once.
                    VNA.SetIFBW(1, 1000);
                    // Set Power for all segments to powerLevel
                    ReportActivity("Setting Power for each port to " + powerLevel + " dBm...");
                    VNA.SetPortPower(1, 1, powerLevel);
                    VNA.SetPortPower(1, 2, powerLevel);
                    VNA.SetPortPower(1, 3, powerLevel);
                    VNA.SetPortPower(1, 4, powerLevel);
                }
                ProgressBar = ProgressBar + 3;

                // Set dut to SWEEP mode to HOLD
                ReportActivity("Setting DUT to Sweep mode to Hold...");
                // After the switch to Hold, sweeps run only when triggered. The smoothing off/on
                // cycle, with its 500 ms and 3000 ms waits, follows this first triggered sweep.
                VNA.SetHoldFunction(1, (VectorNetworkAnalyzer_Base.HoldMode)VectorNetworkAnalyzer_Base.HoldMode.Hold);
                ReportActivity("Triggering Sweep..");
                VNA.TriggerSweep();
                System.Threading.Thread.Sleep(500);
                ReportActivity("Set Smoothing for each trace to 0 and turn OFF...");
                for (int i = 1; i < Sparams.Length + 1; i++)
                {
                    VNA.SetSmoothingAperture(1, i, 0);
                    VNA.SetSmoothingState(1, i, (InstrumentObject.State)InstrumentObject.State.OFF);
                }
                System.Threading.Thread.Sleep(3000);
                ReportActivity("Set Smoothing for each trace to " + TempDouble + " and turn ON...");
                for (int i = 1; i < Sparams.Length + 1; i++)
                {
                    VNA.SetSmoothingAperture(1, i, TempDouble);
                    VNA.SetSmoothingState(1, i, (InstrumentObject.State)InstrumentObject.State.ON);
                }

                // Set IFBW to desired test setting from spec table
                if (bool_SegmentedSwitch)
                {
                    // The measurement bandwidth from field 5 is applied only here, after setup at
                    // 1000 Hz, and is set back to 1000 Hz once the sweeps finish.
                    for (int i = 1; i < numberofsegments + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to " + int_EtcalIFBW.ToString(locale) + " Hz...");
                        VNA.SetIFBW(1, i, int_EtcalIFBW);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + int_EtcalIFBW.ToString(locale) + " Hz...");
                    VNA.SetIFBW(1, int_EtcalIFBW);
                }
                ProgressBar = ProgressBar + 3;
                //Initialize array to store the sum of squares
                double[,] SumOfSquares = new double[Sparams.Length, pointCount];
                // Both arrays are indexed [trace, point]. The accumulation below relies on
                // SumOfSquares starting at zero.
                double[,] NoiseFloorArray = new double[Sparams.Length, pointCount];

                //Run sweep/average routine - comprised of triggering a sweep, store corrected data into array, repeat loop till average sweep count is reached
                for (int sweepCount = 0; sweepCount < numOfSweepsToAvg; sweepCount++)
                {
                    ReportActivity("Triggering Sweep " + (sweepCount + 1) + " of " + numOfSweepsToAvg + ". Sweep will take a while..");
                    // Each pass triggers one sweep and waits 500 ms, then reads all twelve traces.
                    // Every trace is read through the same channel 1 call, so each one is made
                    // active first.
                    VNA.TriggerSweep();
                    System.Threading.Thread.Sleep(500);
                    for (int sParamCount = 0; sParamCount < Sparams.Length; sParamCount++)
                    {
                        ReportActivity("Setting Active trace to " + (sParamCount + 1) + "...");
                        VNA.SetActiveTrace(1, sParamCount + 1);

                        ReportActivity("Retrieving trace data ...");
                        //array to store data from instrument
                        double[] parsedTraceData;
                        string strSweepComplete = "";

                        //Retrieve trace data, which is returned as an array of magnitude values
                        parsedTraceData = VNA.GetTraceData(1, pointCount, ref strSweepComplete);

                        ReportActivity("Converting each trace point to linear, square it, and add to previous sweep to create sum of squares ...");
                        // Squares of linear amplitude are summed per point across sweeps: a -80 dB
                        // reading is 1e-4 linear and adds 1e-8.
                        for (int traceDataCount = 0; traceDataCount < pointCount; traceDataCount++)
                        {
                            //Convert log to linear
                            double linDouble = Math.Pow(10, parsedTraceData[traceDataCount] / 20);
                            //square linear and add to previous sweep
                            SumOfSquares[sParamCount, traceDataCount] = SumOfSquares[sParamCount, traceDataCount] + Math.Pow(linDouble, 2);
                        }
                    }
                    ProgressBar = ProgressBar + 2;

                }
                ReportActivity("For each trace point, find square root of sum of squares, convert to log and add " + dbCorrectionOffset + " dB Power Offset...");
                //For each Noise Floor Trace Point: Square root the Sum of Squares, convert to Log, and Add dbCorrectionOffset. THis is the Noise Floor DB value
                for (int sParamCount = 0; sParamCount < Sparams.Length; sParamCount++)
                {
                    for (int traceDataCount = 0; traceDataCount < pointCount; traceDataCount++)
                    {
                        //Take square root of the sum of squares
                        double avgLinDouble = Math.Sqrt(SumOfSquares[sParamCount, traceDataCount] / numOfSweepsToAvg);
                        //Convert linear double to log value while accounting for absolut vaule and add dbCorrectionOffset
                        double avgLogDouble = Math.Abs(20 * Math.Log10(avgLinDouble));
                        //Add dbCorrection value to Noise Floor value
                        NoiseFloorArray[sParamCount, traceDataCount] = avgLogDouble + dbCorrectionOffset;
                    }
                }
                // Set IFBW to 1000Hz in order to set dut to SWEEP mode to CONT
                if (bool_SegmentedSwitch)
                {
                    for (int i = 1; i < numberofsegments + 1; i++)
                    {
                        ReportActivity("Setting Segment IF Bandwidth to " + 1000 + " Hz...");
                        VNA.SetIFBW(1, i, 1000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + 1000 + " Hz...");
                    VNA.SetIFBW(1, 1000);
                }

                ReportActivity("Setting DUT to continuous sweep mode...");
                VNA.SetHoldFunction(1, (VectorNetworkAnalyzer_Base.HoldMode)VectorNetworkAnalyzer_Base.HoldMode.CONT);
                ProgressBar = ProgressBar + 3;

                // The order matters: NoiseFloor_Iterate reads the array at index 1 and the point
                // count at index 2, which holds only if args was empty on entry.
                args.Add(VNA);
                args.Add(NoiseFloorArray);
                args.Add(pointCount);

                ret = GenericTestClass.ReturnCode.noErrorRet;
            }
            catch (ThreadAbortException)
            {
                ret = GenericTestClass.ReturnCode.abortRet;
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                ret = GenericTestClass.ReturnCode.errorTerminate;
            }
            finally
            {
                // This runs on every exit, success included. It resets progress to 0 and calls
                // ReturnVNAToContinuousSweepCloseDUTSession on the same reference just stored in
                // args, or on null if the analyzer was never created.
                ProgressBar = 0;
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNA);
            }

            return ((int)ret);
        }

        /// <summary>
        /// Checks one trace of the array left by NoiseFloor_Initialize against the test point
        /// limits, saves it to the measurement file and records the lowest value and its frequency
        /// as the summary. args[1] and args[2] are cast before the try, so a missing or mistyped
        /// entry throws out of the method instead of returning errorTerminate.
        /// </summary>
        public int NoiseFloor_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret;
            ret = GenericTestClass.ReturnCode.abortRet;
            
            double[,] testData = (double[,])args[1];
            int pointCount = (int)args[2];

            try
            {
                ProgressBar = 5;

                DataRow specRow;
                specRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string[] stimulas = Strings.Split(specRow["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                // Field 10 is a 1-based trace number in the order used at setup. Outside 1 to 12,
                // the array access throws and the run ends as errorTerminate.
                int SParamNum = Convert.ToInt32(stimulas[10].Trim());

                ProgressBar = ProgressBar + 3;

                string testDescription = specRow["TestDescription"].ToString();
                string measurementDescription = specRow["MeasurementDescription"].ToString();
                
                DataTable dataPointsData = new DataTable();
                // Test point rows are matched to trace points by position, row k with point k. The
                // table therefore has to list points in sweep order, one row per point.
                if (!adapter.GetTestPoints(ref dataPointsData, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                // An empty table is an error here, which also guarantees that Rows[0] below
                // exists.
                if (dataPointsData.Rows.Count == 0)
                {
                	 ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");

                }

                ProgressBar = ProgressBar + 10;

                // Despite its name, this tracks the minimum: starting from double.MaxValue, any
                // lower y replaces it. For y values 82.6, 79.1 and 85.0, it ends at 79.1 with that
                // point's x.
                double maxValue = double.MaxValue;
                double maxX = 0.0;
                GenericTestClass.ReturnCode testResult = GenericTestClass.ReturnCode.noErrorRet;
                int counter = 0;

                ProgressBar += 5;

                double[] yValues = new double[pointCount];
                double[] xValues = new double[pointCount];
                double[] lowerLimit = new double[pointCount];
                double[] upperLimit = new double[pointCount];

                ReportActivity("Determining worst case point of trace...");
                ProgressBar = ProgressBar + 10;

                string xAxisUnit = Convert.ToString(dataPointsData.Rows[0]["Parameter1Unit"]);
                foreach (DataRow row in dataPointsData.Rows)
                {
                    // x is rounded to 6 decimals and y to 2, and the rounded y is the value that
                    // is checked, saved and reported.
                    decimal xVal = Convert.ToDecimal(row["Parameter1"]);
                    xValues[counter] = Math.Round((double)xVal, 6);

                    yValues[counter] = Math.Round(testData[SParamNum - 1, counter], 2);

                    lowerLimit[counter] = Convert.ToDouble(row["TestPointTestSpecLowerLimit"]);
                    upperLimit[counter] = Convert.ToDouble(row["TestPointTestSpecUpperLimit"]);

                    if (yValues[counter] < maxValue)
                    {
                        maxValue = yValues[counter];
                        maxX = xValues[counter]; ;
                    }

                    // Any point outside its own limits fails the test, but the loop continues so
                    // the whole trace is still saved.
                    if ((yValues[counter] > upperLimit[counter]) || (yValues[counter] < lowerLimit[counter]))
                    {
                        testResult = GenericTestClass.ReturnCode.errorRet;
                    }

                    ++counter;
                    // Rows beyond pointCount are ignored. If there are fewer rows than points, the
                    // remaining array entries stay 0 and are saved and reported as such.
                    if (counter > (pointCount-1))
                    {
                        break;
                    }
                }

                ProgressBar = ProgressBar + 10;

                ReportActivity("Storing Trace data to measurement file...");
                // The file gets frequency, noise floor and both limit columns, written to the
                // member measurementFileName.
                SaveTraceToText(measurementFileName, "Frequency (" + xAxisUnit + ")", xValues, 
                    "Noise Floor (dBm)", yValues,
                    "UpperLimit", upperLimit,
                    "LowerLimit", lowerLimit);

                ReportData(testDescription + " (" + measurementDescription + ")", xValues, yValues, upperLimit, lowerLimit);

                ProgressBar = 95;

                //Save Test Result
                System.Data.DataTable dataPointsResults = null;
                // No per-point result table is passed (null by ref). The summary value and
                // position are the minimum and its frequency.
                SaveResultsIntoDatabase(Convert.ToBoolean(testResult), maxValue, maxValue + " dBm",
                    maxX, maxX + " " + xAxisUnit, measurementFileName, ref dataPointsResults, false);

                // testResult is only ever noErrorRet or errorRet here.
                ret = (GenericTestClass.ReturnCode)testResult;
            }
            catch (ThreadAbortException)
            {
                ret = GenericTestClass.ReturnCode.abortRet;
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                ret = GenericTestClass.ReturnCode.errorTerminate;
            }
            finally
            {
                ProgressBar = 100;
            }
            return ((int)ret);
        }

        /// <summary>
        /// Only moves the progress bar. Unlike IFBWFilterCheck_Terminate, it touches neither args
        /// nor the analyzer.
        /// </summary>
        public int NoiseFloor_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode ret;
            ret = GenericTestClass.ReturnCode.abortRet;
            

            try
            {
                ProgressBar = 98;

                ret = GenericTestClass.ReturnCode.noErrorRet;
            }
            catch (ThreadAbortException)
            {
                ret = GenericTestClass.ReturnCode.abortRet;
            }
            catch (Exception e)
            {
                ReportError(e.Message);
                ret = GenericTestClass.ReturnCode.errorTerminate;
            }
            finally
            {
                ProgressBar = 0;
            }

            return ((int)ret);
        }

        /// <summary>
        /// Same body as NoiseFloor, so MultipleMeasurements receives "NoiseFloor_2Port" as the
        /// name.
        /// </summary>
        public int NoiseFloor_2Port()
        {
            object classRef = this;
            return MultipleMeasurements(ref classRef, MethodInfo.GetCurrentMethod().Name);
        }
    	
    }
}
