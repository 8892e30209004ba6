using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using Microsoft.VisualBasic;
using Rendalor.Instrument;
using Rendalor.Instrument.SignalGenerator;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification : Common
    {
        #region DynamicRangeMS46121x_1Port
        /// <summary>
        /// Executes the DynamicRangeMS46121x_1Port measurement iteration.
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with dynamic range measurement</param>
        public int DynamicRangeMS46121x_1Port_Iterate(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;

            // args is filled by an earlier step in this order: [0] is the frequency array in Hz,
            // and [1] is the matching trace data of the same length.
            double[] sweepFrequencyValues = (double[])args[0];
            double[] sweepDynamicRange = (double[])args[1];

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 5;

                // Get test specification from the database
                DataRow dr = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                // Any exception thrown inside the try, including this one, is turned into
                // TestAbortedError by the general catch.
                if (dr == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }
                // Get Spec limit values
                double specLimitValue = Convert.ToDouble(dr["LowerLimit"]);

                //Get START frequency
                decimal lowFrequency = 0;
                decimal startFreq_Hz = GetFrequencyInHertz(ref lowFrequency, dr, "StartFreq");

                //Get STOP frequency
                decimal highFrequency = 0;
                decimal stopFreq_Hz = GetFrequencyInHertz(ref highFrequency, dr, "StopFreq");

                ProgressBar += 3;

                // Get Description Information
                string measurementDescription = dr["TestDescription"].ToString();
                string measurementGroup = dr["MeasurementDescription"].ToString();

                ProgressBar += 10;

                // Find worst case band dynamic range
                double worstCaseResult = double.MaxValue;
                double worstCaseFrequency = 0;

                int index = 0;
                ProgressBar += 5;

                List<double> freqList = new List<double>();
                List<double> measResults = new List<double>();
                List<double> specUpperLimits = new List<double>();

                ReportActivity("Generating band SDR data and determining worst case point...");

                ProgressBar += 10;

                double sfv;

                // Process the filtered data for the min/max band values
                foreach (double sweepFreqValue in sweepFrequencyValues)
                {
                    sfv = (double)sweepFreqValue;
                    // Both ends are inclusive. startFreq_Hz and stopFreq_Hz are in Hz, while
                    // freqList holds MHz rounded to 6 decimals, which is 1 Hz resolution.
                    if (((double)startFreq_Hz <= sfv) && ((double)stopFreq_Hz >= sfv))
                    {
                        freqList.Add(Math.Round(sweepFrequencyValues[index] / 1e6, 6));
                        measResults.Add(Math.Round(sweepDynamicRange[index], 2));
                        specUpperLimits.Add(specLimitValue);

                        // The unrounded reading is compared, but the stored worst case is rounded
                        // to 2 decimals. Because the comparison is strict, the first of several
                        // equal minima is kept. If no point falls within the band, the worst case
                        // stays at double.MaxValue and the frequency stays at 0.
                        if (sweepDynamicRange[index] < worstCaseResult)
                        {
                            worstCaseResult = Math.Round(sweepDynamicRange[index], 2);
                            worstCaseFrequency = Math.Round(sfv / 1e6, 6);
                        }
                    }

                    // The index advances for every sweep point, inside or outside the band, so it
                    // stays aligned with sweepDynamicRange. Moving it inside the if would pair
                    // frequencies with the wrong readings.
                    index++;
                }

                ProgressBar += 10;

                // save and display the measured data
                ReportActivity("Storing Trace data to measurement file...");

                // The single limit list is written to both limit columns so the file keeps the
                // four-column layout used by the other tests.
                SaveTraceToText(measurementFileName, "Frequency (MHz)", freqList.ToArray(), "Dynamic Range (dB)", measResults.ToArray(), "Fake Upper Spec", specUpperLimits.ToArray(), "LowerLimit", specUpperLimits.ToArray());

                // The lower limit is passed for both the upper and lower limit series.
                ReportData(measurementDescription + " (" + measurementGroup + ")", freqList.ToArray(), measResults.ToArray(), specUpperLimits.ToArray(), specUpperLimits.ToArray(),"","");

                // Dynamic range has only a lower limit: the band passes when its smallest value is
                // at or above the limit.
                if (worstCaseResult >= specLimitValue)
                {
                    ret = GenericTestClass.ReturnCode.TestPass;
                }
                else
                {
                    ret = GenericTestClass.ReturnCode.TestFail;
                }

                ProgressBar = 95;

                // save test results
                DataTable testResults = null;
                bool isDirectExit = false;
                // Convert.ToBoolean of the return-code enum maps a zero value to false and any
                // nonzero value to true.
                SaveResultsIntoDatabase(Convert.ToBoolean(ret), worstCaseResult, worstCaseResult.ToString() + " dB", worstCaseFrequency, worstCaseFrequency.ToString() + " MHz", measurementFileName, ref testResults, isDirectExit);
                // A fixed 2 s pause after the results are saved.
                Thread.Sleep(2000);
			}
			catch (System.Threading.ThreadAbortException)
			{
			    // Test aborted manually by user. Do nothing.
			    ret = GenericTestClass.ReturnCode.TestAbortedManually; // Required to allow finally block to close out connection(s)
			}
			catch (Exception prodEx)
			{
			    ReportError(prodEx.Message);
                ret = GenericTestClass.ReturnCode.TestAbortedError; // Required to allow finally block to close out connection(s)
            }
            finally
            {
                // The bar reaches 100 on every path, including abort and error.
                ProgressBar = 100;
            }
            return (int)ret;
        }

        /// <summary>
        /// Executes the DynamicRangeMS46121x_1Port measurement terminate function.
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with DynamicRange measurement</param>
        public int DynamicRangeMS46121x_1Port_Terminate(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 98;

                //  Operation completed successfully return a pass
                ret = GenericTestClass.ReturnCode.TestPass;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Test aborted manually by user. Do nothing.
                ret = GenericTestClass.ReturnCode.TestAbortedManually; // Required to allow finally block to close out connection(s)
            }
            catch (Exception prodEx)
            {
                ReportError(prodEx.Message);
                ret = GenericTestClass.ReturnCode.TestAbortedError; // Required to allow finally block to close out connection(s)
            }
            finally
            {
                // The progress bar is reset to 0 on every path so the next test starts from zero.
                ProgressBar = 0;
            }
            return (int)ret;
        }
        #endregion

        #region ReturnLossAccuracy_1Port
        /// <summary>
        /// Executes the return loss accuracy measurement test
        /// </summary>
        public int ReturnLossAccuracy_1Port()
        {
            // The method name is passed so that MultipleMeasurements can find the matching
            // _Initialize, _Iterate and _Terminate steps of this test.
            object MyClass = this;
            int result = MultipleMeasurements(ref MyClass, System.Reflection.MethodInfo.GetCurrentMethod().Name);
            return result;
        }

        /// <summary>
        /// Executes the ReturnLossAccuracy measurement test
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with return loss accuracy measurement</param>
        public int ReturnLossAccuracy_1Port_Initialize(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;
            Rendalor_MS46000x dutVNA = null;

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 1;
                // Get test specification from the database
                DataRow dr = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (dr == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }
                // split stimulas string into substrings & convert
                string[] stimulisString = Strings.Split(dr["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int64 numberOfDataPoints = Convert.ToInt64(stimulisString[0].Trim());
                Int64 segmentStart = System.Convert.ToInt64(stimulisString[1].Trim());
                Int64 segmentEnd = System.Convert.ToInt64(stimulisString[2].Trim());
                float displayScaleValue = System.Convert.ToSingle(stimulisString[3].Trim());
                float referenceLevelValue = System.Convert.ToSingle(stimulisString[4].Trim());
                int referencePosSetting = System.Convert.ToInt32(stimulisString[5].Trim());
                Int64 ifbwValueAsNumber = System.Convert.ToInt64(stimulisString[6].Trim());
                double dutPowerValue = System.Convert.ToDouble(stimulisString[7].Trim());
                // Field 9 is the calibration file name and field 8 is its directory. They are read
                // in reverse order of their positions in the string.
                string calibrationFullPath = System.Convert.ToString(stimulisString[9].Trim());
                string calDirecotry = System.Convert.ToString(stimulisString[8].Trim());
                string sParameter = dr["SParameter"].ToString();

                ProgressBar += 3;
                // A cancel at the operator prompt becomes OperationCanceledException, which the
                // general catch reports as an aborted error before any instrument is opened.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // open the DUT sessions
                dutVNA = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");

                dutVNA.OpenSession(10000, false, true, true);

                ProgressBar += 3;

                // preset device(s) if requested 
                ReportActivity("Resetting DUT to default setup...");

                dutVNA.Preset(false);

                string calibrationData = System.IO.Path.Combine(calDirecotry, calibrationFullPath);

                //Check Calibration is enabled on DUT
                if (calibrationFullPath.ToUpper(locale).Contains("NA") == false)
                {
                    // attempt to recall the saved calibration
                    dutVNA.RecallCalibrationFile(calibrationData);
                    // verify calibration
                    ReportActivity("Checking Calibration Status...");

                    InstrumentObject.State calibrationStatusState = dutVNA.GetCorrectionsCalibrationState(1);
                    // Remove(0, 1) drops the first character of the enum name before it is shown.
                    this.ReportActivity("Returned Calibration Status = " + calibrationStatusState.ToString().Remove(0, 1) + "...");

                    ProgressBar += 10;

                    if (calibrationStatusState == InstrumentObject.State.ON)
                    {
                        ReportActivity("Successfully recalled calibrated instrument state from location: " + calibrationData + "..." + Environment.NewLine + "Calibration is applied.");
                    }
                    else
                    {
                        ShowExecMessage("DUT reported calibration state as OFF. Please make sure the Reflection calibration has been run on this instrument", MsgBoxStyle.OkOnly, 0);
                        throw (new OperationCanceledException("Calibration is not applied please run Reflection calibration has on this instrument"));
                    }
                }

                // verify number of DUT sweep points
                long numDutDataPoints = 0;

                // When either segment count is nonzero, the DUT point count may equal any of the
                // three configured counts. When both are zero, the configured count is trusted
                // without querying the DUT.
                if (segmentStart > 0 || segmentEnd > 0)
                {
                    numDutDataPoints = dutVNA.GetSweepPoint();
                    if ((numDutDataPoints != numberOfDataPoints) && (numDutDataPoints != segmentStart) && (numDutDataPoints != segmentEnd))
                    {
                        throw (new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine + "Expected: " + numberOfDataPoints + ", or " + segmentStart + ", or " + segmentEnd + " points, DUT returned: " + numDutDataPoints));
                    }
                }
                else
                {
                    numDutDataPoints = numberOfDataPoints;
                }

                ProgressBar += 10;

                // check the DUT sweep type
                bool isSegmentEnabled = false;

                ReportActivity("Checking Dut Sweep Type...");
                // Only channel 1 is checked. Segment sweep needs the IF bandwidth set for each
                // segment rather than once.
                if (dutVNA.GetSweepType(1) == Rendalor_MS46000x.SweepType.Segment)
                {
                    isSegmentEnabled = true;
                }
                // Configure screen layout and formats
                SetDUTSngTraceLayoutFormatSParamResponse(dutVNA, sParameter, VectorNetworkAnalyzer_Base.DisplayType.ForwardReflective, "Log-Mag");
                SetDUTRefPosRefLevYScaleRes(dutVNA, referencePosSetting, referenceLevelValue, displayScaleValue);

                ProgressBar += 5;

                // check if the ALC POWER setting
                if (IsPowerLevelLowHighOption((int)dutPowerValue))
                {
                    SetDUTPowerState(dutVNA, (int)dutPowerValue);
                }
                else
                {
                    ReportActivity("Return loss accuracy will be run at default ALC setting...");
                }
                ProgressBar += 3;

                // check the sweep mode and configure IF BW accordingly
                int numberOfSegments = dutVNA.GetFrequencySegmentCount(1);
                int segNum;
                if (isSegmentEnabled == true)
                {
                    // Segments are numbered from 1 to numberOfSegments inclusive, with a 2 s
                    // settle after each setting.
                    for (segNum = 1; segNum < numberOfSegments + 1; segNum++)
                    {
                        ReportActivity("Setting Segment " + segNum + " IF Bandwidth to " + ifbwValueAsNumber.ToString(this.locale) + " Hz...");
                        dutVNA.SetIFBW(1, segNum, ifbwValueAsNumber);
                        System.Threading.Thread.Sleep(2000);
                    }
                }
                else
                {
                    ReportActivity("Setting IF Bandwidth to " + ifbwValueAsNumber.ToString(this.locale) + " Hz...");
                    dutVNA.SetIFBW(1, ifbwValueAsNumber);
                    System.Threading.Thread.Sleep(2000);
                }

                ReportActivity("Setting DUT to Sweep mode to Hold...");
                // Hold stops the free-running sweep so that the single triggered sweep below is
                // the one read back.
                dutVNA.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                System.Threading.Thread.Sleep(2000);

                ProgressBar += 10;

                // single trigger the DUT and capture data
                dutVNA.TriggerSweep();
                // A fixed 500 ms wait follows the trigger before the frequencies and trace are
                // read.
                System.Threading.Thread.Sleep(500);

                ProgressBar += 10;

                // Both reads use numDutDataPoints, so the two arrays stored in args have the same
                // length.
                double[] sweepFrequencyValues = dutVNA.GetSweepFrequencyValues(1, (int)numDutDataPoints);
                String data_format = "";
                double[] sweepSdrValues = dutVNA.GetTraceData(1, (int)numDutDataPoints, ref data_format);

                ReportActivity("Setting DUT to continuous sweep mode...");

                // Continuous mode is restored here on success. The finally block also calls the
                // close helper, so the DUT is left sweeping on every path.
                dutVNA.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous);

                ProgressBar += 5;

                // place data in shared arguments
                args.Add(sweepFrequencyValues);
                args.Add(sweepSdrValues);

                // operation completed successfully return a pass
                ret = GenericTestClass.ReturnCode.TestPass;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // test aborted manually by user. Do nothing.
                ret = GenericTestClass.ReturnCode.TestAbortedManually; // required to allow finally block to close out connection(s)
            }
            catch (Exception prodEx)
            {
                ReportError(prodEx.Message);
                ret = GenericTestClass.ReturnCode.TestAbortedError; // required to allow finally block to close out connection(s)
            }
            finally
            {
                ProgressBar = 0;
                // This runs on pass, cancel and error alike, and is given dutVNA by ref.
                ReturnVNAToContinuousSweepCloseDUTSession(ref dutVNA, 1);
            }
            return (int)ret;
        }

        /// <summary>
        /// Perform the return loss accuracy measurement iteration
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with return loss accuracy measurement</param>
        public int ReturnLossAccuracy_1Port_Iterate(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;

            // Same layout as the Initialize step puts in args: [0] is frequencies in Hz, and [1]
            // is the log-mag trace read from the DUT.
            double[] sweepFrequencyValues = (double[])args[0];
            double[] sweepReturnLoss = (double[])args[1];

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 5;

                // get test specification from the database
                DataRow dr = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (dr == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }

                // get Spec limit value 
                double specUpperValue = System.Convert.ToDouble(dr["upperLimit"]);
                double specLowerValue = System.Convert.ToDouble(dr["LowerLimit"]);
                // The nominal value is the midpoint of the two limits, and deviation from it
                // decides the worst case. For example, limits of -10 dB and -30 dB give -20 dB, so
                // a point at -12 dB has a delta of 8.
                double specLimitValue = (specUpperValue + specLowerValue) / 2;

                //get lower limit
                decimal lowFrequency = 0;
                decimal startFreq_Hz = GetFrequencyInHertz(ref lowFrequency, dr, "StartFreq");

                //Get upper limit
                decimal highFrequency = 0;
                decimal stopFreq_Hz = GetFrequencyInHertz(ref highFrequency, dr, "StopFreq");

                ProgressBar += 3;

                // get Description Information
                string measurementDescription = dr["TestDescription"].ToString();
                string measurementGroup = dr["MeasurementDescription"].ToString();

                ProgressBar += 10;

                // Find worst case band return loss deviation
                double worstCaseResult = 0;
                double worstCaseFrequency = 0;
                double mr = 0;
                double worstCaseDelta = 0;

                int index = 0;
                ProgressBar += 5;

                double sfv;
                double temp = double.MinValue;
                double freq = double.MinValue;

                List<double> freqList = new List<double>();
                List<double> measResults = new List<double>();
                List<double> specUpperLimits = new List<double>();
                List<double> specLowerLimits = new List<double>();

                ReportActivity("Generating band Return-Loss accuracy data and determining worst case point...");

                ProgressBar += 10;

                // Pass or fail comes from each point checked against both limits, not from the
                // worst-case point. Any single out-of-range point sets this to fail and it never
                // returns to pass.
                GenericTestClass.ReturnCode boRetValue = GenericTestClass.ReturnCode.TestPass;

                // process the filtered data for the min/max band values
                foreach (double sweepFreqValue in sweepFrequencyValues)
                {
                    sfv = (double)sweepFreqValue;
                    // Inclusive band bounds in Hz. Points outside the band are neither plotted nor
                    // judged.
                    if (((double)startFreq_Hz <= sfv) && ((double)stopFreq_Hz >= sfv))
                    {
                        freq = Math.Round(sweepFrequencyValues[index] / 1e6, 6);
                        freqList.Add(freq);
                        temp = Math.Round(sweepReturnLoss[index], 2);
                        measResults.Add(temp);
                        specUpperLimits.Add(specUpperValue);
                        specLowerLimits.Add(specLowerValue);

                        // validate results againts specification
                        if (temp > specUpperValue)
                        {
                            boRetValue = GenericTestClass.ReturnCode.TestFail;
                            ReportError(freq + " MHz data point is out of tolerance on upper limit, upper test limit is: " + specUpperValue + " dB, test result is: " + temp + " dB");
                        }
                        if (temp < specLowerValue)
                        {
                            boRetValue = GenericTestClass.ReturnCode.TestFail;
                            ReportError(freq + " MHz data point is out of tolerance on lower limit, lower test limit is: " + specLowerValue + " dB, test result is: " + temp + " dB");
                        }

                        // screen for the worst case delta, and over-write the worst case info if the current point's delta is worse than band worst case
                        mr = Math.Round(Math.Abs(temp - specLimitValue), 2);
                        // A strict comparison keeps the first frequency on a tie. Because
                        // worstCaseDelta starts at 0, a band where every point sits exactly on the
                        // midpoint reports 0 dB at 0 MHz.
                        if (mr > worstCaseDelta)
                        {
                            worstCaseDelta = mr;
                            worstCaseResult = temp;
                            worstCaseFrequency = freq;
                        }
                    }
                    // Incremented for every point, not only those in band, so
                    // sweepReturnLoss[index] stays paired with the current frequency.
                    index++;
                }

                ProgressBar += 10;

                // save and display the measured data
                ReportActivity("Storing Trace data to measurement file...");

                SaveTraceToText(measurementFileName, "Frequency (MHz)", freqList.ToArray(), "Return Loss (dB)", measResults.ToArray(), "Upper Limit", specUpperLimits.ToArray(), "Lower Limit", specLowerLimits.ToArray());

                ReportData(measurementDescription + " (" + measurementGroup + ")", freqList.ToArray(), measResults.ToArray(), specUpperLimits.ToArray(), specLowerLimits.ToArray(),"","");

                ProgressBar = 95;

                // save test results
                DataTable testResults = null;
                bool isDirectExit = false;
                // The pass flag stored here is the point-by-point verdict. worstCaseResult is the
                // raw reading at the largest deviation, not the deviation itself.
                SaveResultsIntoDatabase(Convert.ToBoolean(boRetValue), worstCaseResult, worstCaseResult.ToString() + " dB", worstCaseFrequency, worstCaseFrequency.ToString() + " MHz", measurementFileName, ref testResults, isDirectExit);
                Thread.Sleep(2000);
                //  Operation completed, return the evaluated result
                ret = boRetValue;
			}
			catch (System.Threading.ThreadAbortException)
			{
			    // Test aborted manually by user. Do nothing.
			    ret = GenericTestClass.ReturnCode.TestAbortedManually; // Required to allow finally block to close out connection(s)
			}
			catch (Exception prodEx)
			{
			    ReportError(prodEx.Message);
                ret = GenericTestClass.ReturnCode.TestAbortedError; // Required to allow finally block to close out connection(s)
            }
            finally
            {
                ProgressBar = 100;
            }
            return (int)ret;
        }

        /// <summary>
        /// Perform the return loss accuracy measurement terminate
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with return loss accuracy measurement</param>
        public int ReturnLossAccuracy_1Port_Terminate(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 98;
                //  Operation completed successfully return a pass
                ret = GenericTestClass.ReturnCode.TestPass;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Test aborted manually by user. Do nothing.
                ret = GenericTestClass.ReturnCode.TestAbortedManually; // Required to allow finally block to close out connection(s)
            }
            catch (Exception prodEx)
            {
                ReportError(prodEx.Message);
                ret = GenericTestClass.ReturnCode.TestAbortedError; // Required to allow finally block to close out connection(s)
            }
            finally
            {
                ProgressBar = 0;
            }
            return (int)ret;
        }
        #endregion

        #region CompressionExtSourceDrive
        /// <summary>
        /// Executes the CompressionExtSourceDrive test
        /// </summary>
        public int CompressionExtSourceDrive()
        {
            // The current method name selects the CompressionExtSourceDrive step methods.
            object MyClass = this;
            int result = MultipleMeasurements(ref MyClass, System.Reflection.MethodInfo.GetCurrentMethod().Name);

            return result;
        }

        /// <summary>
        /// Executes the CompressionExtSourceDrive initialize test iteration.
        /// </summary>
        /// <param name="iteration">The current iteration number of this specific test</param>
        /// <param name="args">Pointer to shared instrument arguments with instrument session</param>
        public int CompressionExtSourceDrive_Initialize(int iteration, ref List<object> args)
        {
            // Default to returning a fail
            GenericTestClass.ReturnCode ret = GenericTestClass.ReturnCode.TestFail;
            Rendalor_MS46000x dutVNA = null;
            Rendalor_MG3690x sigGen = null;

            // The following try/catch/finally block is necessary for any thread abort exceptions and
            // the re-setting of the test progress bar values. DO NOT REMOVE!
            try
            {
                ProgressBar = 1;

                // Get Test Specification from database
                DataRow dr = GetSpecsRow("SpanFreq,SpanFreqUnits,Stimulas");
                if (dr == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }
                // get configuration strings.
                string[] stimulisString = Strings.Split(dr["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                double powerLevelFor7dB = Convert.ToDouble(stimulisString[7].Trim());

                //Open sigGen first to reset the Freq LO bandwidth
                ReportActivity("Opening Signal Generator Session...");

                // The first signal generator in the asset list is used and is cast to this model.
                // A different model throws InvalidCastException, which lands in the error catch.
                var uniqueSigGenAssets = SignalGeneratorFactory.GetSignalGenerators(assets, 1);
                sigGen = (Rendalor_MG3690x)(object)uniqueSigGenAssets[0];
                sigGen.OpenSession(60000, false, true, true);

                //Turn OFF Sig Gen power before switching to avoid below spec condition 
                ReportActivity("Set Signal Generator RF Output to OFF...");
                // The generator is reset and its RF output turned off before the DUT session
                // opens, so no external drive reaches the DUT while it is being preset.
                sigGen.Reset();
                sigGen.SetRFOutputOff();

                // open the DUT sessions
                dutVNA = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                dutVNA.OpenSession(25000, false, true, true);
                ProgressBar += 5;

                // Get Precondition strings
                ulong toggleSweepArgs = System.Convert.ToUInt32(stimulisString[17]);
                ulong toggleHoldModeArgs = System.Convert.ToUInt32(stimulisString[18]);

                // Config DUT pre-settings
                PerformPresetWithCond(dutVNA, toggleSweepArgs, toggleHoldModeArgs);
                ProgressBar += 20;

                decimal startFreq_Hz = dutVNA.GetStartFreq(1);
                decimal stopFreq_Hz = dutVNA.GetStopFreq(1);

                //Config DUT Screen LayOut
                SetDUTSngTraceLayoutFormatSParamResponse(dutVNA, "SKIP", VectorNetworkAnalyzer_Base.DisplayType.ForwardReflective, "Log-Mag");

                // Log and Set DUT Source Power
                ReportActivity("Set DUT source power to " + powerLevelFor7dB + " dBm on all souces..");
                // This holds the DUT port count, and the three loops below run over ports 1 to
                // that count inclusive.
                int numberOfPorts = dutVNA.GetPortCount();
                int indexCounter = 0;
                bool rfState = false;

                for (indexCounter = 1; indexCounter <= numberOfPorts; indexCounter++)
                {
                    // rfState is false, so every port gets the power level with its internal RF
                    // left off.
                    SetDUTPower(dutVNA, 1, indexCounter, powerLevelFor7dB, rfState);
                }

                // set source mode to multiple source
                ReportActivity("Set DUT multiple source mode to ON...");
                dutVNA.SetReceiverConfiguration(1, Rendalor_MS46000x.ReceiverConfiguration.MultiSource);
                ReportActivity("Get DUT multiple source mode state...");
                Rendalor_MS46000x.ReceiverConfiguration verifyMode = dutVNA.GetReceiverConfiguration(1);
                // Only the Standard reading aborts. Any other configuration value is accepted as
                // multiple source.
                if (verifyMode == Rendalor_MS46000x.ReceiverConfiguration.Standard)
                {
                    ReportError("Source mode set to standard S-parameters mode. Exit test...");
                    throw (new OperationCanceledException("Source mode set to standard S-parameters mode. Exit Test..."));
                }
                else
                {
                    ReportActivity("DUT source mode set to multiple source...");
                }
                ReportActivity("Set DUT internal source state to OFF on all sources...");
                for (indexCounter = 1; indexCounter <= numberOfPorts; indexCounter++)
                {
                    //turn off all internal sources
                    dutVNA.SetInternalSourceState(1, Rendalor_MS46000x.IntSourceState.INACTIVE, indexCounter);
                }

                ReportActivity("Get DUT internal source state on all sources...");
                Rendalor_MS46000x.IntSourceState getState;
                for (indexCounter = 1; indexCounter <= numberOfPorts; indexCounter++)
                {
                    //get state on all sources
                    getState = dutVNA.GetInternalSourceState(1, indexCounter);
                    ReportActivity("DUT internal source # " + indexCounter + "  set to " + getState.ToString() + " state ...");
                }

                //Log and Set DUT frequency span
                decimal lowFrequency = 0;
                decimal frequencySpan_Hz = GetFrequencyInHertz(ref lowFrequency, dr, "SpanFreq");

                //Set VNA Span Freq
                dutVNA.SetFreqSpan(frequencySpan_Hz, InstrumentObject.FrequencyUnit.Hz);

                // The operator prompt comes after the DUT is configured and before the external
                // reference is selected.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // set DUT to external reference mode
                ReportActivity("Setting DUT to External Reference...");
                dutVNA.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.External);

                // wait for the reference to take effect
                ReportActivity("Wait 3 seconds for DUT to recognize external reference signal...");
                // A 3 s wait lets the DUT lock to the external 10 MHz before the state is read
                // back. Only a report of InternalFrequencyReference fails the check.
                System.Threading.Thread.Sleep(3000);
                Rendalor_MS46000x.ReferenceSource getRefVal = dutVNA.GetReferenceSource();
                if (getRefVal == Rendalor_MS46000x.ReferenceSource.Internal)
                {
                    ReportActivity("Status: Error DUT Reported reference source as internal, expected external...");
                    throw (new ArgumentOutOfRangeException("DUT Reported reference source as internal, expected external. Please check 10 MHz connections between Synthesizer and VNA"));
                }
                else
                {
                    ReportActivity("Status: Ok DUT Reported reference source as external...");
                }

                // place various instrument objects in shared arguments
                args.Add(dutVNA);
                args.Add(sigGen);
                args.Add(numberOfPorts);
                args.Add(startFreq_Hz);
                args.Add(stopFreq_Hz);

                // operation completed successfully return a pass
                ret = GenericTestClass.ReturnCode.TestPass;
            }
            catch (System.Threading.ThreadAbortException ex)
            {
                // On failure, both sessions are closed here because the finally block only resets
                // the progress bar. On success they are left open for later steps.
                ReturnVNAToContinuousSweepCloseDUTSession(ref dutVNA, 1);
                if (sigGen != null)
                {
                    sigGen.CloseSession();
                    sigGen = null;
                }
                ReportError(ex.Message.ToString());
                ret = GenericTestClass.ReturnCode.TestAbortedManually; // Required to allow finally block to close out connection(s)
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref dutVNA, 1);
                if (sigGen != null)
                {
                    sigGen.CloseSession();
                    sigGen = null;
                }
                ReportError(ex.Message.ToString());
                ret = GenericTestClass.ReturnCode.TestAbortedError; // Required to allow finally block to close out connection(s)
            }
            finally
            {
                ProgressBar = 0;
            }
            return (int)ret;
        }
        #endregion
    }
}
