using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Reflection;
using System.IO;
using System.Diagnostics;
using System.Threading;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;

using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.DatabaseLibrary;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
    /// <summary>
    /// Each test is a group of four methods: an entry point that hands its own name to
    /// MultipleMeasurements, plus _Initialize, _Iterate and _Terminate. These share state only
    /// through the args list.
    /// </summary>
    class VerificationAutoBot : Common
    {
        // Class property members
        private readonly Int64[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        /// <summary>
        /// Common dll errors super class constructor
        /// </summary>
        /// <param name="selectedTestID"></param>
        /// <param name="databaseAdapter"></param>
        /// <param name="pipeName"></param>
        public VerificationAutoBot(Int64[] selectedTestID, Adapter databaseAdapter, String pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            // Store the passed in variables
            this.m_selectedTestID = selectedTestID;
            this.m_databaseAdapter = databaseAdapter;
            this.m_pipeName = pipeName;
        }
        /// <summary>
        /// Object disposal
        /// </summary>
        /// <param name="isDisposing"></param>
        protected override void Dispose(bool isDisposing)
        {
            // Pass on to the Test Library
            base.Dispose(isDisposing);
        }

        public Int32 CorrectedDirectivityLow()
        {
            object thisObject = this;
            // The current method name is passed to MultipleMeasurements, so renaming this method
            // changes the name it receives.
            return base.MultipleMeasurements(ref thisObject, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Provides the initialization function for the automatic test method "Corrected Directivity" This will
        /// initialize the VNA, recall calibration state
        /// and acquire the trace data.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirectivityLow_Initialize(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            // Declare a single object to control the instrument until finally block
            Rendalor_MS46000x control = null;

            // Everything done inside a try block to pass any critical errors back to the GUI.
            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;


                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //store the specifications in convenient local variable names
                string sParameter = paramRow["SParameter"].ToString();
                // Stimulas is a positional comma list whose layout differs for each test method. A
                // missing or non-numeric entry throws here and ends the step with FailedCode.
                string[] Stimulas = Strings.Split(paramRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int64 numSweepPoints = Convert.ToInt64(Stimulas[0].Trim());
                Int64 numSweepPointsOption1 = Convert.ToInt64(Stimulas[1].Trim());
                Int64 numSweepPointsOption2 = Convert.ToInt64(Stimulas[2].Trim());
                Int32 ifBandwidth = Convert.ToInt32(Stimulas[3].Trim());
                float smoothingAperture = Convert.ToSingle(Stimulas[4].Trim());
                float scaleRes = Convert.ToSingle(Stimulas[5].Trim());
                float referenceLevel = Convert.ToSingle(Stimulas[6].Trim());
                Int32 referencePosition = Convert.ToInt32(Stimulas[7].Trim());
                string calPath = Convert.ToString(Stimulas[8].Trim());
                string calFile = Convert.ToString(Stimulas[9].Trim());
                // The parsing accepts only UInt32-range values, which are then widened to UInt64.
                // A negative or larger entry throws an exception.
                UInt64 bypassOption = Convert.ToUInt32(Stimulas[10].Trim());
                UInt64 measCorMode = Convert.ToUInt32(Stimulas[11].Trim());


                //Prompt the user and if test selected to abort, then do so.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new System.OperationCanceledException();

                #endregion

                //Pass the asset list into the VNA object
                control = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

                //Open a session 
                ReportActivity("Opening VNA session...");
                control.OpenSession(20000);
                this.ProgressBar += 5;

                //Reset the instrument to default preset
                PerformPresetWithCond(control, bypassOption, measCorMode);
                this.ProgressBar += 20;

                string partialFound = string.Empty;
                // The name may be replaced by a matched smart calibration file. partialFound is
                // filled by the call and is used only by the transmission test.
                calFile = GetSmartCalFileName(control, calFile, out partialFound);

                //Recall the smart cal file
                string fullCalPath = System.IO.Path.Combine(calPath, calFile);

                control.RecallCalibrationFile(fullCalPath);

                //Check the calibration state
                ReportActivity("Checking Calibration Status...");
                Rendalor.Instrument.InstrumentObject.State calibrationState = control.GetCorrectionsCalibrationState(1);
                // A calibration state other than ON stops the step after the operator acknowledges
                // it. The cancellation exception leads to FailedCode.
                if (calibrationState == Rendalor.Instrument.InstrumentObject.State.ON)
                    ReportActivity("Successfully recalled calibrated instrument state from location: " +
                        fullCalPath + "..." + System.Environment.NewLine + "Calibration is applied.");
                else
                {
                    ShowExecMessage("VNA reported calibration state as OFF. Please make sure the RF-Calibration(s) have been run on this instrument",
                        MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied please run RF-Calibration(s) on this instrument");
                }

                //Check the VNA sweep point if user specified a start and stop
                Int64 actualNumSweepPoints = 0;
                // Sweep points are checked against the instrument only when at least one
                // alternative count is nonzero. Otherwise the configured count is trusted without
                // reading the instrument.
                if (numSweepPointsOption1 > 0 || numSweepPointsOption2 > 0)
                {
                    actualNumSweepPoints = control.GetSweepPoint();
                    // Any one of the three configured counts is accepted because the recalled
                    // calibration file fixes the point count.
                    if (actualNumSweepPoints != numSweepPoints && actualNumSweepPoints != numSweepPointsOption1 && actualNumSweepPoints != numSweepPointsOption2)
                        throw new System.ArgumentOutOfRangeException("Incorrect number of sweep data points on VNA after recalling calibration." +
                            System.Environment.NewLine + "Expected: " + numSweepPoints + ", or " + numSweepPointsOption1 + ", or " + numSweepPointsOption2 + " points, VNA returned: " + actualNumSweepPoints);
                }
                else
                    actualNumSweepPoints = numSweepPoints;

                //Set the RF Ranging to normal low, which forces the IF Gain to low. This is required for higher accuracy for Traveling Wave tube high amplifiers
                ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
                control.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);


                //Manage the wait time for the VNA so that it waits the longer of the required time settling plus the longer time the user sets up the DUT or here the wait settling
                System.Threading.Thread.Sleep(500 + (int)actualNumSweepPoints * 2);
                this.ProgressBar = 50;

                //Set the display to a single log mag trace and make it active. No averaging or smoothing because of single sweep. Turn Main operating bits display off
                SetDUTSngTraceLayoutFormatSParamResponse(control, sParameter, Rendalor_MS46000x.DisplayType.LogMag, "Log-Mag");

                //Set the DUT Reference level, position and Y scale resolution
                SetDUTRefPosRefLevYScaleRes(control, referencePosition, referenceLevel, scaleRes);

                //Set the IF Bandwidth of the DUT
                SetDUTIFBW(control, ifBandwidth);

                if (smoothingAperture > 0)
                {
                    ReportActivity("Setting smoothing aperture to " + smoothingAperture + " % please wait...");
                    control.SetSmoothingAperture(smoothingAperture);
                    // Smoothing is switched on only for a positive aperture; zero or negative
                    // explicitly turns it off.
                    control.SetSmoothingState(InstrumentObject.State.ON);
                    // The extra settle time after enabling smoothing is 500 ms plus 2 ms per
                    // point.
                    System.Threading.Thread.Sleep(500 + (int)actualNumSweepPoints * 2);
                }
                else
                    control.SetSmoothingState(InstrumentObject.State.OFF);

                //Get Frequency data
                ReportActivity("Acquiring sweep frequency points...");
                double[] frequencyData = control.GetSweepFrequencyValues(1, (int)actualNumSweepPoints);
                this.ProgressBar += 15;

                //Trigger the sweep, HOLD after finished. Get Trace LogMag data
                ReportActivity("Please wait for single sweep to complete on all directions of the receiver...");
                // Holding before triggering makes the trace read below come from one completed
                // sweep rather than a continuously updating one.
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                control.TriggerSweep();
                this.ProgressBar = 75;
                ReportActivity("Sweep completed...");

                ReportActivity("Acquiring full band corrected directivity data...");
                string strUnits = "";
                double[] correctedDirectivityData = control.GetTraceData(1, (int)actualNumSweepPoints, ref strUnits);
                this.ProgressBar += 15;

                ReportActivity("Data acquisition completed...");


                //Invert the traces data points for "Corrected Directivity"
                for (int ctrPoints = 0; ctrPoints < correctedDirectivityData.Length; ctrPoints++)
                    correctedDirectivityData[ctrPoints] *= -1.0;

                ReportActivity("Return to continuous sweep...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.HOLDOFF);
                this.ProgressBar = 95;


                //Pass the reference to the calling function
                args.Add(control);
                args.Add(frequencyData);
                args.Add(correctedDirectivityData);

                rc = GenericTestClass.ReturnCode.PassCode;

            }
            catch (System.Threading.ThreadAbortException)
            {
                // The session is closed here only on failure. On success the open control object
                // is handed on through args to the later methods.
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                // An abort is not reported as an error and returns NameNotSetCode instead of
                // FailedCode.
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 0;
            }

            return (int)rc;
        }

        /// <summary>
        /// Provides the iteration function for the automatic test method "Corrected Directivity" This will/
        /// do all the calculating for each point
        /// and graphing result.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirectivityLow_Iterate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Get the passed in variables and Reset the instrument control class by casting the generic class back to instrument control
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];
            double[] frequencyData = (double[])args[1];
            double[] correctedDirectivityData = (double[])args[2];

            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //stores the specifications in convenient local variable names
                string measurementName = paramRow["TestDescription"].ToString();
                string shortDescription = paramRow["MeasurementDescription"].ToString();
                double specLowerLimit = Convert.ToDouble(paramRow["LowerLimit"]);

                #endregion


                decimal startFreqMHz;
                decimal stopFreqMHz;
                decimal startFreqHz;
                decimal stopFreqHz;
                decimal measFrequecyMHz;

                #region Generate and graph results for current frequency band
                //check frequency units
                if (!(paramRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") && paramRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ")))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + System.Environment.NewLine +
                        "The reported start frequency units are: " + paramRow["StartFreqUnits"].ToString() + System.Environment.NewLine + "The reported stop frequency units are: " + paramRow["StopFreqUnits"].ToString());
                }

                //Convert the Start frequency to MHz
                startFreqMHz = 0;
                startFreqHz = GetFrequencyInHertz(ref startFreqMHz, paramRow, "StartFreq");

                //Convert the Stop frequency to MHz
                stopFreqMHz = 0;
                stopFreqHz = GetFrequencyInHertz(ref stopFreqMHz, paramRow, "StopFreq");

                ReportActivity("Setting start frequency to: " + startFreqMHz + " MHz, and stop frequency to: " + stopFreqMHz + " MHz");

                //Set the MS46002A Shockline VNA to the start and stop frequency
                SetShocklineStartStopFrequencies(control, 1, startFreqHz, stopFreqHz);
                // A fixed 3 s wait lets the instrument apply the new start and stop frequencies
                // before the trace is used.
                System.Threading.Thread.Sleep(3000);

                ReportActivity("Generating and Graphing results for current frequency band...");
                double currentIteratorVal = 0;
                double minIteratorVal = double.MaxValue;
                decimal minIteratorFreq = 0;
                measFrequecyMHz = 0;
                List<double> numericTestFrequencyPointList = new List<double>();
                List<double> numericTestResultsList = new List<double>();
                List<double> dataPoint2List = new List<double>();
                List<double> dataPoint3List = new List<double>();
                Rendalor.TestLibrary.Common.GenericTestClass.ReturnCode testFail = ReturnCode.PassCode;
                this.ProgressBar += 10;

                //Store Data frequency point and DUT Trace data within Start and Stop frequency band into list and compute the minimum value.
                for (int ctrPoints = 0; ctrPoints < correctedDirectivityData.Length; ctrPoints++)
                {
                    decimal measFreqHz = Convert.ToDecimal(frequencyData[ctrPoints]);
                    // This is a Hz to MHz conversion: 2,500,000,000 Hz becomes 2500 MHz.
                    measFrequecyMHz = measFreqHz / 1000000;
                    // The band edges are inclusive and compared in Hz. frequencyData and the trace
                    // array must have the same length and order.
                    if (startFreqHz <= measFreqHz && stopFreqHz >= measFreqHz)
                    {
                        currentIteratorVal = Math.Round(correctedDirectivityData[ctrPoints], 2);

                        // The comparison uses the 2-decimal rounded value, so the stored minimum
                        // matches what is plotted. Strict less-than keeps the first frequency
                        // among equal minima.
                        if (currentIteratorVal < minIteratorVal)
                        {
                            minIteratorVal = currentIteratorVal;
                            minIteratorFreq = Math.Round(measFrequecyMHz, 6);
                        }

                        //A lower limit magnitude of 99 dB or more is treated as not set, so no limit is applied or plotted
                        if (Math.Abs(specLowerLimit) >= 99)
                        {
                            dataPoint2List.Add(Double.NaN);
                            dataPoint3List.Add(Double.NaN);
                        }
                        else
                        {
                            // Every out-of-limit point is reported and the run continues. The
                            // result fails if any single point is below the limit.
                            if (currentIteratorVal < specLowerLimit)
                            {
                                testFail = GenericTestClass.ReturnCode.FailedCode;
                                ReportError("Corrected directivity result is out of tolerance on lower limit at: " + measFrequecyMHz + " MHz, lower test limit is: " + specLowerLimit + " dB, test result is: " + currentIteratorVal + " dB");
                            }

                            dataPoint2List.Add(Double.NaN);
                            dataPoint3List.Add(specLowerLimit);
                        }

                        numericTestFrequencyPointList.Add(Math.Round(Convert.ToDouble(measFrequecyMHz), 6));
                        numericTestResultsList.Add(currentIteratorVal);
                    }
                }

                SaveTraceToText(measurementFileName, "Frequency (MHz)", numericTestFrequencyPointList.ToArray(), "Magnitude (dB)", numericTestResultsList.ToArray(), "Upper Limit", null, "Lower Limit", null);
                this.ProgressBar = 20;

                ReportData(measurementName + " (" + shortDescription + ")", numericTestFrequencyPointList, numericTestResultsList, dataPoint2List, dataPoint3List, "", "");
                this.ProgressBar = 95;

                System.Data.DataTable dataInformationTable = null;
                // testFail is an enum converted to bool, so any nonzero code value is saved as
                // true. The saved result is the worst (minimum) value and its frequency.
                SaveResultsIntoDatabase(Convert.ToBoolean(testFail), minIteratorVal, minIteratorVal + " dB", Convert.ToDouble(minIteratorFreq),
                    Convert.ToDouble(minIteratorFreq) + " MHz", measurementFileName, ref dataInformationTable);

                rc = testFail;

                #endregion


            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                //Finish off by setting the progress bar to 100
                this.ProgressBar = 100;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the final cleanup call for the automatic test method "Corrected Directivity" if necessary
        /// to return the VNA to continuous sweep and close the session.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirectivityLow_Terminate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Reset the instrument control class by casting the generic class back to instrument control
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];

            try
            {

                this.ProgressBar = 98;

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                // The session is closed in finally whether or not the try body succeeds. args[0]
                // must hold the control added by _Initialize.
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                this.ProgressBar = 0;
            }

            return (int)rc;
        }

        public Int32 CorrectedSourceMatchLow()
        {
            object thisObject = this;
            return base.MultipleMeasurements(ref thisObject, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Provides the initialization function for the automatic test "CorrectedSourceMatchTest" this will
        /// initialize the VNA, retrieve the noise add if needed
        /// and take the data.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedSourceMatchLow_Initialize(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            // Declare a single object to control the instrument until finally block
            Rendalor_MS46000x control = null;

            // Everything done inside a try block to pass any critical errors back to the GUI.
            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //store the specifications in convenient local variable names
                string sParameter = paramRow["SParameter"].ToString();
                string[] Stimulas = Strings.Split(paramRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int64 numSweepPoints = Convert.ToInt64(Stimulas[0].Trim());
                Int64 numSweepPointsOption1 = Convert.ToInt64(Stimulas[1].Trim());
                Int64 numSweepPointsOption2 = Convert.ToInt64(Stimulas[2].Trim());
                Int32 ifBandwidth = Convert.ToInt32(Stimulas[3].Trim());
                float smoothingAperture = Convert.ToSingle(Stimulas[4].Trim());
                float scaleRes = Convert.ToSingle(Stimulas[5].Trim());
                float referenceLevel = Convert.ToSingle(Stimulas[6].Trim());
                Int32 referencePosition = Convert.ToInt32(Stimulas[7].Trim());
                bool testCheck = Convert.ToBoolean(Stimulas[8].Trim());
                Int32 noiseAddIndex = Convert.ToInt32(Stimulas[9].Trim());
                string csmTestName = Convert.ToString(Stimulas[12].Trim());
                string csmGroupDescription = Convert.ToString(Stimulas[13].Trim());
                string calPath = Convert.ToString(Stimulas[14].Trim());
                string calFile = Convert.ToString(Stimulas[15].Trim());
                UInt64 bypassOption = Convert.ToUInt32(Stimulas[16].Trim());
                UInt64 measCorMode = Convert.ToUInt32(Stimulas[17].Trim());


                //Prompt the user and if test selected to abort, then do so.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new System.OperationCanceledException();

                #endregion

                //Pass the asset list into the VNA object
                control = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

                //Open a session 
                ReportActivity("Opening VNA session...");
                control.OpenSession(20000);
                this.ProgressBar += 5;

                //Reset the instrument to default preset
                PerformPresetWithCond(control, bypassOption, measCorMode);
                this.ProgressBar += 15;


                string partialFound = string.Empty;
                calFile = GetSmartCalFileName(control, calFile, out partialFound);

                //Recall the smart cal file
                string fullCalPath = System.IO.Path.Combine(calPath, calFile);

                control.RecallCalibrationFile(fullCalPath);
                this.ProgressBar += 15;

                //Check the calibration state
                ReportActivity("Checking Calibration Status...");
                Rendalor.Instrument.InstrumentObject.State calibrationState = control.GetCorrectionsCalibrationState(1);
                if (calibrationState == Rendalor.Instrument.InstrumentObject.State.ON)
                    ReportActivity("Successfully recalled calibrated instrument state from location: " +
                        fullCalPath + "..." + System.Environment.NewLine + "Calibration is applied.");
                else
                {
                    ShowExecMessage("VNA reported calibration state as OFF. Please make sure the RF-Calibration(s) have been run on this instrument",
                        MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied please run RF-Calibration(s) on this instrument");
                }

                //Check the VNA sweep point if user specified a start and stop
                Int64 actualNumSweepPoints = 0;
                if (numSweepPointsOption1 > 0 || numSweepPointsOption2 > 0)
                {
                    actualNumSweepPoints = control.GetSweepPoint();
                    if (actualNumSweepPoints != numSweepPoints && actualNumSweepPoints != numSweepPointsOption1 && actualNumSweepPoints != numSweepPointsOption2)
                        throw new System.ArgumentOutOfRangeException("Incorrect number of sweep data points on VNA after recalling calibration. Expected: " +
                            numSweepPoints + " or " + numSweepPointsOption1 + " or " + numSweepPointsOption2 + " points, VNA returned: " + actualNumSweepPoints);
                }
                else
                    actualNumSweepPoints = numSweepPoints;

                //Set the RF Ranging to normal low, which forces the IF Gain to low. This is required for higher accuracy for Traveling Wave tube high amplifiers
                ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
                control.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);

                // The array length comes from Stimulas[9]. A zero length leaves nothing to read,
                // and the check branch later indexes this array.
                string[] addNoiseData = new string[noiseAddIndex];
                string check = string.Empty;

                //Get Database with result data from the "Corrected Source Check" Test
                string groupDescript = "GroupDescription";

                if (testCheck)
                {
                    // The group column name depends on the station type, and the same column name
                    // is used in both the query field list and the filter.
                    if (this.stationType == Adapter.StationType.OCASSEMBLYMODULE)
                        groupDescript = "ServiceGroupDescription";

                    System.Data.DataTable csmPrevMeasRow = null;
                    // This method reads only the latest results for this serial and model. A false
                    // return cancels the test before any noise data is read.
                    if ((this.adapter.GetMeasurementResultLatest(ref csmPrevMeasRow, this.devInfo.SerialNumber, this.devInfo.ModelNumber,
                       this.stationType, "Test,Measurement,Result," + groupDescript, 0, productStatus)) == false)
                    {
                        ReportError("Result data for Corrected Source Match test not found in database for unit " + this.devInfo.SerialNumber +
                                    ". Please make sure the Corrected Source Match test(s) have been run first...");
                        throw new System.OperationCanceledException("Result data for Corrected Source Match test not found in Database for unit " + this.devInfo.SerialNumber);
                    }
                    // Previous results are fetched with measurement names "1_<SParameter>" through
                    // "<noiseAddIndex>_<SParameter>", e.g. "1_S11" and "2_S11", and stored at
                    // indices 0 to noiseAddIndex-1.
                    for (int ctrNoiseAdd = 1; ctrNoiseAdd < noiseAddIndex + 1; ctrNoiseAdd++)
                    {
                        DataRow[] dataRow = null;
                        check = Convert.ToString(ctrNoiseAdd) + "_" + sParameter;
                        // Single quotes are doubled so that names containing an apostrophe remain
                        // valid string literals in the DataTable.Select filter.
                        dataRow = csmPrevMeasRow.Select("Test = '" + csmTestName.Replace("'", "''") + "' AND Measurement = '" + check.Replace("'", "''") + "' AND " + groupDescript + " = '" + csmGroupDescription.Replace("'", "''") + "'");
                        // If no row matches, dataRow[0] throws. The run then ends through the
                        // general catch with FailedCode.
                        addNoiseData[ctrNoiseAdd - 1] = dataRow[0]["Result"].ToString();
                    }
                }

                //Manage the wait time for the VNA so that it waits the longer of the required time settling plus the longer time the user sets up the DUT or here the wait settling
                System.Threading.Thread.Sleep(500 + (int)actualNumSweepPoints * 2);

                this.ProgressBar = 50;
                //Set the display to a single linear magnitude trace and make it active. No averaging or smoothing because of single sweep. Turn Main operating bits display off
                SetDUTSngTraceLayoutFormatSParamResponse(control, sParameter, Rendalor_MS46000x.DisplayType.LIN, "Lin-Mag");

                //Set the DUT Reference level, position and Y scale resolution
                SetDUTRefPosRefLevYScaleRes(control, referencePosition, referenceLevel, scaleRes);

                //Set the IF Bandwidth of the DUT
                SetDUTIFBW(control, ifBandwidth);

                if (smoothingAperture > 0)
                {
                    ReportActivity("Setting smoothing aperture to " + smoothingAperture + " % please wait...");
                    control.SetSmoothingAperture(smoothingAperture);
                    control.SetSmoothingState(InstrumentObject.State.ON);
                    System.Threading.Thread.Sleep(500 + (int)actualNumSweepPoints * 2);
                }
                else
                    control.SetSmoothingState(InstrumentObject.State.OFF);

                //Get Frequency data
                ReportActivity("Acquiring sweep frequency points...");
                double[] frequencyData = control.GetSweepFrequencyValues(1, (int)actualNumSweepPoints);
                this.ProgressBar += 15;

                //Trigger the sweep, HOLD after finished. Get Trace Linear Magnitude data
                ReportActivity("Please wait for single sweep to complete on all directions of the receiver...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                control.TriggerSweep();
                ReportActivity("Sweep completed...");

                //Get Linear Magnitude data
                ReportActivity("Acquiring full band short data linear magnitude...");
                string strUnits = "";
                double[] shortMagnitudeData = control.GetTraceData(1, (int)actualNumSweepPoints, ref strUnits);
                this.ProgressBar += 15;

                ReportActivity("Data acquistion completed...");

                ReportActivity("Return to continuous sweep...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.HOLDOFF);
                this.ProgressBar = 95;


                //Pass the reference to the calling function
                args.Add(control);
                args.Add(frequencyData);
                args.Add(shortMagnitudeData);
                args.Add(testCheck);
                args.Add(addNoiseData);
                args.Add(actualNumSweepPoints);
                args.Add(smoothingAperture);

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 0;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the iteration function for the automatic test "Corrected Source Match" This will/
        /// do all the calculating for each point from the raw sweep data
        /// and graph the result.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedSourceMatchLow_Iterate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Get the passed in variables and Reset the instrument control class by casting the generic class back to instrument control
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];
            double[] frequencyData = (double[])args[1];
            double[] shortMagnitudeData = (double[])args[2];
            // These casts must match the types added in _Initialize: actualNumSweepPoints was
            // boxed as Int64 and smoothingAperture as float.
            bool testCheck = (bool)args[3];
            string[] addNoiseData = (string[])args[4];
            Int64 actualNumSweepPoints = (Int64)args[5];
            float smoothingAperture = (float)args[6];

            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //stores the specifications in convenient local variable names
                string[] Stimulas = Strings.Split(paramRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int32 noiseAddIndex = Convert.ToInt32(Stimulas[10].Trim());
                Double noiseAddCompensation = Convert.ToDouble(Stimulas[11].Trim());
                string measurementName = paramRow["TestDescription"].ToString();
                string shortDescription = paramRow["MeasurementDescription"].ToString();
                double specLowerLimit = Convert.ToDouble(paramRow["LowerLimit"]);
                double dutUpperLimit = double.MinValue;
                // The upper limit column is read only for the check variant. Otherwise it stays
                // MinValue and is not used in the pass/fail decision.
                if (testCheck)
                    dutUpperLimit = Convert.ToDouble(paramRow["upperLimit"]);

                //Data variables
                decimal startFreqMHz;
                decimal stopFreqMHz;
                decimal startFreqHz;
                decimal stopFreqHz;
                double dbChange;
                double minIteratorVal = double.MaxValue;
                double maxIteratorVal = double.MinValue;
                decimal maxIteratorFreq = 0;
                decimal minIteratorFreq = 0;
                decimal resultIteratorFreq = 0;
                List<double> numericTestFrequencyPointList = new List<double>();
                List<double> numericTestResultsList = new List<double>();
                List<double> dataPoint2List = new List<double>();
                List<double> dataPoint3List = new List<double>();
                Rendalor.TestLibrary.Common.GenericTestClass.ReturnCode testFail = ReturnCode.NameNotSetCode;

                #endregion


                #region Generate and graph results for current frequency band

                //check frequency units
                if (!(paramRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") && paramRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ")))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + System.Environment.NewLine +
                        "The reported start frequency units are: " + paramRow["StartFreqUnits"].ToString() + System.Environment.NewLine + "The reported stop frequency units are: " + paramRow["StopFreqUnits"].ToString());
                }

                //Convert the Start frequency to MHz
                startFreqMHz = 0;
                startFreqHz = GetFrequencyInHertz(ref startFreqMHz, paramRow, "StartFreq");

                //Convert the Stop frequency to MHz
                stopFreqMHz = 0;
                stopFreqHz = GetFrequencyInHertz(ref stopFreqMHz, paramRow, "StopFreq");

                this.ProgressBar += 20;

                ReportActivity("Setting start frequency to: " + startFreqMHz + " MHz, and stop frequency to: " + stopFreqMHz + " MHz");

                //Set the MS46002A Shockline VNA to the start and stop frequency
                SetShocklineStartStopFrequencies(control, 1, startFreqHz, stopFreqHz);
                System.Threading.Thread.Sleep(3000);

                this.ProgressBar += 20;

                //Update the smoothing aperture based on the number of points in requested band
                if (smoothingAperture > 0)
                {
                    Int64 bandSweepPoints = control.GetSweepPoint();
                    // The full-band aperture percentage is rescaled to the narrower band so that
                    // it spans the same number of points. For example, 1% at 4001 full points over
                    // 1001 band points gives 1 * 4001 / 1001 = 4.00%. The float cast avoids
                    // integer division.
                    ReportActivity("Setting smoothing aperture to " + System.Math.Round(smoothingAperture * (actualNumSweepPoints / (float)bandSweepPoints), 2) + " % please wait...");
                    control.SetSmoothingAperture((float)System.Math.Round(smoothingAperture * (actualNumSweepPoints / (float)bandSweepPoints), 2));
                    control.SetSmoothingState(InstrumentObject.State.ON);
                    // The settling delay uses the band point count, i.e. 500 ms plus 2 ms per
                    // point: 1001 points wait 2502 ms.
                    System.Threading.Thread.Sleep(500 + (int)bandSweepPoints * 2);
                }
                else
                    control.SetSmoothingState(InstrumentObject.State.OFF);

                //Store Data frequency point and DUT Trace data within Start and Stop frequency band into list.
                for (int ctrPoints = 0; ctrPoints < shortMagnitudeData.Length; ctrPoints++)
                {
                    decimal measFreqMHz = Convert.ToDecimal(frequencyData[ctrPoints]);
                    decimal measFrequecyMHz = measFreqMHz / 1000000;
                    if (startFreqHz <= measFreqMHz && stopFreqHz >= measFreqMHz)
                    {
                        //compute dbChange
                        dbChange = shortMagnitudeData[ctrPoints];

                        //Data logic to report the highest and lowest points from the short band for the measurement return as failure if either are below requirement.
                        if (dbChange < minIteratorVal)
                        {
                            minIteratorVal = dbChange;
                            minIteratorFreq = Math.Round(measFrequecyMHz, 6);
                        }
                        if (dbChange > maxIteratorVal)
                        {
                            maxIteratorVal = dbChange;
                            maxIteratorFreq = Math.Round(measFrequecyMHz, 6);
                        }
                        numericTestFrequencyPointList.Add(Math.Round(Convert.ToDouble(measFrequecyMHz), 6));

                        //Get raw data for SCM
                        numericTestResultsList.Add(dbChange);

                        //2 and 3 data points are required for the sweep window otherwise this creates a false revealing absent of sweep points during the period where the 
                        //needed data for the test has no points to plot theses are here to designatethis data as NaN no result to the sweep window.
                        dataPoint2List.Add(Double.NaN);
                        dataPoint3List.Add(Double.NaN);
                    }
                }
                this.ProgressBar += 20;

                //Compute the correctd source match result
                double shortDataStart = 0;
                double shortDataEnd = 0;

                //Based on the pass or failure of the center range determine if used in computation of output
                if (maxIteratorVal.Equals(minIteratorVal))
                    throw new System.OperationCanceledException("Trace result maximum and minimum may be equivalent please run this test again");
                else
                    shortDataEnd = ((-1 + System.Math.Sqrt(1 + System.Math.Pow((maxIteratorVal - minIteratorVal), 2))) / (maxIteratorVal - minIteratorVal));

                //Initialize the variable
                shortDataStart = Math.Round(-20 * System.Math.Log10(shortDataEnd), 2);

                //Compute the Reflection Tracking based on setup, use of "Corrected Source Check" test would use the previous setup input noise add value
                //Otherwise if there is no "Corrected Source Check" input then just compute Reflect.Tracking.
                if (testCheck)
                {
                    double refMatchPrev = 0;
                    double refTracking = 0;
                    //We use our current index up to desired index -1 
                    refMatchPrev = -1 * Convert.ToDouble(addNoiseData[noiseAddIndex - 1]);
                    ReportActivity("Compute adjusted previous Csm value using noise add value = " + noiseAddCompensation + "...");
                    // The noise-add compensation and the previous match result, both in dB, are
                    // converted to linear and combined. For example, compensation 0.1 gives
                    // 1.01158 - 1 = 0.01158, and previous -30 gives 0.031623, so refTracking is
                    // about 0.0432.
                    refTracking = Math.Pow(10, noiseAddCompensation / 20) - 1 + Math.Pow(10, refMatchPrev / 20);

                    //We want to bound the function as there may be very rare occasion where refTracking > cscValue.
                    if (refTracking > shortDataEnd)
                    {
                        ReportActivity("Reference Csm Previous of " + refMatchPrev + " dB, and current Csm of " + shortDataStart + " dB");
                        ReportActivity("Assign small value to Reflection Tracking = 0.025 dB");
                        shortDataStart = 0.025;
                    }
                    else
                    {
                        //Use the absolute corrected source match value to get reflection tracking
                        ReportActivity("Compute Reflection Tracking. Using Csm Previous of " + refMatchPrev + " dB, and current Csm of " + shortDataStart + " dB");
                        // For example, shortDataEnd 0.05 and refTracking 0.0432 give -20 *
                        // log10(1.0068), which rounds to -0.059. This path rounds to 3 decimals,
                        // unlike the 2 used elsewhere.
                        shortDataStart = Math.Round(-20 * System.Math.Log10(1 + (shortDataEnd - refTracking)), 3);
                    }

                    //Set the corresponding at dB change result with the frequency value to pass to higher caller function
                    if (Math.Abs(1 - maxIteratorVal) > Math.Abs(1 - minIteratorVal))
                        resultIteratorFreq = maxIteratorFreq;
                    else
                        resultIteratorFreq = minIteratorFreq;
                    //Check if the value is within range for pass fail
                    if (shortDataStart < specLowerLimit || shortDataStart > dutUpperLimit)
                    {
                        testFail = GenericTestClass.ReturnCode.FailedCode;
                        ReportError("Reflection Tracking result is out of tolerance at: " + resultIteratorFreq + " MHz, test limits are: " + specLowerLimit + "/" + dutUpperLimit + " dB, test result is: " + shortDataStart + " dB");
                    }
                    else
                    {
                        testFail = GenericTestClass.ReturnCode.PassCode;
                    }

                }
                else
                {
                    //Set the corresponding at dB change result with the frequency value to pass to higher caller function
                    if (Math.Abs(1 - maxIteratorVal) > Math.Abs(1 - minIteratorVal))
                        resultIteratorFreq = maxIteratorFreq;
                    else
                        resultIteratorFreq = minIteratorFreq;

                    //Check if the value is within range for pass fail
                    if (shortDataStart < specLowerLimit)
                    {
                        testFail = GenericTestClass.ReturnCode.FailedCode;
                        ReportError("Corrected source match result is out of tolerance on lower limit at: " + resultIteratorFreq + " MHz, lower test limit is: " + specLowerLimit + " dB, test result is: " + shortDataStart + " dB");
                    }
                    else
                    {
                        testFail = GenericTestClass.ReturnCode.PassCode;
                    }
                }

                SaveTraceToText(measurementFileName, "Frequency (MHz)", numericTestFrequencyPointList.ToArray(), "Raw Linear Data", numericTestResultsList.ToArray(), "Upper Limit", null, "Lower Limit", null);
                this.ProgressBar += 20;

                ReportData("Raw trace data utilized for computation of: " + measurementName + " (" + shortDescription + ")", numericTestFrequencyPointList, numericTestResultsList, dataPoint2List, dataPoint3List, "", "");

                System.Data.DataTable dataInformationTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(testFail), shortDataStart, shortDataStart + " dB", Convert.ToDouble(resultIteratorFreq),
                    Convert.ToDouble(resultIteratorFreq) + " MHz", measurementFileName, ref dataInformationTable);
                this.ProgressBar = 95;

                rc = testFail;

                #endregion


            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 100;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the final cleanup call for the automatic test "Corrected Source Match" 
        /// to communicate with VNA and return the VNA to continuous sweep and close the session.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedSourceMatchLow_Terminate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Reset the instrument control class by casting the generic class back to instrument control
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];

            try
            {
                this.ProgressBar = 98;

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                // The instrument is returned to continuous sweep and the session is closed on
                // every path.
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                this.ProgressBar = 0;
            }

            return (int)rc;
        }

        public Int32 CorrectedDirSourceMatch()
        {
            object thisObject = this;
            return base.MultipleMeasurements(ref thisObject, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Provides the initialization function for the automatic test "Corrected Directivity Source Match" this will
        /// initialize the VNA, recall the calibration
        /// and take the Log-Mag and Real-Imaginary data.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirSourceMatch_Initialize(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            // Declare a single object to control the instrument until finally block
            Rendalor_MS46000x control = null;

            // Everything done inside a try block to pass any critical errors back to the GUI.
            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //store the specifications in convenient local variable names
                string sParameter = paramRow["SParameter"].ToString();
                string[] Stimulas = Strings.Split(paramRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int64 numSweepPoints = Convert.ToInt64(Stimulas[0].Trim());
                Int64 numSweepPointsOption1 = Convert.ToInt64(Stimulas[1].Trim());
                Int64 numSweepPointsOption2 = Convert.ToInt64(Stimulas[2].Trim());
                Int64 averagingFactor = Convert.ToInt64(Stimulas[3].Trim());
                Int32 ifBandwidth = Convert.ToInt32(Stimulas[4].Trim());
                float smoothingAperture = Convert.ToSingle(Stimulas[5].Trim());
                float scaleRes = Convert.ToSingle(Stimulas[6].Trim());
                float referenceLevel = Convert.ToSingle(Stimulas[7].Trim());
                Int32 referencePosition = Convert.ToInt32(Stimulas[8].Trim());
                double xAxisFactor = Convert.ToDouble(Stimulas[9].Trim());
                Int32 decimalPlace = Convert.ToInt32(Stimulas[10].Trim());
                string calPath = Convert.ToString(Stimulas[11].Trim());
                string calFile = Convert.ToString(Stimulas[12].Trim());
                UInt64 bypassOption = Convert.ToUInt32(Stimulas[13].Trim());
                UInt64 measCorMode = Convert.ToUInt32(Stimulas[14].Trim());

                #endregion

                //Pass the asset list into the VNA object
                control = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

                //Open a session 
                ReportActivity("Opening VNA session...");
                // This timeout is longer than the 20000 used by the directivity and source-match
                // tests.
                control.OpenSession(50000);
                this.ProgressBar += 5;

                //Reset the instrument to default preset
                PerformPresetWithCond(control, bypassOption, measCorMode);
                this.ProgressBar += 20;

                string partialFound = string.Empty;
                calFile = GetSmartCalFileName(control, calFile, out partialFound);

                //Recall the smart cal file
                string fullCalPath = System.IO.Path.Combine(calPath, calFile);

                control.RecallCalibrationFile(fullCalPath);

                //Check the calibration state
                ReportActivity("Checking Calibration Status...");
                Rendalor.Instrument.InstrumentObject.State calibrationState = control.GetCorrectionsCalibrationState(1);
                if (calibrationState == Rendalor.Instrument.InstrumentObject.State.ON)
                    ReportActivity("Successfully recalled calibrated instrument state from location: " +
                        fullCalPath + "..." + System.Environment.NewLine + "Calibration is applied.");
                else
                {
                    ShowExecMessage("VNA reported calibration state as OFF. Please make sure the RF-Calibration(s) have been run on this instrument",
                        MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied please run RF-Calibration(s) on this instrument");
                }

                //Check the VNA sweep point if user specified a start and stop
                Int64 actualNumSweepPoints = 0;
                if (numSweepPointsOption1 > 0 || numSweepPointsOption2 > 0)
                {
                    actualNumSweepPoints = control.GetSweepPoint();
                    if (actualNumSweepPoints != numSweepPoints && actualNumSweepPoints != numSweepPointsOption1 && actualNumSweepPoints != numSweepPointsOption2)
                        throw new System.ArgumentOutOfRangeException("Incorrect number of sweep data points on VNA after recalling calibration." +
                            System.Environment.NewLine + "Expected: " + numSweepPoints + ", or " + numSweepPointsOption1 + ", or " + numSweepPointsOption2 + " points, VNA returned: " + actualNumSweepPoints);
                }
                else
                    actualNumSweepPoints = numSweepPoints;

                //Set the RF Ranging to normal low, which forces the IF Gain to low
                ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
                control.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);

                //Manage the wait time for the VNA settling
                System.Threading.Thread.Sleep(3 + (int)actualNumSweepPoints * 2);
                this.ProgressBar = 50;

                //Reduce the number of sweep points in order to increase sweep speed.
                //When the sweep is done the correct frequency values is setup afterwards to save time while computing FIR
                if (averagingFactor > 1)
                {
                    ReportActivity("Please wait reducing the number of sweep points by factor of " + averagingFactor + "...");
                    // This runs before any trace is read, so frequencyData and all traces use the
                    // reduced count that follows.
                    control.SetSweepPoint(actualNumSweepPoints / averagingFactor);
                    // The wait is 1 s plus 5 ms per new point. For example, 1000 points gives 6000
                    // ms.
                    System.Threading.Thread.Sleep(1000 + (5 * (int)(actualNumSweepPoints / averagingFactor)));
                    // The count is read back because the instrument may not apply the exact value
                    // requested.
                    Int64 newSweepPoints = control.GetSweepPoint();
                    // Integer division truncates, and the instrument may round up, so both N /
                    // factor and one more are accepted. For example, 1001 points with factor 4
                    // gives 250, and 251 is also allowed.
                    if (newSweepPoints == actualNumSweepPoints / averagingFactor || newSweepPoints == (actualNumSweepPoints / averagingFactor + 1))
                    {
                        actualNumSweepPoints = newSweepPoints;
                        ReportActivity("Success number of sweep points is now set = " + actualNumSweepPoints + "...");
                    }
                    else
                        throw new System.ArgumentOutOfRangeException("Incorrect number of sweep points on VNA after reducing the number of sweep points by factor of " + averagingFactor + System.Environment.NewLine +
                           "Expected: " + (actualNumSweepPoints / averagingFactor) + ", or " + (actualNumSweepPoints / averagingFactor + 1) + " points, VNA returned: " + newSweepPoints);
                }

                //Set the display to a single log mag trace and make it active. No averaging or smoothing because of single sweep. Turn Main operating bits display off
                SetDUTSngTraceLayoutFormatSParamResponse(control, sParameter, Rendalor_MS46000x.DisplayType.LogMag, "Log-Mag");

                //Set the DUT Reference level, position and Y scale resolution
                SetDUTRefPosRefLevYScaleRes(control, referencePosition, referenceLevel, scaleRes);

                Int64 currentIFBW = control.GetIFBW();

                //Ensure ifBW is no less than 5000 Hz. This is required to lesser the noise floor for highly critical measurement
                if (currentIFBW < 5000)
                    SetDUTIFBW(control, 5000);

                if (smoothingAperture > 0)
                {
                    ReportActivity("Setting smoothing aperture to " + smoothingAperture + " % please wait...");
                    control.SetSmoothingAperture(smoothingAperture);
                    control.SetSmoothingState(InstrumentObject.State.ON);
                    System.Threading.Thread.Sleep(500 + (int)actualNumSweepPoints * 2);
                }
                else
                    control.SetSmoothingState(InstrumentObject.State.OFF);

                //Prompt the user and if test selected to abort, then do so.
                if (this.ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new System.OperationCanceledException();

                // This overrides the earlier 5000 Hz floor with the specification value. The
                // one-second sleep lets the change settle before frequencies are read.
                SetDUTIFBW(control, ifBandwidth);
                System.Threading.Thread.Sleep(1000);

                //Get Frequency data
                ReportActivity("Acquiring sweep frequency points...");
                double[] frequencyData = control.GetSweepFrequencyValues(1, (int)actualNumSweepPoints);
                this.ProgressBar += 15;

                //Trigger the sweep, HOLD after finished. Get Trace Log-mag data.
                ReportActivity("Please wait for single sweep to complete on all directions of the receiver...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                control.TriggerSweep();
                this.ProgressBar = 75;
                ReportActivity("Sweep completed...");

                //Get the Trace data for Log-Mag
                ReportActivity("Acquiring full band trace ripple data Log-Mag format..");
                string strUnits = "";
                double[] magnitudeData = control.GetTraceData(1, (int)actualNumSweepPoints, ref strUnits);
                this.ProgressBar += 15;

                ReportActivity("Log-Mag data acquisition completed...");

                //Change the Format to REAL/Imaginary
                //Allow time for VNA format change
                control.SetDisplayFormat(Rendalor_MS46000x.DisplayType.REALIMAG);
                // There is a fixed two-second wait after the format change, before real/imaginary
                // data is read.
                System.Threading.Thread.Sleep(2000);

                //Get Trace Real-Imaginary data.
                ReportActivity("Acquiring full band trace ripple data Real-Imag format..");
                double[] imaginaryData = null;
                strUnits = "";
                // The real parts are returned and the imaginary parts come back through the ref
                // argument. Both have actualNumSweepPoints entries, matching frequencyData
                // indices.
                double[] realData = control.GetTraceDataPairDualDisplayType(1, (int)actualNumSweepPoints, ref strUnits, ref imaginaryData);
                ReportActivity("Real imaginary data acquisition completed...");


                //Change display back to LogMag
                control.SetDisplayFormat(Rendalor_MS46000x.DisplayType.LogMag);

                ReportActivity("Return to continuous sweep...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.HOLDOFF);
                this.ProgressBar = 95;


                //Pass the reference to the calling function
                args.Add(control);
                args.Add(frequencyData);
                args.Add(magnitudeData);
                args.Add(realData);
                args.Add(imaginaryData);
                args.Add(xAxisFactor);
                args.Add(decimalPlace);
                args.Add(actualNumSweepPoints);
                args.Add(smoothingAperture);

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 0;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the iteration that computes the result from running the automatic test. This will "
        /// gather the ripple data and compute the desired output and pass or failure data.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirSourceMatch_Iterate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Get the passed in variables and control instance from generic object
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];
            double[] frequencyData = (double[])args[1];
            double[] magnitudeData = (double[])args[2];
            double[] realData = (double[])args[3];
            double[] imaginaryData = (double[])args[4];
            double xAxisFactor = (double)args[5];
            // The boxed int is unboxed as int, and the sweep count as Int64, matching how they
            // were added.
            Int32 decimalPlace = (int)args[6];
            Int64 actualNumSweepPoints = (Int64)args[7];
            float smoothingAperture = (float)args[8];

            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Get test specifications from DBase

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //stores the specifications in convenient local variable names

                string measurementName = paramRow["TestDescription"].ToString();
                string shortDescription = paramRow["MeasurementDescription"].ToString();
                double specLowerLimit = Convert.ToDouble(paramRow["LowerLimit"]);

                #endregion

                
                #region Generate and graph results for current frequency band

                //check frequency units
                if (!(paramRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") && paramRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ")))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + System.Environment.NewLine +
                        "The reported start frequency units are: " + paramRow["StartFreqUnits"].ToString() + System.Environment.NewLine + "The reported stop frequency units are: " + paramRow["StopFreqUnits"].ToString());
                }

                decimal startFreqMHz;
                decimal stopFreqMHz;
                decimal startFreqHz;
                decimal stopFreqHz;
                decimal measFrequecyMHz;

                //Convert the Start frequency to MHz
                startFreqMHz = 0;
                startFreqHz = GetFrequencyInHertz(ref startFreqMHz, paramRow, "StartFreq");

                //Convert the Stop frequency to MHz
                stopFreqMHz = 0;
                stopFreqHz = GetFrequencyInHertz(ref stopFreqMHz, paramRow, "StopFreq");

                ReportActivity("Setting start frequency to: " + startFreqMHz + " MHz, and stop frequency to: " + stopFreqMHz + " MHz");

                //Set the MS46002A Shockline VNA to the start and stop frequency
                SetShocklineStartStopFrequencies(control, 1, startFreqHz, stopFreqHz);
                System.Threading.Thread.Sleep(3000);
                
                //Update the smoothing aperture based on fullband and number of points in requested band
                if (smoothingAperture > 0)
                {
                    Int64 bandSweepPoints = control.GetSweepPoint();
                    // This uses the same rescaling as the source-match step. For example, 2% with
                    // 2001 full points and 1001 in band gives about 4.00%.
                    ReportActivity("Setting smoothing aperture to " + System.Math.Round(smoothingAperture * (actualNumSweepPoints / (float)bandSweepPoints), 2) + " % please wait...");
                    control.SetSmoothingAperture((float)System.Math.Round(smoothingAperture * (actualNumSweepPoints / (float)bandSweepPoints), 2));
                    control.SetSmoothingState(InstrumentObject.State.ON);
                    System.Threading.Thread.Sleep(500 + (int)bandSweepPoints * 2);
                }
                else
                    control.SetSmoothingState(InstrumentObject.State.OFF);

                //Process the data of Log-Mag, Real and Imaginary Data
                this.ReportActivity("Computing corrected results and graphing trace ripple data for current frequency band...");

                //Store Data frequency point and DUT Trace data within Start and Stop frequency band into list.
                decimal measFreqMHz = 0;
                List<double> numericTestFrequencyPointList = new List<double>();
                List<double> numericTestResultsList = new List<double>();
                List<double> realPlotList = new List<double>();
                List<double> imgPlotList = new List<double>();
                List<double> dataPoint2List = new List<double>();
                List<double> dataPoint3List = new List<double>();
                Rendalor.TestLibrary.Common.GenericTestClass.ReturnCode testFail = ReturnCode.PassCode;

                this.ProgressBar += 20;

                // Magnitude, real and imaginary arrays are filtered with the same in-band test.
                // This keeps the four lists index-aligned for the circle fitter and the plot.
                for (Int32 ctrPoints = 0; ctrPoints < magnitudeData.Length; ctrPoints++)
                {
                    measFreqMHz = Convert.ToDecimal(frequencyData[ctrPoints]);
                    measFrequecyMHz = measFreqMHz / 1000000;

                    // The band test is inclusive at both ends and is done in Hz, despite the
                    // MHz-style variable name. Converting to decimal avoids double rounding at the
                    // edges.
                    if (startFreqHz <= measFreqMHz && stopFreqHz >= measFreqMHz)
                    {
                        //Frequency list used to plot sweep window
                        numericTestFrequencyPointList.Add(Convert.ToDouble(measFrequecyMHz));

                        //Magnitude data used to plot the sweepwindow ripple trace
                        numericTestResultsList.Add(magnitudeData[ctrPoints]);

                        //Real data used for the least squares circle fitter
                        realPlotList.Add(realData[ctrPoints]);

                        //Imaginary data used for the least squares circle fitter
                        imgPlotList.Add(imaginaryData[ctrPoints]);

                        //2 and 3 data points are here to where the sweep window sets a band limit representing no result or NaN. These are added but will not appear on plot
                        dataPoint2List.Add(Double.NaN);
                        dataPoint3List.Add(Double.NaN);
                    }
                }
                // The classic method runs on the in-band log-mag trace.
                this.ReportActivity("Gathering ripple data using 'Classic' peak - trough method.");
                //Initialize the corrected source match result variable which will be used during calculations
                double csmPeakTrough = 0;
                double largestOffSetMag = 0;
                // This receives, by ref, the frequency of the largest peak-to-trough ripple found,
                // along with its size and offset.
                double xAxisPeakTroughFreq = 0;

                //Call the common source methods to compute the ripple data using the 'Classic' ripple peak to trough method
                ComputePeakToPeakRippleInflectionMethod(numericTestFrequencyPointList.ToArray(), numericTestResultsList.ToArray(), ref csmPeakTrough, ref largestOffSetMag, ref xAxisPeakTroughFreq);

                //Iterate the classic ripple results data to reflection coefficient for the computation
                double iterateReflCoV = IterateRippleToReflectionCoefficient(csmPeakTrough);

                //Compute the corrected source match, use a negative result here
                double csmMinus = -1 * largestOffSetMag + -20 * Math.Log10(iterateReflCoV);

                //Report the progress of the first algorithm
                this.ReportActivity("Peak - trough method Completed");



                //Use the least square circle fitter method here
                this.ReportActivity("Processing trace ripple data using 'Least-Squares' circle fitter method");
                // This starts at MaxValue so the first segment result always replaces it. If
                // decimalPlace <= 1, no segment runs, it stays MaxValue, and the comparison below
                // never selects it.
                double leastSquareSourceMatch = double.MaxValue;
                double xAxisLeastSquareFreq = 0;
                // The least-squares circle fit runs only when decimalPlace is above 1. Otherwise
                // only the classic peak-trough result is used.
                if (decimalPlace > 1)
                {
                    double curFreq;
                    Int32 ctr;

                    //Target to resolve ripple frequency number base on the velocity of propagation
                    double velocity_of_light = 2.9978 * Math.Pow(10, 8);
                    // With xAxisFactor = 100, lambda = 2.9978e8 / (2 * 100 * 1e6) = 1.4989. It is
                    // compared directly against frequencies held in MHz, so xAxisFactor sets the
                    // segment width.
                    double lambda = velocity_of_light / (2 * xAxisFactor * 1000000);

                    Int32 counterEnd = 0;
                    //Represents as the top frequency - start freq i.e 8 GHz - 10 MHz = 7.990 GHz
                    double refDifference = numericTestFrequencyPointList[numericTestFrequencyPointList.Count - 1] - numericTestFrequencyPointList[0];
                    // Segment width in MHz is the band span divided into a whole number of
                    // lambda-wide steps. For example, a span of 7990 with lambda 1.4989 gives
                    // Truncate(5330.58) = 5330 steps, so each step is 1.49906. A span shorter than
                    // lambda truncates to 0 steps, which makes the step positive infinity, and
                    // each segment then runs to the band end.
                    double stepDifference = refDifference / Math.Truncate(refDifference / lambda);
                    double nextLambda = 0;
                    for (ctr = 0; (ctr) < (numericTestFrequencyPointList.Count - 1); ctr++)
                    {
                        //Define the arrays for this band segment
                        var x = new List<Double>();
                        var y = new List<Double>();
                        var dataPointNormalized = new List<Double>();

                        curFreq = 0;
                        counterEnd = 0;
                        // A segment always takes at least one point. It keeps growing until the
                        // look-ahead point reaches one step past the segment start, or the current
                        // point is the last in the band.
                        do
                        {
                            curFreq = numericTestFrequencyPointList[ctr + counterEnd];
                            x.Add(curFreq);
                            y.Add(realPlotList[ctr + counterEnd]);
                            dataPointNormalized.Add(imgPlotList[ctr + counterEnd]);
                            // The look-ahead frequency is advanced only while more than half a
                            // lambda remains before the band end. Near the end, nextLambda keeps
                            // its last value and the loop ends only when curFreq reaches the final
                            // point.
                            if ((lambda / 2) < (numericTestFrequencyPointList[numericTestFrequencyPointList.Count - 1] - curFreq))
                            {
                                // This reads the point after the one just added. It stays in range
                                // because the condition above is false once curFreq is the last
                                // frequency.
                                nextLambda = numericTestFrequencyPointList[ctr + counterEnd + 1];
                            }
                            counterEnd += 1;
                        } while (!((nextLambda >= (numericTestFrequencyPointList[ctr] + stepDifference) || (curFreq >= numericTestFrequencyPointList[numericTestFrequencyPointList.Count - 1]))));

                        //Compute the least squares result
                        double thisResult = ComputeLeastSquaresCorrectedResult(y.ToArray(), dataPointNormalized.ToArray());

                        if (IsEngineeringMode)
                        {
                            this.ReportActivity(System.Environment.NewLine);
                            // Segment boundaries are printed only in engineering mode, so normal
                            // runs show just the final results.
                            this.ReportActivity("Interm result freq band begin: " + x[0] + " MHz,  band end: " + x[x.Count - 1] + " MHz");
                            this.ReportActivity("Interm result using least squares method    = " + Math.Round(thisResult, 2) + " dB, at: " + x[Convert.ToInt32(x.Count / 2)]);
                        }

                        //Initialize our reported results
                        if (thisResult < leastSquareSourceMatch)
                        {
                            leastSquareSourceMatch = thisResult;
                            // The reported frequency is the middle sample of the winning segment.
                            // Integer division picks the upper middle for even counts, e.g. index
                            // 2 of 4.
                            xAxisLeastSquareFreq = x[Convert.ToInt32(x.Count / 2)];
                        }

                        this.ProgressBar += 5;
                        //Exit once the RF input freq has been covered.
                        if (x[x.Count - 1].Equals(numericTestFrequencyPointList[numericTestFrequencyPointList.Count - 1]))
                            break;
                        else
                        {
                            // The segment covered points ctr to ctr+counterEnd-1. Together with
                            // the loop's ctr++, the next segment starts at ctr+counterEnd, so
                            // segments never overlap or skip points.
                            ctr = (ctr + counterEnd) - 1;
                        }
                    }
                }
                this.ReportActivity("'Least-Squares' method Completed");

                double csmXAxisPkTrough = Math.Round(xAxisPeakTroughFreq, 6);

                if (IsEngineeringMode)
                {
                    this.ReportActivity("Classic ripple extraction reports. Largest 'peak-trough' = " + Math.Round(csmPeakTrough, 2) + " dB, at " + Math.Round(xAxisPeakTroughFreq, 6) + " MHz, and offset = " + Math.Round(largestOffSetMag, 2) + " dB");
                }
                this.ReportActivity("Result using classic ripple extraction method  = " + Math.Round(csmMinus, 2) + " dB");
                if (decimalPlace > 1)
                {
                    this.ReportActivity("Result using least squares circle fitter method = " + Math.Round(leastSquareSourceMatch, 2) + " dB");
                }
                SaveTraceToText(measurementFileName, "Frequency (MHz)", numericTestFrequencyPointList.ToArray(), "Trace Ripple Data", numericTestResultsList.ToArray(), "Upper Limit", null, "Lower Limit", null);
                this.ReportData("Raw trace ripple data utilized for computation of: " + measurementName + " (" + shortDescription + ")", numericTestFrequencyPointList, numericTestResultsList, dataPoint2List, dataPoint3List, "", "");

                double csmValue = csmMinus;
                string algo = "Select result: " + Math.Round(csmValue, 2) + " dB, from 'Classic' ripple method as our final result";

                // The lower (worse) of the two method results becomes the final value. The
                // reported frequency switches to the least-squares segment centre only when that
                // method wins.
                if ((decimalPlace > 1) && (leastSquareSourceMatch < csmMinus))
                {
                    csmXAxisPkTrough = Math.Round(xAxisLeastSquareFreq, 6);
                    csmValue = leastSquareSourceMatch;
                    algo = "Select result: " + Math.Round(csmValue, 2) + " dB, from 'Least-Squares' circle fitter method as our final result";
                }
                // The result is rounded to 2 decimals before the limit comparison, so a value like
                // 19.996 compares as 20.00.
                csmValue = Math.Round(csmValue, 2);

                //Check if the value is within range for pass fail
                this.ReportActivity(algo);
                // Only the lower limit applies. A value equal to the limit passes.
                if (csmValue < specLowerLimit)
                {
                    testFail = GenericTestClass.ReturnCode.FailedCode;
                    ReportError(measurementName + " is out of tolerance on lower limit at peak-trough frequency: " + csmXAxisPkTrough + " MHz, lower test limit is: " + specLowerLimit + " dB, test result is: " + csmValue + " dB");
                }
                else
                {
                    testFail = GenericTestClass.ReturnCode.PassCode;
                }

                this.ProgressBar = 95;

                System.Data.DataTable dataInformationTable = null;
                // The saved frequency is the one of the method selected, labelled as the largest
                // peak-trough frequency.
                SaveResultsIntoDatabase(Convert.ToBoolean(testFail), csmValue, csmValue + " dB", csmXAxisPkTrough,
                    csmXAxisPkTrough + " MHz (Frequency at Largest peak-trough)", measurementFileName, ref dataInformationTable);

                rc = testFail;

                #endregion
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 100;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the final iteration that computes the the automatic test "Trace Ripple Corrected Source Match" This will return VNA
        /// to continuous sweep and close session
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 CorrectedDirSourceMatch_Terminate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Reset the instrument control class by casting the generic class back to instrument control
            Rendalor_MS46000x control = (Rendalor_MS46000x)args[0];

            try
            {

                this.ProgressBar = 98;

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                // Cleanup always runs here. The control cast requires _Initialize to have added it
                // at index 0.
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
                this.ProgressBar = 0;
            }

            return (int)rc;
        }

        /// <summary>
        /// MultipleInitialzies are here to gather specs, open a session and check cal state, smart cal
        /// and finally return the data
        /// </summary>
        /// <returns></returns>
        public Int32 TransmissionMeasurementAccuracy()
        {
            object thisObject = this;
            return base.MultipleMeasurements(ref thisObject, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Provides the initialization function for the automatic test "Transmission Measurement Accuracy". This will retrieve
        /// the specifications from database, open communications with DUT, set DUT to default by (Preset)
        /// and recall calibration file. Once the instrument is configured this will gather the frequency and trace data
        /// and return them as numeric arrays.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 TransmissionMeasurementAccuracy_Initialize(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            // Declare a single object to control the instrument until finally block
            Rendalor_MS46000x control = null;

            // Everything done inside a try block to pass any critical errors back to the GUI.
            try
            {
                //Increment the progress bar.
                this.ProgressBar = 1;

                #region Gather Test Specifications

                //Get the test specifications needed for the measurement
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");

                //validate the specifications returned from the query
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");

                //store the specifications in convenient local variable names
                string[] Stimulas = Strings.Split(paramRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                Int64 numSweepPoints = Convert.ToInt64(Stimulas[0].Trim());
                float scaleRes = Convert.ToSingle(Stimulas[1].Trim());
                float referenceLevel = Convert.ToSingle(Stimulas[2].Trim());
                Int32 referencePosition = Convert.ToInt32(Stimulas[3].Trim());
                Int32 ifBandwidth = Convert.ToInt32(Stimulas[4].Trim());
                Int32 powerValue = Convert.ToInt32(Stimulas[5].Trim());
                string calPath = Convert.ToString(Stimulas[6].Trim());
                string calFile = Convert.ToString(Stimulas[7].Trim());
                string criticalMeasPath = Convert.ToString(Stimulas[8].Trim());
                string criticalMeasFile = Convert.ToString(Stimulas[9].Trim());
                string calCharacterizationPath = Convert.ToString(Stimulas[10].Trim());
                // base.ProgressBar and this.ProgressBar are the same member. The increments add up
                // to the running total shown.
                base.ProgressBar += 3;
                //Check the measurement type
                string sParameter = paramRow["SParameter"].ToString();
                string measGroup = paramRow["GroupDescription"].ToString();

                //Prompt the user and if test selected to abort, then do so.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new System.OperationCanceledException("Failed to get Test prompt from Database");
                base.ProgressBar += 7;
                #endregion


                #region Communication and Configuration

                //Pass the asset list into the VNA object
                control = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

                //Open a session 
                ReportActivity("Opening VNA session...");
                control.OpenSession(50000);
                base.ProgressBar += 5;
                string partialFound = string.Empty;
                calFile = GetSmartCalFileName(control, calFile, out partialFound);

                //Setup the full cal path
                string fullCalPath = Path.Combine(calPath, calFile);
                base.ProgressBar += 5;

                //Check for the coarse and Characterization Match Correction, this is very critical test
                if (measGroup.Contains("Second"))
                    CharacterizationTestCheck(partialFound, criticalMeasPath, criticalMeasFile, calCharacterizationPath);

                //Preset the instrument to default
                ReportActivity("Resetting DUT to default setup...");
                // The preset happens before the calibration file is recalled, so the recall is not
                // overwritten.
                control.Preset(false);
                base.ProgressBar += 25;

                //Recall the smart cal file
                ReportActivity("Recall instrument state which has smart calibration..." + fullCalPath.ToString());
                control.RecallCalibrationFile(fullCalPath);

                ReportActivity("Checking Calibration Status...");
                Rendalor.Instrument.InstrumentObject.State calibrationState = control.GetCorrectionsCalibrationState(1);
                if (calibrationState == Rendalor.Instrument.InstrumentObject.State.ON)
                    ReportActivity("Successfully recalled calibrated instrument state from location: " +
                        fullCalPath.ToString() + "..." + System.Environment.NewLine + "Calibration is applied.");
                else
                {
                    ShowExecMessage("Calibration is not applied." + System.Environment.NewLine + "Please run smart calibration on this instrument",
                        MsgBoxStyle.OkOnly, 0);
                    throw new OperationCanceledException("Calibration is not applied." + System.Environment.NewLine + "Please run smart calibration on this instrument");
                }

                this.ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
                control.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);

                //Set sweep mode to linear frequency, write the VNA to ensure it is in a known state
                ReportActivity("Setting DUT Sweep type to Linear ...");
                control.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

                //Set the display to Single trace
                ReportActivity("Setting DUT to Single channel display layout and making it Active...");
                control.SetTraceLayout(Rendalor_MS46000x.DisplayLayout.R1C1);
                control.SetActiveChannel(1);
                base.ProgressBar += 10;

                //Set the number of traces 1
                ReportActivity("Setting DUT Trace count to 1 ...");
                control.SetTraceCount(1, 1);

                this.ReportActivity("Setting DUT Trace Display format to one trace display and make it active...");
                control.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
                control.SetActiveTrace(1, 1);

                //Set Log Magnitude display format
                this.ReportActivity("Setting DUT to Log Magnitude measurement mode...");
                control.SetTraceFormat(1, Rendalor_MS46000x.DisplayType.LogMag);

                //Turn Trace Smoothing off
                this.ReportActivity("Setting DUT Trace Smoothing to OFF...");
                control.SetSmoothingState(1, Rendalor_MS46000x.State.OFF);

                //Turn Averaging off
                this.ReportActivity("Setting DUT Trace averaging to OFF...");
                control.SetAverageState(1, Rendalor_MS46000x.State.OFF);
                base.ProgressBar += 5;

                //Set the parameter type
                this.ReportActivity("Setting Parameter type to " + sParameter + "...");
                // The S-parameter text must match an enum member name exactly, including case.
                // Otherwise Enum.Parse throws and the step fails.
                control.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)System.Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParameter));

                //Set the IFBW to get good resolution
                this.ReportActivity("Setting DUT IF Bandwidth to " + ifBandwidth.ToString(locale) + " Hz...");
                // The integer is cast directly to the IFBandwidth enum, so the specification value
                // must be one that the enum and instrument accept.
                control.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)ifBandwidth);

                //Set scale factor, reference level and reference position
                this.ReportActivity("Setting DUT Y Scale to " + scaleRes.ToString(locale) + " dB...");
                control.SetTracePerDivScale(1, 1, scaleRes);

                this.ReportActivity("Setting DUT Reference Level to " + referenceLevel.ToString(locale) + " dB...");
                control.SetTraceReferenceLevel(1, 1, referenceLevel);

                this.ReportActivity("Setting DUT Reference Position to " + referencePosition.ToString(locale) + " dB...");
                control.SetTraceReferencePosition(1, 1, referencePosition);

                //Set the power for all ports
                ReportActivity("Setting DUT Port1 Power to " + powerValue + " dBm...");
                control.SetPortPower(1, 1, powerValue);

                ReportActivity("Setting DUT Port2 Power to " + powerValue + " dBm...");
                control.SetPortPower(1, 2, powerValue);

                ReportActivity("Setting DUT Port3 Power to " + powerValue + " dBm...");
                control.SetPortPower(1, 3, powerValue);

                ReportActivity("Setting DUT Port4 Power to " + powerValue + " dBm...");
                control.SetPortPower(1, 4, powerValue);
                base.ProgressBar += 10;

                //Get the actual number of sweep points on VNA
                Int64 actualSweepPoints = control.GetSweepPoint(1);
                // An exact match with the configured count is required here, with no alternative
                // counts accepted.
                if (actualSweepPoints != numSweepPoints)
                    throw new OperationCanceledException("The number Sweep points detected '" + actualSweepPoints + "' does not match the number of expected sweep points of " + numSweepPoints);


                #endregion


                #region Sweep the DUT

                //Set Hold
                ReportActivity("Setting DUT Sweep mode to Hold...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                System.Threading.Thread.Sleep(2000);

                //Set up blank arrays for the data
                double[] frequency = null;
                double[] measVal = null;
                string measFormat = "";

                //Retrieve the frequency data
                ReportActivity("Retrieving frequency points ...");
                frequency = control.GetSweepFrequencyValues(1, (int)actualSweepPoints);

                //Trigger Sweep
                ReportActivity("Triggering Sweep...Sweep will take a while..");
                control.TriggerSweep();
                // A fixed 500 ms wait comes after the trigger, before the trace is read.
                System.Threading.Thread.Sleep(500);

                ReportActivity("Retrieving trace data ...");
                measFormat = "";
                measVal = control.GetTraceData(1, (int)actualSweepPoints, ref measFormat);


                #endregion


                #region Prepare return

                //Show progress
                this.ProgressBar = 95;

                //Return to continuous sweep mode
                this.ReportActivity("Setting DUT to continuous sweep mode...");
                control.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.HOLDOFF);
                this.ProgressBar += 3;


                //Pass the reference to the calling function
                args.Add(frequency);
                args.Add(measVal);

                rc = GenericTestClass.ReturnCode.PassCode;
                #endregion
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Unlike the other initializers, this catch does not close the session itself; the
                // finally block does.
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                //Clean up the progress bar
                this.ProgressBar = 0;
                // This test closes the session in finally every time. The control object is not
                // passed in args, and _Iterate and _Terminate do not touch the instrument.
                ReturnVNAToContinuousSweepCloseDUTSession(ref control);
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the iteration for the automatic test "Transmission Measurement Accuracy". This function will retrieve the specifications,
        /// check every point in the band against the limits, determine the worst case point and store the trace.
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 TransmissionMeasurementAccuracy_Iterate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            //Get the passed in variables
            double[] frequencyData = (double[])args[0];
            double[] traceData = (double[])args[1];

            try
            {
                //Increment the progress bar.
                this.ProgressBar = 5;

                #region Read and Process the Data

                //Get the test specifications needed for the measurement which include upper and lower limits, start and stop frequency
                DataRow paramRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription");
                if (paramRow == null)
                    throw new System.NullReferenceException("Failed to get test specifications from Database");


                // The column name here is "upperLimit", which differs in case from "LowerLimit".
                double upperLimit = Convert.ToDouble(paramRow["upperLimit"]);
                double lowerLimit = Convert.ToDouble(paramRow["LowerLimit"]);
                // Worst case is measured from the middle of the limit window. For example, limits
                // 0.2 and -0.2 give a mid of 0, and a point at 0.15 has a distance of 0.15.
                double mid = (upperLimit + lowerLimit) / 2;

                //Convert the Start frequency to MHz
                decimal startFreqMHz = 0;
                decimal startFreqHz = GetFrequencyInHertz(ref startFreqMHz, paramRow, "StartFreq");

                //Convert the Stop frequency to MHz
                decimal stopFreqMHz = 0;
                decimal stopFreqHz = GetFrequencyInHertz(ref stopFreqMHz, paramRow, "StopFreq");

                //Get the measurement and description
                string measurementName = paramRow["TestDescription"].ToString();
                string shortDescription = paramRow["MeasurementDescription"].ToString();

                //Initialize data variables
                List<double> numericTestFrequencyPointList = new List<double>();
                List<double> numericTestResultsList = new List<double>();
                List<double> upperLimitList = new List<double>();
                List<double> lowerLimitList = new List<double>();

                //Show progress
                this.ProgressBar += 30;

                //Initialize result variables
                double resultDbVal = 0;
                double resultFreqMHzVal = 0;
                double wcDataPointDiff = 0;
                double wcResultDbVal = 0;
                Int32 ctrFreqPt = 0;
                double numericFreqDb = double.MinValue;
                double numericTestFreqMHz = double.MinValue;
                Rendalor.TestLibrary.Common.GenericTestClass.ReturnCode testFail = ReturnCode.PassCode;

                //Process all data within the test band
                ReportActivity("Generating and Graphing results for current frequency band (" + startFreqMHz.ToString(locale) + " MHz - " + stopFreqMHz.ToString(locale) + " MHz) and determining worst case point...");

                //Show progress
                this.ProgressBar += 10;

                //Get the data which is within the band
                foreach (double freqData in frequencyData)
                {
                    // The decimal band edges are converted to double to compare with the raw Hz
                    // values. Both edges are inclusive.
                    if (Convert.ToDouble(startFreqHz) <= freqData && Convert.ToDouble(stopFreqHz) >= freqData)
                    {
                        //Frequency values scaled MHz
                        numericTestFreqMHz = Math.Round(frequencyData[ctrFreqPt] / 1000000, 6);
                        numericTestFrequencyPointList.Add(numericTestFreqMHz);

                        //dB values rounded to two dec places
                        numericFreqDb = Math.Round(traceData[ctrFreqPt], 2);
                        numericTestResultsList.Add(numericFreqDb);

                        //Specification limits
                        upperLimitList.Add(upperLimit);
                        lowerLimitList.Add(lowerLimit);

                        //Check to see if out of specs
                        if (numericFreqDb > upperLimit)
                        {
                            testFail = ReturnCode.FailedCode;
                            ReportError(numericTestFreqMHz + " MHz data point is out of tolerance on upper limit, upper test limit is: " +
                                upperLimit + " dB, test result is: " + numericFreqDb + " dB");
                        }
                        if (numericFreqDb < lowerLimit)
                        {
                            testFail = ReturnCode.FailedCode;
                            ReportError(numericTestFreqMHz + " MHz data point is out of tolerance on lower limit, lower test limit is: " +
                                lowerLimit + " dB, test result is: " + numericFreqDb + " dB");
                        }

                        //Keep the point that is furthest from the middle of the limits
                        wcDataPointDiff = Math.Round(Math.Abs(numericFreqDb - mid), 2);
                        // Strict greater-than keeps the first point among ties. If every point
                        // sits exactly at mid, the saved result and frequency stay 0.
                        if (wcDataPointDiff > wcResultDbVal)
                        {
                            wcResultDbVal = wcDataPointDiff;
                            resultDbVal = numericFreqDb;
                            resultFreqMHzVal = numericTestFreqMHz;
                        }
                    }
                    // The increment is outside the band test so that the index follows the foreach
                    // position.
                    ctrFreqPt++;
                }

                //Show progress
                this.ProgressBar += 20;

                //Save the result numeric to file
                this.ReportActivity("Storing Trace data to measurement file...");
                SaveTraceToText(measurementFileName, "Frequency (MHz)", numericTestFrequencyPointList.ToArray(), "Transmission Measurement Accuracy (dB)", numericTestResultsList.ToArray(), "Upper Limit", upperLimitList.ToArray(), "Lower Limit", lowerLimitList.ToArray());

                //Show progress
                this.ProgressBar += 20;

                //Report the data
                ReportData(measurementName + " (" + shortDescription + ")", numericTestFrequencyPointList.ToArray(),
                    numericTestResultsList.ToArray(), upperLimitList.ToArray(), lowerLimitList.ToArray(), "", "");

                //Show progress
                this.ProgressBar = 95;

                //Save the measurement results
                System.Data.DataTable dataInformationTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(testFail), resultDbVal, resultDbVal + " dB", resultFreqMHzVal,
                    resultFreqMHzVal + " MHz", measurementFileName, ref dataInformationTable);



                // A fixed 2 s pause follows the database save before the code is returned.
                System.Threading.Thread.Sleep(2000);
                rc = testFail;

                #endregion            
            }
            catch (System.Threading.ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                //Show progress
                this.ProgressBar = 100;
            }

            return (int)rc;
        }
        /// <summary>
        /// Provides the final cleanup call for the automatic test "Transmission Measurement Accuracy".
        /// </summary>
        /// <param name="iteration">Represents this current iteration, of this method, during the automatic test</param>
        /// <param name="args">Argument list to pass in and out to share data.</param>
        /// <returns>A return code indicating success or failure</returns>
        public Int32 TransmissionMeasurementAccuracy_Terminate(int iteration, ref List<object> args)
        {
            // Set an initial return value
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.NameNotSetCode;

            try
            {
                this.ProgressBar = 98;

                rc = GenericTestClass.ReturnCode.PassCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.NameNotSetCode;
            }
            catch (System.Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.FailedCode;
            }
            finally
            {
                this.ProgressBar = 0;
            }

            return (int)rc;
        }
    }
}
