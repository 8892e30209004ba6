/*
 * Runs a VNA verification test whose steps pass data through a shared argument list.
 * MechanicalStabilityComplexLimits_Initialize opens the analyzer and builds a magnitude trace and
 * a phase trace per port, each normalized against a stored memory trace and given segmented limit
 * lines. It then appends the instrument, the operator's answer, the stop frequency and the point
 * count to the list. CableStability_Iterate reads those four values back by position, takes one
 * held sweep and checks each point against per-point or single limits before saving the results.
 * CableStability_Terminate returns the analyzer to continuous sweep and closes its session.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.VisualBasic;
using System.Threading;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using System.Linq;
using System.Reflection;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    partial class Verification : Common
    {
        /// <summary>
        /// Takes one held sweep on the active trace, checks each point against its limits and
        /// records the reading with the largest magnitude. It then reports, saves and stores the
        /// result, and returns a ReturnCode cast to int.
        /// </summary>
        public int CableStability_Iterate(int iteration,ref List<Object> args)
        {
            // Starts as aborted and is overwritten only on the paths that finish or fail, so any
            // path that skips an assignment reports TEST_ABORTED.
            GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.TEST_ABORTED;
            // The indices match the order in which MechanicalStabilityComplexLimits_Initialize
            // appends to args: instrument, operator answer, stop frequency, point count. These
            // casts run before the try block, so a missing or mistyped entry throws out of the
            // method instead of becoming an error code.
            Rendalor_MS46000x sa = (Rendalor_MS46000x)args[0];
            bool isPassFail = (bool)args[1];
            int NumOfTestPoints = (int)args[2];
            decimal StopFrequency = (decimal)args[3];

            try
            {
                ProgressBar = 5;

                //Get Test info from test specs
                DataRow testRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits," + "Measurement,TestDescription,MeasurementDescription,Stimulas");
                // Throwing here lands in the general catch below, which reports the message,
                // restores continuous sweep and returns TEST_ERROR_RETURN.
                if (testRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                //Get S-Parameter info from stimulus fields
                string[] stimulasValues = testRow["Stimulas"].ToString().Split(',');
                // Reads stimulus positions 11 and 12 as the trace number and the single-limit
                // flag. A field with fewer than 13 comma-separated entries, or a non-numeric or
                // non-boolean value, throws and ends as TEST_ERROR_RETURN.
                int SParamTrace = Convert.ToInt32(stimulasValues[11].Trim());
                bool SingleLimitLines = Convert.ToBoolean(stimulasValues[12].Trim());

                ProgressBar += 3;

                //Capture the test description from the test specification
                string TestDescription = testRow["TestDescription"].ToString();
                string MeasurementDescription = testRow["MeasurementDescription"].ToString();
                string strMeasurementType = "Phase";
                string measurementUnits = "(deg)";
                string measurement = testRow["Measurement"].ToString();
                // The check is case-insensitive, so a Measurement of "LogMag" or "mag" selects
                // magnitude in dB; anything else is treated as phase in degrees.
                if (measurement.ToUpper().Contains("MAG"))
                {
                    strMeasurementType = "Mag";
                    measurementUnits = "(dB)";
                }
                // These extreme values act as placeholders and are replaced only in the
                // single-limit case, which is also the only case that reads them.
                double MinLimitValue = double.MaxValue;
                double MaxLimitValue = double.MinValue;

                if (SingleLimitLines)
                {
                    // With single limit lines, this one pair is copied to every test point in the
                    // loop below.
                    MinLimitValue = Convert.ToDouble(testRow["LowerLimit"]);
                    MaxLimitValue = Convert.ToDouble(testRow["UpperLimit"]);
                }

                //Get the test point values from the test point specifications
                DataTable dtTestPoints = new DataTable();

                //Fetch test Points from TestID of database
                if (!adapter.GetTestPoints(ref dtTestPoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                //Verify the DB test points are available, otherwise output relavant error
                if (dtTestPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                //Get the data to measure
                List<double> freqMultiplier = new List<double>();
                List<double> HFreqLimits = new List<double>();
                List<double> LFreqLimits = new List<double>();

                int NumberOfPointsToSweep = 0;
                // Walks the test point rows in table order and builds three parallel lists:
                // frequencies in MHz, upper limits and lower limits.
                foreach (DataRow rowInDataColumn in dtTestPoints.Rows)
                {
                    decimal frequencyUnits = 0M;

                    //Get testpoint frequency
                    decimal testPointFrequency = GetFrequencyInHertz(ref frequencyUnits, rowInDataColumn, "Parameter1");

                    //Get number of testpoints which are in the stop frequency range and lower and the stop meas frequency
                    if (testPointFrequency <= StopFrequency * (decimal)1e6)
                    {
                        freqMultiplier.Add((double)(testPointFrequency / (decimal)1e6));
                    }

                    //Get Limits from testpoints or single limits
                    if (SingleLimitLines)
                    {
                        HFreqLimits.Add(MaxLimitValue);
                        LFreqLimits.Add(MinLimitValue);
                    }
                    else
                    {
                        HFreqLimits.Add(Convert.ToDouble(rowInDataColumn["TestPointTestSpecUpperLimit"]));
                        LFreqLimits.Add(Convert.ToDouble(rowInDataColumn["TestPointTestSpecLowerLimit"]));
                    }

                    NumberOfPointsToSweep++;

                    // Stops once NumOfTestPoints rows have been processed. For example, with
                    // NumOfTestPoints = 3 the count reaches 3 > 2 after the third row. A value of
                    // 1 or less stops after the first row.
                    if (NumberOfPointsToSweep > NumOfTestPoints - 1)
                    {
                        break;
                    }
                }

                double[] FreqMults = freqMultiplier.ToArray();
                double[] HUpperLines = HFreqLimits.ToArray();
                double[] LLowerLines = LFreqLimits.ToArray();


                //Set up VNA
                ReportActivity("Setting Active trace to " + SParamTrace + "...");
                // Selects which trace the following sweep and data read apply to; the pause gives
                // the instrument time to switch.
                sa.SetActiveTrace(1, SParamTrace);
                Thread.Sleep(500);

                ReportActivity("Setting DUT to Hold mode...");
                // Hold stops free-running sweeps, so the data read below comes from the single
                // sweep triggered explicitly.
                sa.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);

                //Initialize variables for return values and array sizes
                double OutTestValue = 0.0;
                double OutTestFreq = 0.0;

                ProgressBar += 5;

                //allocate arrays to size of return all points
                double[] pOutSweepData = new double[freqMultiplier.Count];
                ReturnCode outTestStatus = ReturnCode.TEST_PASS;
                string pOutStimulusVal = "";
                double[] receiveData;

                //Iterate to make measurements on the VNA
                for (int i = 0; i < 1; i++)
                {
                    //Trigger a single sweep
                    ReportActivity("Triggering Sweep..");
                    sa.TriggerSweep();
                    Thread.Sleep(500);

                    //Get all trace data including all testpoints
                    ReportActivity("Retrieving trace data ...");
                    pOutStimulusVal = "";
                    // Requests freqMultiplier.Count points, so receiveData[j] lines up with
                    // FreqMults[j] and with the limit arrays at the same index.
                    receiveData = sa.GetTraceData(1, freqMultiplier.Count, ref pOutStimulusVal);


                    //Check whether measure value is within the limits and whether its the highest measure value so far
                    bool isNewMaxValue = false;
                    for (int j = 0; j < freqMultiplier.Count; j++)
                    {
                        // Rounding to three decimals happens before the limit check, so 1.2344 is
                        // compared as 1.234.
                        receiveData[j] = Math.Round(receiveData[j], 3);

                        // Compares absolute values but keeps the sign. For readings 0.12, -0.5 and
                        // 0.3, OutTestValue ends as -0.5 at that point's frequency. If every
                        // reading is 0, OutTestValue and OutTestFreq stay 0 and pOutSweepData
                        // stays all zeros.
                        if ((Math.Abs(receiveData[j]) > Math.Abs(OutTestValue)))
                        {
                            OutTestValue = receiveData[j];
                            OutTestFreq = FreqMults[j];
                            isNewMaxValue = true;
                        }
                        // A single point outside its band fails the whole test, and nothing later
                        // in the loop sets the status back to pass.
                        if (receiveData[j] > HUpperLines[j] || receiveData[j] < LLowerLines[j]) { outTestStatus = ReturnCode.TEST_FAIL; }
                    }

                    //Keep the sweep data holding the highest measure value so far
                    if(isNewMaxValue){Array.Copy(receiveData, pOutSweepData, freqMultiplier.Count);}
                }

                //Reset DUT setup to no-hold
                ReportActivity("Setting DUT to continuous sweep...");
                // Undoes the hold from before the sweep. The catch blocks do the same through
                // ReturnVNAToContinuousSweepCloseDUTSession when an exception occurs.
                sa.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous_Sweep);

                // The label combines both descriptions, for example "TestDescription
                // (MeasurementDescription)", and is paired with the frequency, data and both limit
                // arrays.
                ReportData(TestDescription + " (" + MeasurementDescription + ")", FreqMults, pOutSweepData, HFreqLimits.ToArray(), LFreqLimits.ToArray(), "", "");

                //Save the measurement data into this file
                ReportActivity("Storing Trace data to measurement file...");
                // Writes the frequency column in MHz next to the measured column, named "Mag" or
                // "Phase", and the two limit columns to the measurement file.
                SaveTraceToText(base.measurementFileName, "Frequency (MHz)", FreqMults, strMeasurementType, pOutSweepData, "Upper Limit", HFreqLimits.ToArray(), "Lower Limit", LLowerLines.ToArray());

                // Passing requires both in-limit data and a true isPassFail, the operator answer
                // from Initialize. In-limit data with a "No" answer still fails, and so does an
                // out-of-limit point with a "Yes" answer.
                if (outTestStatus == ReturnCode.TEST_PASS && isPassFail)
                {
                    outTestStatus = ReturnCode.TEST_PASS;
                }
                else
                {
                    outTestStatus = ReturnCode.TEST_FAIL;
                }

                // Jumps the progress to near completion before the database write.
                ProgressBar = 95;

                //Store the final test data into the database and fill linked test data table
                System.Data.DataTable linkTestData = null;
                // Stores the peak both as numbers and as display strings, for example "-0.5 (dB)"
                // and "1500 MHz", along with the measurement file name.
                SaveResultsIntoDatabase(Convert.ToBoolean(outTestStatus), OutTestValue, OutTestValue + " " + measurementUnits, OutTestFreq, OutTestFreq + " MHz", base.measurementFileName, ref linkTestData, false);

                //Return final result
                returnCode = outTestStatus;
             }
            catch (ThreadAbortException)
            {
                // On thread abort the analyzer is put back into continuous sweep and its session
                // closed before reporting TEST_ABORTED.
                ReturnVNAToContinuousSweepCloseDUTSession(ref sa, 1);

                returnCode = ReturnCode.TEST_ABORTED;
            } 
            catch (Exception exception)
            {
                // Any other failure gets the same instrument cleanup, and its message is shown
                // through ReportError before TEST_ERROR_RETURN is returned.
                ReturnVNAToContinuousSweepCloseDUTSession(ref sa, 1);

                ReportError(exception.Message);

                returnCode = ReturnCode.TEST_ERROR_RETURN;
            }
            finally
            {
                // Runs on every path, so progress always shows complete when this step returns.
                ProgressBar = 100;
            }

            return (int)returnCode;
        }

        /// <summary>
        /// Closing step: it does no measuring and only marks the run complete, while the finally
        /// block returns the analyzer to continuous sweep and closes its session.
        /// </summary>
        public int CableStability_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.TEST_ABORTED;
            // Like Iterate, this cast sits outside the try block and expects the instrument at
            // args[0].
            Rendalor_MS46000x sa = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;
                returnCode = ReturnCode.TEST_COMPLETE;
            }
            catch (ThreadAbortException)
            {
                returnCode = ReturnCode.TEST_ABORTED;
            }
            catch (Exception exception)
            {
                ReportError(exception.Message);

                returnCode = ReturnCode.TEST_ERROR_RETURN;
            }
            finally
            {
                // Placed in finally, so the instrument is restored and closed whether the body
                // completes, aborts or throws.
                ReturnVNAToContinuousSweepCloseDUTSession(ref sa, 1);
          
                // Resets progress to 0 after cleanup, ready for another run.
                ProgressBar = 0;
            }

            return (int)returnCode;
        }

        /// <summary>
        /// Runs the mechanical stability measurements with complex limits
        /// </summary>
        /// <returns></returns>
        public int MechanicalStabilityComplexLimits()
        {
            // A ref parameter of type object needs a variable of exactly that type, so this is
            // first stored in an object local.
            object testObject = this;
            // GetCurrentMethod().Name evaluates to "MechanicalStabilityComplexLimits", which
            // MultipleMeasurements receives together with this object.
            return base.MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }


        /// <summary>
        /// Validates the stimulus settings, creates and opens the analyzer, and builds a magnitude
        /// and a phase trace per port. It normalizes each trace against memory and adds segmented
        /// limit lines, then appends four values to args for CableStability_Iterate.
        /// </summary>
        public int MechanicalStabilityComplexLimits_Initialize(int iteration,ref List<Object>args)
        {
            GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.TEST_ABORTED;
            // Stays null until the factory succeeds, so a failure before creation passes null to
            // the cleanup call in the catch blocks.
            Rendalor_MS46000x sa = null;

            try
            {
                ProgressBar = 1;

                // Unlike the Iterate step, this request also includes GroupDescription and
                // SParameter.
                DataRow row = this.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits," + "Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (row == null)
                {
                    //Called to get the stimulus information from the database. This step can help generalize the test program (optional) as this 
                    //can get the startStop frequency for the sweep along with IFBW and NumOfPoints but specified values are required for numberOfPorts, NumOfTestPorts, SParams, phaseLim, magLim, etc.
                    throw new NullReferenceException("Failed to get values from the Database \'stimulas\' field");
                }

                // SParameter must be the name of a MeasurementParameter member, for example S11,
                // because it is passed to Enum.Parse below; Enum.Parse throws on any other name.
                string sParameter = row["SParameter"].ToString();
                string[] stimulasValues = row["Stimulas"].ToString().Split(',');
                // The stimulus field is read by position: 0 magnitude scale, 1 phase scale, 2
                // reference level, 3 reference position, 4 IFBW, 5 response type, 7 port count, 9
                // wait time in seconds. Positions 6 and 8 are not read here.
                float magnitudeScale = Convert.ToSingle(stimulasValues[0].Trim());
                float phaseScale = Convert.ToSingle(stimulasValues[1].Trim());
                float referenceLevel = Convert.ToSingle(stimulasValues[2].Trim());
                int referencePosition = Convert.ToInt32(stimulasValues[3].Trim());
                long ifbw = Convert.ToInt32(stimulasValues[4].Trim());
                string responseType = Convert.ToString(stimulasValues[5].Trim());
                int numberOfPorts = Convert.ToInt32(stimulasValues[7].Trim());
                int sweepWaitTime = Convert.ToInt32(stimulasValues[9].Trim());

                //Get magnitude limit segments separated by a ':'
                string[] magnitudeSegments1 = stimulasValues[10].Trim().ToString().Split(new char[]
				{
					':'
				});
                string[] magnitudeSegments2 = stimulasValues[11].Trim().ToString().Split(new char[]
				{
					':'
				});

                //Get phase limit segments separated by a ':'
                string[] phaseSegments1 = stimulasValues[12].Trim().ToString().Split(new char[]
				{
					':'
				});
                string[] phaseSegments2 = stimulasValues[13].Trim().ToString().Split(new char[]
				{
					':'
				});
                ProgressBar += 3;

                //Check the mode and check if the mode is trans or reflect , if not throw exception. Just a check for messed up test setup
                if (responseType.ToUpper(locale) != "TRANS" && responseType.ToUpper(locale) != "REFL")
                {
                    throw new ArgumentException("Incorrect setting in stimulus field for argument 5, S-Parameter response type expected either 'TRANS' or 'REFL', the value returned is: " + responseType);
                }

                // The first operator prompt runs before any instrument connection. Cancel throws
                // an OperationCanceledException, which the general catch turns into
                // TEST_ERROR_RETURN.
                if (this.ShowTestPrompt(1U, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Failed to get test prompt setup instructions from Database");
                }

                //Ensure this model number is valid, if it is valid then create object for VNA
                VectorNetworkAnalyzerFactory.ModelNumber modelNumberObj = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // The revision is stripped from the model number before validation, and the
                // factory is given the validated model, the interface type and the address.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref modelNumberObj))
                {
                    sa = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNumberObj, (Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                //Open device and perform a preset of the applciation
                this.ReportActivity("Opening DUT session...");
                sa.OpenSession(20000, false, true, true);

                ProgressBar += 3;

                this.ReportActivity("Resetting DUT to default setup...");
                // Preset runs after the session opens and before every setting below, so all later
                // changes start from the instrument's default setup.
                sa.Preset(false);

                this.ReportActivity("Turning off High Isolation Mode...");
                sa.SetHighIsolationState(Instrument.InstrumentObject.State.OFF, 1);

                this.ReportActivity("Turning off Phase Compensation...");
                sa.SetPhaseCompensationState(1, Instrument.InstrumentObject.State.OFF);

                //Set the number of traces to twice the number of ports, one magnitude and one phase trace per port
                this.ReportActivity("Setting DUT Trace count to " + (numberOfPorts * 2) + " ...");
                // Traces 1..N carry magnitude and traces N+1..2N carry phase, where N is the port
                // count. The limit loop further down depends on this split.
                sa.SetTraceCount(1, numberOfPorts * 2);

                ProgressBar += 3;

                // With a single port, only the SParameter column decides the measured parameter,
                // and the TRANS/REFL value is not consulted.
                if (numberOfPorts == 1)
                {
                    this.ReportActivity("Mode = Refection, Number of Ports to be tested = 1, Setting Parameter type to " + sParameter + "...");

                    //Set display format for traces to 2 rows, row 1 = mag, row 2 = phase
                    this.ReportActivity("Setting DUT Trace Display format to 2 rows and 1 column...");
                    sa.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                    //Set response type to input S-Param parameter e.g. S11
                    sa.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParameter)); ;

                    this.ReportActivity("Set trace 1 display type = Mag, Set S-Parameter response to " + sParameter + "...");
                    sa.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParameter)); ;
                    // Trace 1 is set to log magnitude and trace 2 to phase, both on the same
                    // S-parameter.
                    sa.SetTraceFormat(1, 1, VectorNetworkAnalyzer_Base.DisplayType.LOGMAG_5);

                    this.ReportActivity("Set trace 2 type = Phase, Set S-Parameter response to " + sParameter + "...");
                    sa.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParameter)); ;
                    sa.SetTraceFormat(1, 2, VectorNetworkAnalyzer_Base.DisplayType.PHASE_6);
                    Thread.Sleep(500);
                }
                else
                {
                    int portCount = numberOfPorts;
                    // Maps the port count to a display grid: 2 gives R2C2, 4 gives R4C2, and 6 or
                    // 8 give R4C4. Any other count, such as 3, throws an ArgumentException.
                    if (portCount != 2)
                    {
                        if (portCount == 4)
                        {
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 2 columns...");
                            sa.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C2);
                        }
                        else if (portCount == 6)
                        {
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 4 columns...");
                            sa.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C4);
                        }
                        else
                        {
                            if (portCount != 8)
                            {
                                throw new ArgumentException("Invalid number of ports defined on stimulus field expected 2, 4, 6, 8 value received is: " + numberOfPorts + "...");
                            }
                            this.ReportActivity("Setting DUT Trace Display format to 4 rows and 4 columns...");
                            sa.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C4);
                        }
                    }
                    else
                    {
                        this.ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
                        sa.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C2);
                    }
                    Thread.Sleep(500);

                    if (responseType.ToUpper(locale) == "TRANS")
                    {
                        this.ReportActivity("Mode = Transmission, Number of Ports to be tested = " + numberOfPorts + "...");

                        //Set the magnitude traces to the transmission S-Parameters
                        for (int port = 1; port < numberOfPorts + 1; port++)
                        {
                            string parameterName = "S";
                            // Builds transmission parameters in port pairs. An odd port p gives
                            // "S" + (p+1) + p, so port 1 gives S21 and port 3 gives S43. An even
                            // port p gives "S" + (p-1) + p, so port 2 gives S12 and port 4 gives
                            // S34.
                            if (port % 2 > 0)
                            {
                                parameterName = parameterName + (1 + port) + port;
                            }
                            else
                            {
                                parameterName = string.Concat(parameterName, (port - 1).ToString(locale), port.ToString(locale)); ;
                            }
                            // Magnitude traces use indices equal to the port number, so for 4
                            // ports traces 1 to 4 are log magnitude.
                            sa.SetMeasurementParameter(1, port, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), parameterName));
                            this.ReportActivity("Set display type = LogMag, Set S-Parameter response to " + parameterName + "...");
                            sa.SetTraceFormat(1, port, VectorNetworkAnalyzer_Base.DisplayType.LOGMAG_5);
                            Thread.Sleep(500);
                        }

                        //Set the phase traces to the transmission S-Parameters
                        for (int port = 1; port < numberOfPorts + 1; port++)
                        {
                            string parameterName = "S";
                            if (port % 2 > 0)
                            {
                                parameterName = parameterName + (1 + port) + port;
                            }
                            else
                            {
                                parameterName = string.Concat(parameterName, (port - 1).ToString(locale), port.ToString(locale)); ;
                            }
                            // The phase traces repeat the same parameters at index port + N, so
                            // with 4 ports, traces 5 to 8 show phase for S21, S12, S43 and S34.
                            sa.SetMeasurementParameter(1, port + numberOfPorts, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), parameterName));
                            this.ReportActivity("Set display type = Phase, Set S-Parameter response to " + parameterName + "...");
                            sa.SetTraceFormat(1, port + numberOfPorts, VectorNetworkAnalyzer_Base.DisplayType.PHASE_6);
                            Thread.Sleep(500);
                        }
                    }
                    // This is a separate if rather than an else, but the earlier validation allows
                    // only one of the two values to match.
                    if (responseType.ToUpper(locale) == "REFL")
                    {
                        this.ReportActivity("Mode = Reflection, Number of Ports to be tested = " + numberOfPorts + "...");

                        //Set the magnitude traces to the reflection S-Parameters
                        for (int port = 1; port < numberOfPorts + 1; port++)
                        {
                            string parameterName = "S";
                            // Reflection uses the same port twice, giving S11, S22 and so on up to
                            // SNN.
                            parameterName = string.Concat(parameterName, port.ToString(locale), port.ToString(locale));
                            sa.SetMeasurementParameter(1, port, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), parameterName));
                            this.ReportActivity("Set display type = LogMag, Set S-Parameter response to " + parameterName + "...");
                            sa.SetTraceFormat(1, port, VectorNetworkAnalyzer_Base.DisplayType.LOGMAG_5);
                            Thread.Sleep(500);
                        }

                        //Set the phase traces to the reflection S-Parameters
                        for (int port = 1; port < numberOfPorts + 1; port++)
                        {
                            string parameterName = "S";
                            parameterName = string.Concat(parameterName, port.ToString(locale), port.ToString(locale));
                            sa.SetMeasurementParameter(1, port + numberOfPorts, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), parameterName));
                            this.ReportActivity("Set display type = Phase, Set S-Parameter response to " + parameterName + "...");
                            sa.SetTraceFormat(1, port + numberOfPorts, VectorNetworkAnalyzer_Base.DisplayType.PHASE_6);
                            Thread.Sleep(500);
                        }
                    }
                }

                //Setup IFBW from stimulus fields
                this.SetDUTIFBW(sa, ifbw);
                ProgressBar += 5;

                //Setup DUT Frequencies
                DataTable specTable = new DataTable();

                //Get specification parameters
                this.GetSpecDataTable((DatabaseLibrary.Adapter)this.adapter, ref specTable);

                //Get start and stop frequency
                decimal startFrequencyInHertz = (decimal)0;
                int numberOfPoints = 0;

                // Returns the stop frequency in Hz and writes the point count and start frequency
                // through the ref parameters. The same Hz stop value is later placed in args.
                decimal stopFrequencyInHertz = GetTestPointsCountStartAndStopFrequency(sa, specTable, ref numberOfPoints, ref startFrequencyInHertz);

                //Set discrete frequency list file for filter low state
                SetDUTDiscreteFrequencyListFilterLow(sa, row, specTable, startFrequencyInHertz / (decimal)1000000.0, stopFrequencyInHertz / (decimal)1000000.0, 1, numberOfPoints, "Parameter1");

                ProgressBar += 3;

                //Wait for sweeps through all the traces
                this.ReportActivity("Please wait to allow DUT to sweep through all traces...");
                // The wait time from stimulus position 9 is in seconds, so a value of 5 gives a
                // 5000 ms pause before the traces are stored to memory.
                Thread.Sleep(sweepWaitTime * 1000);

                float scalePerDivision = magnitudeScale;
                decimal[] pUpperX1 = null;
                decimal[] pLowerX1 = null;
                double[] pUpperY1 = null;
                double[] pLowerY1 = null;
                string unitsSuffix = " dB...";

                // Visits every trace, 1 to 2N, making each active in turn because the later calls
                // act on the active trace.
                for (int k = 1; k < (2 * numberOfPorts) + 1; k++)
                {
                    this.ReportActivity("Setting Active trace to " + k + "...");
                    sa.SetActiveTrace(1, k);
                    System.Threading.Thread.Sleep(500);

                    this.ReportActivity("Clear limit segments on trace " + k + "...");
                    sa.ClearLimitsOnActiveTrace(1);

                    this.ReportActivity("Storing trace " + k + " to memory...");
                    // Stores the current trace and divides live data by it, so each trace then
                    // shows change relative to the moment it was stored, as current trace / memory
                    // trace.
                    sa.StoreTraceToMemory(1);

                    this.ReportActivity("Setting trace Math operation on trace " + k + " to division...");
                    sa.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                    this.ReportActivity("Displaying new normalized trace " + k + " = (current trace / memory trace)");
                    sa.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);

                    // Traces above N are phase traces, so they take the phase scale, the phase
                    // segments and degree units; traces up to N use the magnitude values.
                    if (k > numberOfPorts)
                    {
                        scalePerDivision = phaseScale;
                        LimitLineFreqSegments(phaseSegments1, phaseSegments2, out pUpperX1, out pLowerX1, out pUpperY1, out pLowerY1);
                        unitsSuffix = " deg...";
                    }
                    else
                    {
                        scalePerDivision = magnitudeScale;
                        LimitLineFreqSegments(magnitudeSegments1, magnitudeSegments2, out pUpperX1, out pLowerX1, out pUpperY1, out pLowerY1);
                        unitsSuffix = " dB...";
                    }

                    this.ReportActivity("Setting Trace " + k + " magnitude Y scale to " + scalePerDivision + unitsSuffix);
                    sa.SetTracePerDivScale(1, k, (float)scalePerDivision);

                    this.ReportActivity("Setting Trace " + k + " Reference Level to " + referenceLevel + unitsSuffix);
                    // The same reference level from the stimulus field is applied to both
                    // magnitude and phase traces.
                    sa.SetTraceReferenceLevel(1, k, (float)referenceLevel);

                    this.ReportActivity("Setting Trace " + k + " reference position to graticule " + referencePosition + "...");
                    sa.SetTraceReferencePosition(1, k, referencePosition);

                    System.Threading.Thread.Sleep(500);

                    // Limits are set on the active trace, which was cleared of old segments
                    // earlier in this pass.
                    SetLimitLines(sa, 1, pUpperX1, pLowerX1, pUpperY1, pLowerY1, unitsSuffix);

                    this.ReportActivity("Turning On Limits Display...");
                    sa.SetLimitDisplayState(1, Rendalor.Instrument.InstrumentObject.State.ON);
                    // Gives the instrument time to apply each trace's limit display before the
                    // next trace is selected.
                    Thread.Sleep(2000);

                    ProgressBar += 3;
                }

                // Yes sets operatorConfirmed, No leaves it false, and Cancel aborts the test as an
                // error.
                MsgBoxResult dlgRes = this.ShowTestPrompt(2U, MsgBoxStyle.YesNoCancel);
                if (dlgRes == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User Aborted the Mechanical Stability Test...");
                }
                bool operatorConfirmed = false;
                if (dlgRes == MsgBoxResult.Yes)
                {
                    operatorConfirmed = true;
                }

                ProgressBar += 3;

                // The order is fixed because CableStability_Iterate reads these by index 0 to 3.
                // The indices assume args was empty on entry, since Add appends after any existing
                // items.
                args.Add(sa);
                args.Add(operatorConfirmed);
                args.Add(stopFrequencyInHertz);
                args.Add(numberOfPoints);

                // Reports TEST_COMPLETE rather than a pass, because no measurement is judged in
                // this step.
                returnCode = ReturnCode.TEST_COMPLETE;
            }
            catch (ThreadAbortException)
            {
                // Cleanup runs with whatever sa holds, which may still be null if the failure came
                // before the factory call.
                ReturnVNAToContinuousSweepCloseDUTSession(ref sa, 1);

                returnCode = ReturnCode.TEST_ABORTED;
            }
            catch (Exception exception)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref sa, 1);

                ReportError(exception.Message);

                returnCode = ReturnCode.TEST_ERROR_RETURN;
            }
            finally
            {
                // Progress is reset to 0 on every path, including success, before the next step
                // runs.
                ProgressBar = 0;
            }

            return (int)returnCode;
        }
    }
}
