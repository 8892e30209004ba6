/*
 * Runs calibration-verification tests on a vector network analyzer. Each test reads its settings
 * from a database spec row, drives the instrument through a session, derives dB or linear results
 * from sweep or error-coefficient data, and checks them against the row's limits before saving
 * traces and results. Every test has a public entry method plus _Initialize, _Iterate and
 * _Terminate methods that share one List<Object> args: Initialize prepares the analyzer and
 * appends captured data, Iterate reads those items back by position and evaluates one frequency
 * band, and Terminate ends the work. Initialize must therefore succeed before Iterate, and the
 * order in which Initialize adds items is the order in which Iterate casts them. The first four
 * tests keep the analyzer open in args until Terminate closes it, while the two transmission tests
 * close the session at the end of Initialize and pass only data on.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Numerics;
using System.Threading;

using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;

using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
    /// <summary>
    /// Members called here without qualification, such as GetSpecsRow, ReportActivity, ProgressBar,
    /// devInfo, assets, measurementFileName, locale and IsEngineeringMode, are not declared in this
    /// class, so they must come from the Common base chain. Each test method turns its outcome into
    /// a GenericTestClass.ReturnCode cast to int.
    /// </summary>
    class Verification : Common
    {
        /// <summary>
        /// Stores the selected test ids
        /// </summary>
        private readonly long[] m_selectedTestID;

        /// <summary>
        /// Contains all database related operations
        /// </summary>
        private readonly Adapter m_databaseAdapter;

        /// <summary>
        /// Contains the name of the pipe used to communicate with the application
        /// </summary>
        private readonly string m_pipeName;

        /// <summary>
        /// Passes all three arguments unchanged to the Common constructor and also keeps them in
        /// this class's read-only fields. Nothing here validates them, so null or empty values
        /// reach the base exactly as given.
        /// </summary>
        public Verification(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            this.m_selectedTestID = selectedTestID;
            this.m_databaseAdapter = databaseAdapter;
            this.m_pipeName = pipeName;
        }

        /// <summary>
        /// Adds no cleanup of its own. Instrument sessions opened by the tests are closed inside
        /// the test methods through ReturnVNAToContinuousSweepCloseDUTSession, not here.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        #region Public Tests

        #region RawDirSourceMatch

        /// <summary>
        /// Hands this instance and the string "RawDirSourceMatch", the running method's own name
        /// obtained through reflection, to MultipleMeasurements. That string is the same prefix
        /// carried by the _Initialize, _Iterate and _Terminate methods below, so the four names
        /// have to stay in step when any of them is renamed.
        /// </summary>
        public int RawDirSourceMatch()
        {
            // The instance is copied into an object local because `this` cannot be passed by ref
            // inside a class, and MultipleMeasurements takes its first parameter by ref.
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Computes a directivity figure from calibration error coefficients rather than from a
        /// measured trace. After the analyzer is opened and the calibration file recalled, it reads
        /// the coefficient named by Stimulas field 3. When field 4 is non-empty, it divides that
        /// coefficient point by point by the field-4 coefficient, then converts each magnitude to
        /// dB with -20·log10. On success args holds [vna, frequencies in Hz, dB values] with one
        /// entry per sweep point, and the session stays open for Iterate.
        /// </summary>
        public int RawDirSourceMatch_Initialize(int iteration, ref List<Object> args)
        {
            // Starts as ExceptionCode, so any path that leaves without assigning it returns that
            // value; only the last step of the try sets NoErrorCode.
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            // Declared outside the try so that both catch blocks can hand it to
            // ReturnVNAToContinuousSweepCloseDUTSession. It is still null if the failure happens
            // before the driver is created.
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                // A missing spec row is turned into an exception so that it takes the common error
                // path: the session is closed, the message is reported and ErrorCode is returned.
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // extract test settings
                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');
                // Stimulas is one comma-separated string read by position. Field 0 is the nominal
                // point count, 1 and 2 are alternative point counts, 3 and 4 are the destination
                // and source coefficient names, 5 and 6 are the calibration folder and file, 7 and
                // 8 are the two preset ports, and an optional field 9 is the cable-benchmark flag.
                // Fewer than nine fields throws IndexOutOfRangeException, and non-numeric counts
                // throw FormatException; both end in ErrorCode.
                long numPts = Convert.ToInt64(stimulasArray[0].Trim());
                long numPortZero = Convert.ToInt64(stimulasArray[1].Trim());
                long numPortOne = Convert.ToInt64(stimulasArray[2].Trim());

                string dstSParam = Convert.ToString(stimulasArray[3].Trim());
                string srcSParam = Convert.ToString(stimulasArray[4].Trim());
                string calFileLocation = Convert.ToString(stimulasArray[5].Trim());
                string calFileName = Convert.ToString(stimulasArray[6].Trim());
                // The ulong variables receive Convert.ToUInt32, so a negative value or one above
                // uint.MaxValue throws OverflowException even though the target type is wider.
                ulong portOne = Convert.ToUInt32(stimulasArray[7].Trim());
                ulong portTwo = Convert.ToUInt32(stimulasArray[8].Trim());
                bool cableBenchmark = false;
                // Only the tenth field is optional. Convert.ToBoolean accepts "True" or "False"
                // text in any letter case and throws FormatException for anything else, so "1" or
                // "yes" is rejected.
                if (stimulasArray.Length >= 10)
                {
                    cableBenchmark = Convert.ToBoolean(stimulasArray[9].Trim());
                }

                // instantiate driver
                VectorNetworkAnalyzerFactory.ModelNumber modelNum = default(VectorNetworkAnalyzerFactory.ModelNumber);
                if (cableBenchmark)
                {
                    // In cable-benchmark mode the analyzer comes from the asset list, not from the
                    // DUT model number. The cast assumes the first asset is a Rendalor_MS46000x.
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers((List<List<object>>)assets, 1)[0];
                }
                else if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber),
                                                                          ref modelNum))
                {
                    // IsModelNumberValid fills modelNum through ref from the model number with its
                    // revision stripped. The factory result is cast to Rendalor_MS46000x, so a
                    // factory object of another driver type throws InvalidCastException, which is
                    // reported as ErrorCode.
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNum,
                                                      (InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                                      devInfo.InterfaceAddress);
                }
                else
                {
                    // Reached when the stripped model number is not recognised; the full model
                    // number, including its revision, goes into the message.
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                // Open Session
                ReportActivity("Opening DUT session...");
                // Every instrument call below needs this session. After it opens, any exception is
                // routed to the catch blocks, which close the session again.
                vna.OpenSession();
                ProgressBar += 5;
                // preset
                PerformPresetWithCond(vna, portOne, portTwo);
                ProgressBar += 20;

                //Turn off high isolation for 28GHz instrument to be consistent with other instruments
                ReportActivity("Turning off High Isolation Mode...");
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                //Turn off phase compensation for all instruments
                ReportActivity("Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                // perform ecal
                string fqFilePath = System.IO.Path.Combine(calFileLocation, calFileName);
                // Path.Combine joins the folder and file fields. If the file field is itself a
                // rooted path, Path.Combine returns it unchanged and the folder field is ignored.
                vna.RecallCalibrationFile(fqFilePath);

                // determine correction is on
                ReportActivity("Checking Calibration Status...");
                // Channel 1's correction state decides the branch. ON continues; any other state
                // shows a blocking OK message and then throws OperationCanceledException, which
                // the general catch turns into ErrorCode after closing the session.
                InstrumentObject.State correctionState = vna.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + correctionState.ToString().Remove(0, 1) + "...");

                ProgressBar += 10;
                if (correctionState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + fqFilePath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    ShowExecMessage("DUT reported calibration state as OFF. Please make sure the Reflection Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly);
                    throw new OperationCanceledException("Calibration is not applied please run Reflection Calibration(s) on this instrument");
                }

                long sweepPoints = 0;
                // The instrument's point count is read only when at least one alternative count is
                // positive, and it must equal one of the three configured counts. For example,
                // with counts 201, 401 and 0, an instrument reporting 401 passes and one reporting
                // 801 throws. With both alternatives at 0, numPts is used as given without asking
                // the instrument.
                if (numPortZero > 0 || numPortOne > 0)
                {
                    // Verify nominal number of points
                    sweepPoints = vna.GetSweepPoint();
                    // All three comparisons must fail for the throw, so a match on any single
                    // configured count is enough.
                    if (sweepPoints != numPts && sweepPoints != numPortZero && sweepPoints != numPortOne)
                    {
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine +
                                                             "Expected: " + numPts + ", or " + numPortZero + ", or " + numPortOne + " points, DUT returned: " + sweepPoints);
                    }
                }
                else
                {
                    sweepPoints = numPts;
                }

                // collect sweep data
                double[] sweepFreqList = vna.GetSweepFrequencyValues(1, (int)sweepPoints);
                // The frequencies just read are in Hz; Iterate compares them with the spec band in
                // Hz and divides by one million only for display.
                ProgressBar += 10;
                // collect corrected address directivity
                double[] errorAdjReal = null;
                double[] errorAdjImag = null;
                // Both coefficient reads use channel 1 and the resolved point count. The loops
                // below index the source arrays with the destination array's length, so a shorter
                // source array would throw IndexOutOfRangeException and end in ErrorCode.
                vna.GetCalErrorCoefficientsRealImag(1, (int)sweepPoints, dstSParam, ref errorAdjReal, ref errorAdjImag);
                List<Double> sigDirectivityList = new List<Double>();
                // An empty field 4 selects the single-coefficient branch. Because the field was
                // trimmed, a field of spaces also counts as empty.
                if (srcSParam != "")
                {
                    double[] srcRealError = null;
                    double[] srcImagError = null;
                    vna.GetCalErrorCoefficientsRealImag(1, (int)sweepPoints, srcSParam, ref srcRealError, ref srcImagError);
                    for (int i = 0; i < errorAdjReal.Length; i++)
                    {
                        // put results back into complex
                        Complex errorCoefDirectivity = new Complex(errorAdjReal[i], errorAdjImag[i]);
                        Complex errorCoefSrcMatch = new Complex(srcRealError[i], srcImagError[i]);

                        // Complex division gives the ratio of the two coefficients. For example, a
                        // destination magnitude of 0.02 over a source magnitude of 0.2 gives 0.1,
                        // and -20·log10(0.1) = 20 dB. A zero source coefficient produces a
                        // non-finite result rather than an exception.
                        Complex sigDirecCorrectedError = System.Numerics.Complex.Divide(errorCoefDirectivity, errorCoefSrcMatch);
                        sigDirectivityList.Add(-20 * Math.Log10(sigDirecCorrectedError.Magnitude));
                    }
                }
                else
                {
                    for (int i = 0; i < errorAdjReal.Length; i++)
                    {
                        // put results back into complex
                        Complex errorCoefDirectivity = new Complex(errorAdjReal[i], errorAdjImag[i]);

                        // Without a source coefficient the destination magnitude is converted
                        // directly. For example, |0.01| gives -20·log10(0.01) = 40 dB, so a
                        // smaller coefficient yields a larger and better figure.
                        sigDirectivityList.Add(-20 * Math.Log10(errorCoefDirectivity.Magnitude));
                    }
                }
                // The array keeps sweep order, so index i still pairs with sweepFreqList[i] when
                // Iterate walks both arrays together.
                double[] sigDirectivity = sigDirectivityList.ToArray();

                // We should now be able to determine the corrected result.
                ProgressBar += 95;

                // setup arguments
                args.Add(vna);
                // Together with the vna added just above, args becomes [vna, frequencies, dB
                // values]. RawDirSourceMatch_Iterate casts indices 0, 1 and 2 in exactly this
                // order.
                args.Add(sweepFreqList);
                args.Add(sigDirectivity);


                // Only a run that reaches this line returns NoErrorCode; every early exit keeps
                // the initial ExceptionCode or is overwritten by a catch.
                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // A thread abort closes the session and returns ExceptionCode without reporting a
                // message. Every other exception also closes the session, but it reports its
                // message and returns ErrorCode.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // Progress is reset to 0 on every path, whether the method succeeded or failed.
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Evaluates one frequency band against the data captured by Initialize, without sweeping
        /// again. It keeps only points whose frequency in Hz lies inside the spec row's start/stop
        /// band, bounds included, and rounds each value to 0.01 dB. The smallest value is tracked
        /// as the worst case, and every point is checked against both limits, with each violation
        /// reported. It then writes the band's trace to the measurement file, plots it, stores the
        /// worst case with its MHz location and waits.
        /// </summary>
        public int RawDirSourceMatch_Iterate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            // decide which device we will be using and instantiate
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            double[] testFreqList = (double[])args[1];
            double[] testDirectivity = (double[])args[2];

            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow currentSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (currentSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string testTitle = currentSpecRow["TestDescription"].ToString();
                string measTitle = currentSpecRow["MeasurementDescription"].ToString();
                double upperLimit = Convert.ToDouble(currentSpecRow["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(currentSpecRow["LowerLimit"]);

                // Both unit columns must contain "MHZ" after upper-casing, so "MHz" and "mhz"
                // pass, while "GHz" or an empty value throws ArgumentException before any data is
                // examined.
                if (!currentSpecRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") ||
                     !currentSpecRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ"))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + Environment.NewLine +
                                                  "The reported start frequency units are: " + currentSpecRow["StartFreqUnits"].ToString() + Environment.NewLine +
                                                  "The reported stop frequency units are: " + currentSpecRow["StopFreqUnits"].ToString());
                }

                // Begin test...
                // Compute frequency in Hertz
                decimal StartFreq = 0;
                decimal StartFreqHertz = GetFrequencyInHertz(ref StartFreq, currentSpecRow, "StartFreq");
                decimal StopFreq = 0;
                decimal StopFreqHertz = GetFrequencyInHertz(ref StopFreq, currentSpecRow, "StopFreq");

                ReportActivity("Generating and Graphing results for current frequency band...");
                ProgressBar += 30;

                // cached values
                double compareValue = 0;
                // Any in-band value below 999 dB replaces this start value. If no point falls
                // inside the band, 999 is what gets saved as the worst case.
                double worstcaseValue = 999;

                // cached values
                decimal retVal2 = 0;
                decimal worstcaseLocation = 0;

                // expected
                List<Double> testFreqListExpectedUnits = new List<Double>();
                List<Double> testDirectivityExpectedUnits = new List<Double>();
                List<Double> testUpperLimitListExpectedUnits = new List<Double>();
                List<Double> testLowerLimitListExpectedUnits = new List<Double>();

                // begin by setting return value acceptable
                GenericTestClass.ReturnCode returnResult = GenericTestClass.ReturnCode.NoErrorCode;
                ProgressBar += 10;
                // The loop walks the data array's length and indexes the frequency array with the
                // same counter, relying on Initialize having filled both from the same sweep.
                for (int pointCounter = 0; pointCounter < testDirectivity.Length; pointCounter++)
                {
                    // make sure that we plot only data that is within the frequency we are to test
                    decimal colFrequency = Convert.ToDecimal(testFreqList[pointCounter]);
                    // Hz are divided by one million for display; for example, 1 500 000 000 Hz
                    // becomes 1500 MHz. The band test on the next line still compares raw Hz.
                    retVal2 = colFrequency / 1000000m;

                    if ((StartFreqHertz <= colFrequency) && (StopFreqHertz >= colFrequency))
                    {
                        compareValue = Math.Round(testDirectivity[pointCounter], 2);
                        // The worst case is the minimum rounded value, because a lower directivity
                        // figure is worse. The strict < keeps the first frequency when two points
                        // tie.
                        if (compareValue < worstcaseValue)
                        {
                            worstcaseValue = compareValue;
                            worstcaseLocation = retVal2;
                        }
                        // A limit of magnitude 99 or more on either side disables both checks for
                        // every point, and NaN is plotted for both limit lines instead. For
                        // example, an upper limit of 99 with a lower limit of 30 checks nothing.
                        if (Math.Abs(upperLimit) >= 99 || Math.Abs(lowerLimit) >= 99)
                        {
                            testUpperLimitListExpectedUnits.Add(Double.NaN);
                            testLowerLimitListExpectedUnits.Add(Double.NaN);
                        }
                        else
                        {
                            // A violation sets FailCode but does not stop the loop, so every
                            // out-of-tolerance point is reported before the result is saved.
                            if (compareValue > upperLimit)
                            {
                                returnResult = GenericTestClass.ReturnCode.FailCode;
                                ReportError("Result is out of tolerance on upper limit, at frequency " + retVal2 + " MHz, upper test limit is: " + upperLimit + " dB, test result is: " + compareValue + " dB");
                            }
                            if (compareValue < lowerLimit)
                            {
                                returnResult = GenericTestClass.ReturnCode.FailCode;
                                ReportError("Result is out of tolerance on lower limit, at frequency " + retVal2 + " MHz, lower test limit is: " + lowerLimit + " dB, test result is: " + compareValue + " dB");
                            }
                            testUpperLimitListExpectedUnits.Add(upperLimit);
                            testLowerLimitListExpectedUnits.Add(lowerLimit);
                        }
                        // frequency points are captured in hertz, convert to MHz for the user
                        testFreqListExpectedUnits.Add(Math.Round(Convert.ToDouble(retVal2), 6));
                        // The value list stays the same length as the frequency and limit lists,
                        // so the four columns saved below line up row by row.
                        testDirectivityExpectedUnits.Add(compareValue);
                    }
                }

                // We should now be able to determine the corrected result.
                ReportActivity("Storing Trace data to measurement file...");
                // The file receives four aligned columns: MHz frequency, rounded dB value, and the
                // upper and lower limit per point, with NaN where limits are disabled.
                SaveTraceToText(measurementFileName,
                                 "Frequency (MHz)",
                                 testFreqListExpectedUnits.ToArray(),
                                 "Magnitude (dB)",
                                 testDirectivityExpectedUnits.ToArray(),
                                 "UpperLimit",
                                 testUpperLimitListExpectedUnits.ToArray(),
                                 "LowerLimit",
                                 testLowerLimitListExpectedUnits.ToArray());
                ProgressBar += 20;
                // The two empty strings are passed for the last two ReportData arguments; the
                // other tests in this class do the same.
                ReportData(testTitle + " (" + measTitle + ")", testFreqListExpectedUnits, testDirectivityExpectedUnits, testUpperLimitListExpectedUnits, testLowerLimitListExpectedUnits, "", "");

                ProgressBar = 95;
                // Store test results into database
                DataTable measDataTable = null;
                // The worst case is saved both as numbers and as display strings, with " dB" and "
                // MHz" appended to the value and its location.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnResult), worstcaseValue, worstcaseValue + " dB", Convert.ToDouble(worstcaseLocation), Convert.ToDouble(worstcaseLocation) + " MHz", measurementFileName, ref measDataTable);

                // FailCode is returned when any in-band point broke a limit; otherwise the initial
                // NoErrorCode is kept.
                retVal = returnResult;
                // required - Pause for 2 seconds before taking another measurement
                System.Threading.Thread.Sleep(2000);
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // Iterate leaves progress at 100 rather than 0, unlike Initialize.
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Does no measurement of its own; its try only sets progress and the return code. The
        /// finally returns the analyzer held in args[0] to continuous sweep and closes its session,
        /// whether or not the try succeeded.
        /// </summary>
        public int RawDirSourceMatch_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // return the DUT to its original state
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        #endregion RawDirSourceMatch

        #region CorrectedDirectivityLow

        /// <summary>
        /// Entry point for the corrected-directivity test; the name passed on is
        /// "CorrectedDirectivityLow", the prefix of the three methods that follow.
        /// </summary>
        public int CorrectedDirectivityLow()
        {
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Measures corrected directivity from a live log-magnitude trace. After the operator
        /// confirms prompt 1, it creates the driver directly, presets, recalls the calibration file
        /// and checks that correction is on. It then sets up a single log-mag trace of the
        /// SParameter column, takes one held sweep and negates every value, so a trace point at -45
        /// dB is stored as 45. args receives [vna, frequencies, negated dB values], and the
        /// analyzer is left in continuous sweep with its session open.
        /// </summary>
        public int CorrectedDirectivityLow_Initialize(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // extract test settings
                string trcParam = testSpecRow["SParameter"].ToString();
                // Ten fields are required here: 0 to 2 are point counts, 3 is the reference level,
                // 4 the resolution, 5 the reference position, 6 and 7 the calibration folder and
                // file, and 8 and 9 the preset ports. Text that does not parse as the expected
                // number throws FormatException and ends in ErrorCode.
                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');
                long numPts = Convert.ToInt64(stimulasArray[0].Trim());
                long numPortZero = Convert.ToInt64(stimulasArray[1].Trim());
                long numPortOne = Convert.ToInt64(stimulasArray[2].Trim());
                float refLev = Convert.ToSingle(stimulasArray[3].Trim());
                float resolution = Convert.ToSingle(stimulasArray[4].Trim());
                int refPosition = Convert.ToInt32(stimulasArray[5].Trim());
                string calFileLocation = Convert.ToString(stimulasArray[6].Trim());
                string calFileName = Convert.ToString(stimulasArray[7].Trim());
                ulong portOne = Convert.ToUInt32(stimulasArray[8].Trim());
                ulong portTwo = Convert.ToUInt32(stimulasArray[9].Trim());

                // Cancel on the operator prompt ends the test with ErrorCode through the general
                // catch, before any instrument session is opened.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt and setup instructions from Database");
                }

                // Instantiate device driver
                vna = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                // Open Session
                ReportActivity("Opening DUT session...");
                vna.OpenSession();
                ProgressBar += 5;
                // preset
                PerformPresetWithCond(vna, portOne, portTwo);
                ProgressBar += 20;
                // perform ecal
                string fqFilePath = System.IO.Path.Combine(calFileLocation, calFileName);
                // The same Path.Combine rule applies as in RawDirSourceMatch: a rooted file field
                // overrides the folder field.
                vna.RecallCalibrationFile(fqFilePath);

                // determine correction is on
                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State correctionState = vna.GetCorrectionsCalibrationState(1);
                // The check happens after the recall, so a calibration file that loads but leaves
                // correction OFF still stops the test.
                if (correctionState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + fqFilePath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    ShowExecMessage("DUT reported calibration state as OFF. Please make sure the Reflection Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly);
                    throw new OperationCanceledException("Calibration is not applied please run Reflection Calibration(s) on this instrument");
                }

                long sweepPoints = 0;
                // The point count rule is the same as in RawDirSourceMatch. The wait that follows
                // is 3 + 2·points milliseconds; for example, 501 points wait 1005 ms.
                if (numPortZero > 0 || numPortOne > 0)
                {
                    // Verify nominal number of points
                    sweepPoints = vna.GetSweepPoint();
                    if (sweepPoints != numPts && sweepPoints != numPortZero && sweepPoints != numPortOne)
                    {
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine +
                                                             "Expected: " + numPts + ", or " + numPortZero + ", or " + numPortOne + " points, DUT returned: " + sweepPoints);
                    }
                }
                else
                {
                    sweepPoints = numPts;
                }

                // give the instrument time to settle depending on the number of points
                System.Threading.Thread.Sleep(3 + (int)sweepPoints * 2);

                ProgressBar = 50;
                // set correction source address on
                SetDUTSngTraceLayoutFormatSParamResponse(vna, trcParam, VectorNetworkAnalyzer_Base.DisplayType.Log_Mag, "Log-Mag");
                // The Stimulas field order is level, resolution, position, but the argument order
                // here is position, resolution, level, so both sides must be kept in mind when
                // either is edited.
                SetDUTRefPosRefLevYScaleRes(vna, refPosition, resolution, refLev);

                ReportActivity("Acquiring sweep frequency points...");
                // collect sweep data
                double[] sweepFreqList = vna.GetSweepFrequencyValues(1, (int)sweepPoints);
                // The frequency list is read before the held sweep below, from the same channel
                // and point count as the trace.
                ProgressBar += 15;
                // set the instrument source match
                ReportActivity("Please wait for single sweep to complete on both directions of the receiver...");
                // continuous sweep is off just trigger the sweep -don't wait for sweeps to complete
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                // Channel 1 is put on hold and then triggered once; the trace read below comes
                // from that sweep.
                vna.TriggerSweep();
                ProgressBar = 75;
                ReportActivity("Sweep completed...");
                ReportActivity("Acquiring full band corrected directivity data...");
                string trcInfo = "";
                // trcInfo is passed by ref for the driver to fill; it is not used afterwards.
                double[] directivityData = vna.GetTraceData(1, (int)sweepPoints, ref trcInfo);
                ProgressBar += 15;
                ReportActivity("Data acquistion completed...");
                // Every value is negated in place. For example, -42.3 dB becomes 42.3 dB, so
                // larger stored numbers mean better directivity and the minimum is the worst case
                // in Iterate.
                for (int cnt = 0; cnt < directivityData.Length; cnt++)
                {
                    directivityData[cnt] = -1.0 * directivityData[cnt];
                }
                ReportActivity("Return to continuous sweep...");
                // Continuous sweep is restored before returning, so the instrument keeps sweeping
                // while the session waits for Iterate.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.CONT);
                ProgressBar = 95;
                // args becomes [vna, frequencies in Hz, negated dB values], the same layout
                // RawDirSourceMatch uses, so CorrectedDirectivityLow_Iterate reads indices 0 to 2.
                args.Add(vna);
                args.Add(sweepFreqList);
                args.Add(directivityData);

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Narrows the analyzer's start and stop to the spec band and waits three seconds, but
        /// evaluates the directivity array captured in Initialize rather than a new sweep. Only a
        /// lower limit applies: in-band values are rounded to 0.01 dB, the smallest becomes the
        /// worst case with its MHz location rounded to six decimals, and each value below the limit
        /// sets FailCode. A lower limit of magnitude 99 or more disables the check.
        /// </summary>
        public int CorrectedDirectivityLow_Iterate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            // decide which device we will be using and instantiate
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            double[] testFreqList = (double[])args[1];
            double[] testDirectivity = (double[])args[2];

            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow currentSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (currentSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string testTitle = currentSpecRow["TestDescription"].ToString();
                string measTitle = currentSpecRow["MeasurementDescription"].ToString();
                // Only the lower limit column is read; this test has no upper limit.
                double lowLimit = Convert.ToDouble(currentSpecRow["LowerLimit"]);

                if (!currentSpecRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") ||
                     !currentSpecRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ"))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + Environment.NewLine +
                                                  "The reported start frequency units are: " + currentSpecRow["StartFreqUnits"].ToString() + Environment.NewLine +
                                                  "The reported stop frequency units are: " + currentSpecRow["StopFreqUnits"].ToString());
                }

                // Begin test...
                // Compute frequency in Hertz
                decimal StartFreq = 0;
                decimal StartFreqHertz = GetFrequencyInHertz(ref StartFreq, currentSpecRow, "StartFreq");
                decimal StopFreq = 0;
                decimal StopFreqHertz = GetFrequencyInHertz(ref StopFreq, currentSpecRow, "StopFreq");

                ReportActivity("Setting start frequency to: " + StartFreq + " MHz, and stop frequency to: " + StopFreq + " MHz");
                // The instrument's band is changed here, while the values judged below still come
                // from the arrays passed in args.
                SetShocklineStartStopFrequencies(vna, 1, StartFreqHertz, StopFreqHertz);
                // provide the instrument time to adjust in frequency band
                System.Threading.Thread.Sleep(3000);
                ReportActivity("Generating and Graphing results for current frequency band...");

                // cached values
                double compareValue = 0;
                // Any in-band value replaces this start value; if no point is inside the band,
                // Double.MaxValue is what gets saved.
                double worstcaseValue = Double.MaxValue;

                // cached values
                decimal retVal2 = 0;
                decimal worstcaseLocation = 0;

                // expected
                List<Double> testFreqListExpectedUnits = new List<Double>();
                List<Double> testDirectivityExpectedUnits = new List<Double>();
                List<Double> testUpperLimitListExpectedUnits = new List<Double>();
                List<Double> testLowerLimitListExpectedUnits = new List<Double>();

                // begin by setting return value acceptable
                GenericTestClass.ReturnCode returnResult = GenericTestClass.ReturnCode.NoErrorCode;
                ProgressBar += 10;
                for (int pointCounter = 0; pointCounter < testDirectivity.Length; pointCounter++)
                {
                    // make sure that we plot only data that is within the frequency we are to test
                    decimal colFrequency = Convert.ToDecimal(testFreqList[pointCounter]);
                    retVal2 = colFrequency / 1000000m;

                    if ((StartFreqHertz <= colFrequency) && (StopFreqHertz >= colFrequency))
                    {
                        compareValue = Math.Round(testDirectivity[pointCounter], 2);
                        if (compareValue < worstcaseValue)
                        {
                            worstcaseValue = compareValue;
                            // The location is rounded to six decimals, which keeps Hz resolution
                            // in MHz units; for example, 1234.5678901 MHz becomes 1234.567890.
                            worstcaseLocation = Math.Round(retVal2, 6);
                        }
                        // A lower limit of magnitude 99 or more turns the check off and plots NaN
                        // for both limit lines.
                        if (Math.Abs(lowLimit) >= 99)
                        {
                            testUpperLimitListExpectedUnits.Add(Double.NaN);
                            testLowerLimitListExpectedUnits.Add(Double.NaN);
                        }
                        else
                        {
                            // One failing point sets FailCode for the whole band, but the loop
                            // continues so that every failing frequency is reported.
                            if (compareValue < lowLimit)
                            {
                                returnResult = GenericTestClass.ReturnCode.FailCode;
                                ReportError("Corrected directivity result is out of tolerance on lower limit at: " + retVal2 + " MHz, lower test limit is: " + lowLimit + " dB, test result is: " + compareValue + " dB");
                            }
                            // The upper line is always NaN here, so only the lower limit is drawn.
                            testUpperLimitListExpectedUnits.Add(Double.NaN);
                            testLowerLimitListExpectedUnits.Add(lowLimit);
                        }
                        // frequency points are captured in hertz, convert to MHz for the user
                        testFreqListExpectedUnits.Add(Math.Round(Convert.ToDouble(retVal2), 6));
                        testDirectivityExpectedUnits.Add(compareValue);
                    }
                }
                // We should now be able to determine the corrected result.
                SaveTraceToText(measurementFileName,
                                 "Frequency (MHz)",
                                 testFreqListExpectedUnits.ToArray(),
                                 "Magnitude (dB)",
                                 testDirectivityExpectedUnits.ToArray(),
                                 "Upper Limit",
                                 null,
                                 "Lower Limit",
                                 null);
                ProgressBar = 20;

                ReportData(testTitle + " (" + measTitle + ")", testFreqListExpectedUnits, testDirectivityExpectedUnits, testUpperLimitListExpectedUnits, testLowerLimitListExpectedUnits, "", "");
                ProgressBar = 95;

                // Store test results into database
                DataTable measDataTable = null;
                // The saved pair is the lowest rounded directivity in the band and its MHz
                // location.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnResult), worstcaseValue, worstcaseValue + " dB", Convert.ToDouble(worstcaseLocation), Convert.ToDouble(worstcaseLocation) + " MHz", measurementFileName, ref measDataTable);

                retVal = returnResult;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Same closing behaviour as RawDirSourceMatch_Terminate: the finally returns the analyzer
        /// in args[0] to continuous sweep and closes its session.
        /// </summary>
        public int CorrectedDirectivityLow_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // return the DUT to its original state
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        #endregion CorrectedDirectivityLow

        #region CorrectedSourceMatchLow

        /// <summary>
        /// Entry point for the corrected source-match test; it passes "CorrectedSourceMatchLow" as
        /// the shared prefix.
        /// </summary>
        public int CorrectedSourceMatchLow()
        {
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Follows the same setup as CorrectedDirectivityLow_Initialize, including the ten-field
        /// Stimulas layout, the prompt and the point-count check. The difference is that the single
        /// trace is formatted as linear magnitude and its values are stored unchanged. args
        /// receives [vna, frequencies in Hz, linear magnitudes], which Iterate reduces to a
        /// return-loss figure from the peak and trough.
        /// </summary>
        public int CorrectedSourceMatchLow_Initialize(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // extract test settings
                string trcParam = testSpecRow["SParameter"].ToString();
                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');
                long numPts = Convert.ToInt64(stimulasArray[0].Trim());
                long numPortZero = Convert.ToInt64(stimulasArray[1].Trim());
                long numPortOne = Convert.ToInt64(stimulasArray[2].Trim());
                float refLev = Convert.ToSingle(stimulasArray[3].Trim());
                float resolution = Convert.ToSingle(stimulasArray[4].Trim());
                int refPosition = Convert.ToInt32(stimulasArray[5].Trim());
                string calFileLocation = Convert.ToString(stimulasArray[6].Trim());
                string calFileName = Convert.ToString(stimulasArray[7].Trim());
                ulong portOne = Convert.ToUInt32(stimulasArray[8].Trim());
                ulong portTwo = Convert.ToUInt32(stimulasArray[9].Trim());

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt and setup instructions from Database");
                }

                // Instantiate device driver
                vna = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                // Open Session
                ReportActivity("Opening DUT session...");
                vna.OpenSession();
                ProgressBar += 5;
                // preset
                PerformPresetWithCond(vna, portOne, portTwo);
                ProgressBar += 15;
                // perform ecal
                string fqFilePath = System.IO.Path.Combine(calFileLocation, calFileName);
                vna.RecallCalibrationFile(fqFilePath);
                ProgressBar += 15;
                // determine correction is on
                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State correctionState = vna.GetCorrectionsCalibrationState(1);
                if (correctionState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + fqFilePath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    ShowExecMessage("DUT reported calibration state as OFF. Please make sure the Reflection Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly);
                    throw new OperationCanceledException("Calibration is not applied please run Reflection Calibration(s) on this instrument");
                }

                long sweepPoints = 0;
                if (numPortZero > 0 || numPortOne > 0)
                {
                    // Verify nominal number of points
                    sweepPoints = vna.GetSweepPoint();
                    if (sweepPoints != numPts && sweepPoints != numPortZero && sweepPoints != numPortOne)
                    {
                        // The rule is the same as in the other tests: the instrument's count must
                        // equal one of the three configured counts. Only the message layout
                        // differs.
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration. Expected: " + numPts + " or " + numPortZero + " or " + numPortOne + " points, DUT returned: " + sweepPoints);
                    }
                }
                else
                {
                    sweepPoints = numPts;
                }

                // give the instrument time to settle depending on the number of points
                System.Threading.Thread.Sleep(3 + (int)sweepPoints * 2);

                ProgressBar = 50;
                // set correction source address on
                SetDUTSngTraceLayoutFormatSParamResponse(vna, trcParam, VectorNetworkAnalyzer_Base.DisplayType.Lin_Mag, "Lin-Mag");
                // Scaling follows the same argument order as in the directivity test: position,
                // resolution, level.
                SetDUTRefPosRefLevYScaleRes(vna, refPosition, resolution, refLev);

                ReportActivity("Acquiring sweep frequency points...");
                // collect sweep data
                double[] sweepFreqList = vna.GetSweepFrequencyValues(1, (int)sweepPoints);
                ProgressBar += 15;
                // set the instrument source match
                ReportActivity("Please wait for single sweep to complete on both directions of the receiver...");
                // continuous sweep is off just trigger the sweep -don't wait for sweeps to complete
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                // One triggered sweep on a held channel supplies the linear trace read below.
                vna.TriggerSweep();

                ReportActivity("Sweep completed...");
                ReportActivity("Acquiring full band short data linear magnitude...");
                string trcInfo = "";
                // No conversion is applied here; the values stay linear so that Iterate can
                // measure their spread around 1.
                double[] sourceData = vna.GetTraceData(1, (int)sweepPoints, ref trcInfo);
                ProgressBar += 15;
                ReportActivity("Data acquistion completed...");
                // always return to continuous sweep afterwards
                ReportActivity("Return to continuous sweep...");
                // Continuous sweep is restored before args is filled, leaving the analyzer
                // sweeping between phases.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.CONT);

                ProgressBar = 95;
                args.Add(vna);
                args.Add(sweepFreqList);
                args.Add(sourceData);

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Reduces the linear trace captured by Initialize to one return-loss value using the
        /// peak-trough method. In-band points are collected with their highest and lowest values
        /// and locations. The spread d = high − low gives a reflection coefficient ρ, which is the
        /// positive root of d·ρ² + 2ρ − d = 0, and the result is -20·log10(ρ) rounded to 0.01 dB.
        /// Only a lower limit is checked, and the reported frequency is that of whichever extreme
        /// lies farther from 1.
        /// </summary>
        public int CorrectedSourceMatchLow_Iterate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            // decide which device we will be using and instantiate
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            double[] testFreqList = (double[])args[1];
            double[] testSourceMatch = (double[])args[2];

            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow currentSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (currentSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string testTitle = currentSpecRow["TestDescription"].ToString();
                string measTitle = currentSpecRow["MeasurementDescription"].ToString();
                // The only limit used by this test; the result fails when it falls below this
                // value.
                double lowerLimit = Convert.ToDouble(currentSpecRow["LowerLimit"]);

                if (!currentSpecRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") ||
                     !currentSpecRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ"))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + Environment.NewLine +
                                                  "The reported start frequency units are: " + currentSpecRow["StartFreqUnits"].ToString() + Environment.NewLine +
                                                  "The reported stop frequency units are: " + currentSpecRow["StopFreqUnits"].ToString());
                }

                // Begin test...
                // Compute frequency in Hertz
                decimal StartFreq = 0;
                decimal StartFreqHertz = GetFrequencyInHertz(ref StartFreq, currentSpecRow, "StartFreq");
                decimal StopFreq = 0;
                decimal StopFreqHertz = GetFrequencyInHertz(ref StopFreq, currentSpecRow, "StopFreq");

                ProgressBar += 20;

                ReportActivity("Setting start frequency to: " + StartFreq + " MHz, and stop frequency to: " + StopFreq + " MHz");
                SetShocklineStartStopFrequencies(vna, 1, StartFreqHertz, StopFreqHertz);

                // provide the instrument time to adjust in frequency band
                System.Threading.Thread.Sleep(3000);
                ProgressBar += 20;

                // cached values
                double compareValue = 0;
                // The highest value starts at Double.MinValue and the lowest at Double.MaxValue,
                // so the first in-band point sets both.
                double worstcaseValueHigh = Double.MinValue;
                double worstcaseValueLow = Double.MaxValue;

                // cached values
                decimal retVal2 = 0;
                decimal worstcaseHighLocation = 0;
                decimal worstcaseLowLocation = 0;

                // expected
                List<Double> testFreqListMhz = new List<Double>();
                List<Double> testSourceMatchLinersp = new List<Double>();
                List<Double> testUpperLimitListMhz = new List<Double>();
                List<Double> testLowerLimitListMhz = new List<Double>();

                // This start value is replaced by FailCode or NoErrorCode once the ripple has been
                // computed; it is kept only when an exception intervenes.
                GenericTestClass.ReturnCode returnResult = GenericTestClass.ReturnCode.ExceptionCode;

                for (int pointCounter = 0; pointCounter < testSourceMatch.Length; pointCounter++)
                {
                    // make sure that we plot only data that is within the frequency we are to test
                    decimal colFrequency = Convert.ToDecimal(testFreqList[pointCounter]);
                    retVal2 = colFrequency / 1000000m;

                    if ((StartFreqHertz <= colFrequency) && (StopFreqHertz >= colFrequency))
                    {
                        // Raw linear values are compared without rounding, unlike the dB-based
                        // tests.
                        compareValue = testSourceMatch[pointCounter];
                        if (compareValue < worstcaseValueLow)
                        {
                            worstcaseValueLow = compareValue;
                            worstcaseLowLocation = Math.Round(retVal2, 6);
                        }
                        if (compareValue > worstcaseValueHigh)
                        {
                            worstcaseValueHigh = compareValue;
                            worstcaseHighLocation = Math.Round(retVal2, 6);
                        }

                        testFreqListMhz.Add(Math.Round(Convert.ToDouble(retVal2), 6));
                        testSourceMatchLinersp.Add(compareValue);
                        testUpperLimitListMhz.Add(Double.NaN);      // there is no upper limit
                        testLowerLimitListMhz.Add(Double.NaN);      // the lower limit is checked against the computed result below
                    }
                }
                ProgressBar += 20;

                // dummy  variables
                double retLogLaw = 0;
                double reflectionCoeff = 0;

                // compute result using the 'peak - trough' method
                // we have all the data we need, figure out the worst case response
                if (worstcaseValueHigh.Equals(worstcaseValueLow))
                {
                    // Equal extremes give a spread of zero, which would make both the numerator
                    // and the denominator of the formula below zero, so the test is cancelled
                    // instead. This also happens when only one point lies in the band.
                    throw new OperationCanceledException("Trace result maximum and minimum may be equivalent please run this test again");
                }
                else
                {
                    // For example, high = 1.1 and low = 0.9 give d = 0.2, sqrt(1.04) ≈ 1.0198, and
                    // ρ ≈ 0.0198 / 0.2 ≈ 0.099. The next line then yields -20·log10(0.099) ≈ 20.09
                    // dB.
                    reflectionCoeff = (-1 + Math.Sqrt(1 + (Math.Pow(worstcaseValueHigh - worstcaseValueLow, 2)))) / (worstcaseValueHigh - worstcaseValueLow);
                    // Rounding to two decimals happens before the limit comparison, so the stored
                    // value and the checked value are the same.
                    retLogLaw = Math.Round(-20 * Math.Log10(reflectionCoeff), 2);
                }

                // report the location of the extreme that is farthest away from 1
                if (Math.Abs(1 - worstcaseValueHigh) > Math.Abs(1 - worstcaseValueLow))
                {
                    // For example, with high = 1.1 (0.1 away from 1) and low = 0.85 (0.15 away),
                    // the low location is reported. When both are equally far, the low location is
                    // used.
                    retVal2 = worstcaseHighLocation;
                }
                else
                {
                    retVal2 = worstcaseLowLocation;
                }

                // If our return loss is out of range...
                if (retLogLaw < lowerLimit)
                {
                    // Only the lower limit is checked. For example, 20.09 dB against a lower limit
                    // of 25 dB fails, while any value at or above the limit passes, because there
                    // is no upper check.
                    returnResult = GenericTestClass.ReturnCode.FailCode;
                    ReportError("Corrected source match result is out of tolerance on lower limit at: " + retVal2 + " MHz, lower test limit is: " + lowerLimit + " dB, test result is: " + retLogLaw + " dB");
                }
                else
                {
                    returnResult = GenericTestClass.ReturnCode.NoErrorCode;
                }

                // We should now be able to determine the corrected result.
                SaveTraceToText(measurementFileName,
                                 "Frequency (MHz)",
                                 testFreqListMhz.ToArray(),
                                 "Raw Linear Data",
                                 testSourceMatchLinersp.ToArray(),
                                 "Upper Limit",
                                 null,
                                 "Lower Limit",
                                 null);
                ProgressBar += 20;

                // The plot shows the raw in-band linear trace with NaN limit lines, because the
                // limit applies to the computed dB result rather than to individual points.
                ReportData("Raw trace data utilized for computation of: " + testTitle + " (" + measTitle + ")", testFreqListMhz, testSourceMatchLinersp, testUpperLimitListMhz, testLowerLimitListMhz, "", "");

                // store the result in the database
                DataTable measDataTable = null;
                // What is stored is the single computed return loss and the location chosen above,
                // not a per-point worst case.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnResult), retLogLaw, retLogLaw + " dB", Convert.ToDouble(retVal2), Convert.ToDouble(retVal2) + " MHz", measurementFileName, ref measDataTable);
                ProgressBar = 95;
                retVal = returnResult;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Closes the analyzer from args[0] in the finally, as the other Terminate methods holding
        /// a vna do.
        /// </summary>
        public int CorrectedSourceMatchLow_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // return the DUT to its original state
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        #endregion CorrectedSourceMatchLow

        #region CorrectedDirSourceMatch

        /// <summary>
        /// Entry point for the combined directivity and source-match test; it passes
        /// "CorrectedDirSourceMatch" as the shared prefix.
        /// </summary>
        public int CorrectedDirSourceMatch()
        {
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Captures one held sweep in two formats for the ripple analysis done in Iterate. The
        /// driver is created through the factory, high isolation and phase compensation are turned
        /// off, and the calibration is recalled and checked. The IF bandwidth is raised temporarily
        /// around the operator prompt. The log-mag trace is read first, then the display is
        /// switched to Real_Imag to read real and imaginary arrays, and switched back. args gets
        /// seven items: vna, frequencies, log-mag data, the real array, the imaginary array,
        /// electrical length and ripple count.
        /// </summary>
        public int CorrectedDirSourceMatch_Initialize(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string trcParam = testSpecRow["SParameter"].ToString();
                // extract test settings
                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');
                long numPts = Convert.ToInt64(stimulasArray[0].Trim());
                long numPortZero = Convert.ToInt64(stimulasArray[1].Trim());
                long numPortOne = Convert.ToInt64(stimulasArray[2].Trim());
                float refLev = Convert.ToSingle(stimulasArray[3].Trim());
                float resolution = Convert.ToSingle(stimulasArray[4].Trim());
                int refPosition = Convert.ToInt32(stimulasArray[5].Trim());
                double electLength = Convert.ToDouble(stimulasArray[6].Trim());
                int numRipples = Convert.ToInt32(stimulasArray[7].Trim());
                string calFileLocation=Convert.ToString(stimulasArray[8].Trim());
                string calFileName= Convert.ToString(stimulasArray[9].Trim());
                ulong portOne = Convert.ToUInt32(stimulasArray[10].Trim());
                ulong portTwo = Convert.ToUInt32(stimulasArray[11].Trim());

                // decide which device we will be using and instantiate
                VectorNetworkAnalyzerFactory.ModelNumber modelNum = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // Same factory path and cast as RawDirSourceMatch_Initialize; an unrecognised
                // model number throws before any session is opened.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber),
                                                                          ref modelNum))
                {
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(modelNum,
                                                      (InstrumentObject.HWInterfaceType)devInfo.InterfaceType,
                                                      devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                }

                // Open Session
                ReportActivity("Opening DUT session...");
                vna.OpenSession();
                ProgressBar += 5;
                // preset
                PerformPresetWithCond(vna, portOne, portTwo);
                ProgressBar += 20;

                //Turn off high isolation for 28GHz instrument to be consistent with other instruments
                ReportActivity("Turning off High Isolation Mode...");
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                //Turn off phase compensation for all instruments
                ReportActivity("Turning off Phase Compensation...");
                vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                // perform ecal
                string fqFilePath = System.IO.Path.Combine(calFileLocation, calFileName);
                vna.RecallCalibrationFile(fqFilePath);

                // determine correction is on
                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State correctionState = vna.GetCorrectionsCalibrationState(1);
                if (correctionState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + fqFilePath + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    ShowExecMessage("DUT reported calibration state as OFF. Please make sure the Reflection Calibration(s) have been run on this instrument", MsgBoxStyle.OkOnly);
                    throw new OperationCanceledException("Calibration is not applied please run Reflection Calibration(s) on this instrument");
                }

                long sweepPoints = 0;
                if (numPortZero > 0 || numPortOne > 0)
                {
                    // Verify nominal number of points
                    sweepPoints = vna.GetSweepPoint();
                    if (sweepPoints != numPts && sweepPoints != numPortZero && sweepPoints != numPortOne)
                    {
                        throw new ArgumentOutOfRangeException("Incorrect number of sweep data points on DUT after recalling calibration." + Environment.NewLine +
                                                             "Expected: " + numPts + ", or " + numPortZero + ", or " + numPortOne + " points, DUT returned: " + sweepPoints);
                    }
                }
                else
                {
                    sweepPoints = numPts;
                }

                // give the instrument time to settle depending on the number of points
                System.Threading.Thread.Sleep(3 + (int)sweepPoints * 2);

                ProgressBar = 50;
                // set correction source address on
                SetDUTSngTraceLayoutFormatSParamResponse(vna, trcParam, VectorNetworkAnalyzer_Base.DisplayType.Log_Mag, "Log-Mag");
                SetDUTRefPosRefLevYScaleRes(vna, refPosition, resolution, refLev);

                // save the IF Bandwidth that is currently set
                long ifBwValue = vna.GetIFBW(1, 1);
                // An IF bandwidth below 1000 Hz is raised to 1000 Hz only for the duration of the
                // prompt and restored afterwards. For example, 300 Hz becomes 1000 Hz, then
                // returns to 300 Hz with a one-second wait, so the measured sweep runs at the
                // original setting. Values of 1000 Hz or more are never touched.
                if (ifBwValue < 1000)
                {
                    vna.SetIFBW(1, 1, 1000); // forcibly set the IF to 1000Hz
                }
                // Cancel here throws before the bandwidth is restored; the catch then closes the
                // session.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt and setup instructions from Database");
                }
                if (ifBwValue < 1000) // if the ifbw was not 1000 then put it back
                {
                    // ifBwValue still holds the bandwidth read before the temporary change, so the
                    // original setting is written back.
                    vna.SetIFBW(1, 1, ifBwValue);
                    System.Threading.Thread.Sleep(1000);
                }

                ReportActivity("Acquiring sweep frequency points...");
                // collect sweep data
                double[] sweepFreqList = vna.GetSweepFrequencyValues(1, (int)sweepPoints);
                ProgressBar += 15;
                // set the instrument source match
                ReportActivity("Please wait for single sweep to complete on both directions of the receiver...");
                // continuous sweep is off just trigger the sweep -don't wait for sweeps to complete
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                // The log-mag and real/imag reads below both use this single triggered sweep; no
                // further TriggerSweep is issued between them.
                vna.TriggerSweep();
                ProgressBar = 75;
                ReportActivity("Sweep completed...");
                ReportActivity("Acquiring full band trace ripple data Log-Mag format..");
                string trcInfo = "";
                // This log-mag array drives the classic peak-trough method and the plotted trace
                // in Iterate.
                double[] corrLogMagAddressDUTTestDataSet = vna.GetTraceData(1, (int)sweepPoints, ref trcInfo);
                ProgressBar += 15;
                ReportActivity("Log-Mag data acquisition completed...");
                // change the format so that we can take a measurement of the similar data used above
                vna.SetDisplayFormat(VectorNetworkAnalyzer_Base.DisplayType.Real_Imag);
                // Two seconds are allowed after the format change before the real/imaginary pair
                // is read.
                Thread.Sleep(2000);
                ReportActivity("Acquiring full band trace ripple data Real-Imag format..");
                double[] corrNoTransformAddressZeroDelayTestDataSetImag = null;
                string trcRealImagInfo = "";
                // The real part is returned and the imaginary part comes back through ref; both
                // have one value per sweep point and feed the least-squares method.
                double[] corrNoTransformAddressZeroDelayTestDataSetReal = vna.GetTraceDataPairDualDisplayType(1, (int)sweepPoints, ref trcRealImagInfo, ref corrNoTransformAddressZeroDelayTestDataSetImag);
                ReportActivity("Real imaginary data acquisition completed...");
                // change the format back to log mag
                vna.SetDisplayFormat(VectorNetworkAnalyzer_Base.DisplayType.Log_Mag);
                ReportActivity("Return to continuous sweep...");
                // The display was switched back to log-mag just before this, and continuous sweep
                // is restored so the instrument keeps running until Terminate.
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.CONT);
                ProgressBar = 95;
                args.Add(vna);
                args.Add(sweepFreqList);
                args.Add(corrLogMagAddressDUTTestDataSet);
                args.Add(corrNoTransformAddressZeroDelayTestDataSetReal);
                args.Add(corrNoTransformAddressZeroDelayTestDataSetImag);
                args.Add(electLength);
                args.Add(numRipples);

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Produces one directivity/source-match figure from the ripple in the captured data by two
        /// methods and reports the smaller result. The classic method takes the largest peak-trough
        /// of the in-band log-mag trace and combines its offset with an estimated reflection
        /// coefficient. When the ripple count is above 1, the least-squares method splits the
        /// in-band real/imaginary data into groups about one ripple period wide, fits each group
        /// and keeps the lowest value and the group's middle frequency. The chosen value, rounded
        /// to 0.01 dB, is judged by EvaluateTestResult.
        /// </summary>
        public int CorrectedDirSourceMatch_Iterate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            // decide which device we will be using and instantiate
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            double[] testFreqList = (double[])args[1];
            // The args order is fixed by CorrectedDirSourceMatch_Initialize. The items are vna,
            // frequencies, log-mag data, the real array, the imaginary array, electrical length
            // and ripple count. Changing either side alone breaks these casts.
            double[] testLogMagAddressDUTTestDataSet = (double[])args[2];
            double[] testNoTransformAddressDUTPortAddressF1TestDataSetReal = (double[])args[3];
            double[] testNoTransformAddressDUTPortAddressF1TestDataSetImag = (double[])args[4];
            // Unboxing requires the exact boxed type: args[5] holds a double and args[6] an int,
            // as Initialize added them, and casting either to another numeric type throws
            // InvalidCastException.
            double electLength = (double)args[5];
            int numRipples = (int)args[6];

            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow currentSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (currentSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string testTitle = currentSpecRow["TestDescription"].ToString();
                string measTitle = currentSpecRow["MeasurementDescription"].ToString();
                double lowerLimit = Convert.ToDouble(currentSpecRow["LowerLimit"]);

                if (!currentSpecRow["StartFreqUnits"].ToString().ToUpper().Contains("MHZ") ||
                     !currentSpecRow["StopFreqUnits"].ToString().ToUpper().Contains("MHZ"))
                {
                    throw new ArgumentException("Error frequency units need to be in 'MHz'..." + Environment.NewLine +
                                                  "The reported start frequency units are: " + currentSpecRow["StartFreqUnits"].ToString() + Environment.NewLine +
                                                  "The reported stop frequency units are: " + currentSpecRow["StopFreqUnits"].ToString());
                }

                // Begin test...
                // Compute frequency in Hertz
                decimal StartFreq = 0;
                decimal StartFreqHertz = GetFrequencyInHertz(ref StartFreq, currentSpecRow, "StartFreq");
                decimal StopFreq = 0;
                decimal StopFreqHertz = GetFrequencyInHertz(ref StopFreq, currentSpecRow, "StopFreq");

                ReportActivity("Setting start frequency to: " + StartFreq + " MHz, and stop frequency to: " + StopFreq + " MHz");
                // The analyzer's band is changed for the operator's view, but the ripple analysis
                // uses only the arrays passed in args.
                SetShocklineStartStopFrequencies(vna, 1, StartFreqHertz, StopFreqHertz);
                // provide the instrument time to adjust in frequency band
                System.Threading.Thread.Sleep(3000);
                ReportActivity("Computing corrected results and graphing trace ripple data for current frequency band...");

                // cached values
                decimal retVal2 = 0;

                // expected
                List<Double> testFreqMhzList = new List<Double>();
                List<Double> testLogMagAddressDUTTestDataSetList = new List<Double>();
                List<Double> testNoTransformAddressDUTPortAddressF1TestDataSetRealList = new List<Double>();
                List<Double> testNoTransformAddressDUTPortAddressF1TestDataSetImagList = new List<Double>();
                List<Double> testUpperLimitDoubleNaNList = new List<Double>();
                List<Double> testLowerLimitDoubleNaNList = new List<Double>();

                ProgressBar += 20;
                // The loop length comes from the log-mag array, and the same counter indexes the
                // frequency, real and imaginary arrays, so all four must have at least that many
                // points.
                for (int pointCounter = 0; pointCounter < testLogMagAddressDUTTestDataSet.Length; pointCounter++)
                {
                    // make sure that we plot only data that is within the frequency we are to test
                    decimal colFrequency = Convert.ToDecimal(testFreqList[pointCounter]);
                    retVal2 = colFrequency / 1000000m;
                    if ((StartFreqHertz <= colFrequency) && (StopFreqHertz >= colFrequency))
                    {
                        // Frequencies are kept unrounded here, unlike the other tests, so that
                        // group boundaries and the final location are computed from exact MHz
                        // values.
                        testFreqMhzList.Add(Convert.ToDouble(retVal2));
                        testLogMagAddressDUTTestDataSetList.Add(testLogMagAddressDUTTestDataSet[pointCounter]);
                        testNoTransformAddressDUTPortAddressF1TestDataSetRealList.Add(testNoTransformAddressDUTPortAddressF1TestDataSetReal[pointCounter]);
                        testNoTransformAddressDUTPortAddressF1TestDataSetImagList.Add(testNoTransformAddressDUTPortAddressF1TestDataSetImag[pointCounter]);
                        testUpperLimitDoubleNaNList.Add(Double.NaN);
                        testLowerLimitDoubleNaNList.Add(Double.NaN);
                    }
                }

                // dummy variables for the inteprolate loop
                double tempLogLawValue = 0;
                // These are filled by ComputePeakToPeakRippleInflectionMethod through ref.
                // tempLogLawValue receives the largest peak-trough, firstClassicLogLawRipple the
                // offset, and the third variable its frequency in MHz, as the engineering-mode
                // message below labels them.
                double firstClassicLogLawRipple = 0;
                double firstClassicLogLawRippleFreqMHz = 0;

                // compute result using the 'peak - trough' method
                ReportActivity("Gathering ripple data using 'Classic' peak - trough method.");
                // This function returns the value and frequency for the 'peak-trough' method to compute verification result
                ComputePeakToPeakRippleInflectionMethod(testFreqMhzList.ToArray(), testLogMagAddressDUTTestDataSetList.ToArray(),
                    ref tempLogLawValue, ref firstClassicLogLawRipple, ref firstClassicLogLawRippleFreqMHz);

                // determine the actual reflection coefficient (not rho, or ripple) for the specific frequency
                double tempRho = IterateRippleToReflectionCoefficient(tempLogLawValue);
                // Equation : -20 * log_{10}(rho)
                double firstClassicIterate = (firstClassicLogLawRipple * (-1.0)) + (-20 * Math.Log10(tempRho));
                // The classic result is the negated offset plus -20·log10 of the coefficient. For
                // example, an offset of 2 dB and a coefficient of 0.01 give -2 + 40 = 38 dB. Lower
                // results are worse, which is why the final selection keeps the smaller of the two
                // methods.
                ReportActivity("Peak - trough method Completed");

                // compute result using the 'least squares' circle fitter method if we have the number of ripples we need
                // This function returns the value and frequency for the 'least squares' method to compute verification result
                ReportActivity("Processing trace ripple data using 'Least-Squares' circle fitter method");
                // create the dummy variables we need for storing values
                double tempIterateValueLeastSquares = Double.MaxValue;
                // These keep their start values when numRipples is 1 or less. The final selection
                // also tests numRipples > 1, so in that case the classic result is used.
                double iterateLeastSquaresFreqMHz = 0;
                // based on the number of ripples we need to iterate through a certain group of the data
                if (numRipples > 1)
                {
                    // The constant is 2.9978·10^8. Because it is in metres per second, an
                    // electrical length in metres gives the ripple period in Hz before the
                    // division by one million.
                    double speedOfLight = 2.9978 * Math.Pow(Convert.ToDouble(10), 8);
                    // The ripple period is c / (2·length). For example, a length of 0.15 gives
                    // 2.9978e8 / 0.3 ≈ 999.27 MHz between ripples.
                    double freqMatchLocationMHz = speedOfLight / (2 * electLength) / 1000000;
                    int rippleCntr = 0;
                    // The span runs from the first to the last in-band point; with fewer than two
                    // in-band points the indexing here or below fails and the test ends in
                    // ErrorCode.
                    double currentFreqMHz = testFreqMhzList[testFreqMhzList.Count - 1] - testFreqMhzList[0];
                    // The span is divided into a whole number of periods. For example, an 8000 MHz
                    // span with a 999.27 MHz period gives Truncate(8.006) = 8, so each group is
                    // 1000 MHz wide. A span shorter than one period truncates to 0, making the
                    // width infinite, so a single group then covers every point.
                    double multipleFreqMHz = currentFreqMHz / Math.Truncate(currentFreqMHz / freqMatchLocationMHz);
                    double checkKeepGrouping = 0;

                    // iterate through each point in the frequency range
                    for (int dataLoop = 0; dataLoop < testFreqMhzList.Count - 1; dataLoop++)
                    {
                        // create variables to store data in
                        List<Double> testFreqMhzListGroup = new List<Double>();
                        // These lists are created anew for each group, so each least-squares fit
                        // sees only the points of its own group.
                        List<Double> testNoTransformAddressDUTPortAddressF1TestDataSetRealListGroup = new List<Double>();
                        List<Double> testNoTransformAddressDUTPortAddressF1TestDataSetImagListGroup = new List<Double>();
                        // dummy variable
                        double testFreqMhzToStoreVariable = 0;
                        // must initialize the number of ripples to zero
                        rippleCntr = 0;
                        do // group the data points of one ripple period, but not beyond the end of the sweep
                        {
                            // Points are taken from dataLoop onward; rippleCntr counts how many
                            // belong to the current group and is also the offset of the next point
                            // to add.
                            testFreqMhzToStoreVariable = testFreqMhzList[dataLoop + rippleCntr];
                            // store the data values at the current ripple counter location
                            testFreqMhzListGroup.Add(testFreqMhzToStoreVariable);
                            testNoTransformAddressDUTPortAddressF1TestDataSetRealListGroup.Add(testNoTransformAddressDUTPortAddressF1TestDataSetRealList[dataLoop + rippleCntr]);
                            testNoTransformAddressDUTPortAddressF1TestDataSetImagListGroup.Add(testNoTransformAddressDUTPortAddressF1TestDataSetImagList[dataLoop + rippleCntr]);
                            // only step on while more than half a ripple period remains before the end of the sweep
                            if ((freqMatchLocationMHz / 2) < (testFreqMhzList[testFreqMhzList.Count - 1] - testFreqMhzToStoreVariable))
                            {
                                // setup a check on which value to incrementally step through
                                checkKeepGrouping = testFreqMhzList[dataLoop + rippleCntr + 1];
                            }
                            // Grouping stops once the next point reaches the group start plus the
                            // group width, or when the last sweep point has been added. When at
                            // most half a period remains, checkKeepGrouping is no longer advanced,
                            // so the remaining tail is absorbed into the current group instead of
                            // forming a short group of its own.
                            rippleCntr++;
                        }
                        while ((checkKeepGrouping < (testFreqMhzList[dataLoop] + multipleFreqMHz)) && (testFreqMhzToStoreVariable < testFreqMhzList[testFreqMhzList.Count - 1]));

                        // Calculate the verification result
                        double freqOfMin = 0;
                        // The fit uses only the real and imaginary data of this group; its result
                        // is compared in dB below, and lower values count as worse.
                        double tempValue = ComputeLeastSquaresCorrectedResult(testNoTransformAddressDUTPortAddressF1TestDataSetRealListGroup.ToArray(),
                                                                               testNoTransformAddressDUTPortAddressF1TestDataSetImagListGroup.ToArray());
                        // display the interm result, make sure it is in debug mode
                        if (IsEngineeringMode)
                        {
                            // the interm result
                            ReportActivity(Environment.NewLine);
                            ReportActivity("Interm result freq band begin: " + testFreqMhzListGroup[0] + " MHz,  band end: " + testFreqMhzListGroup[testFreqMhzListGroup.Count - 1] + " MHz");
                            // The midpoint index uses integer division; for example, a 7-point
                            // group reports the frequency at index 3.
                            ReportActivity("Interm result using least squares method    = " + Math.Round(tempValue, 2) + " dB, at: " + testFreqMhzListGroup[Convert.ToInt32(testFreqMhzListGroup.Count / 2)]);
                        }
                        // store the results in the temp buffer if we need to
                        if (tempValue < tempIterateValueLeastSquares)
                        {
                            // The lowest fitted value wins, and its group's middle frequency
                            // becomes the location reported if least squares is selected.
                            tempIterateValueLeastSquares = tempValue;
                            freqOfMin = testFreqMhzListGroup[Convert.ToInt32(testFreqMhzListGroup.Count / 2)];
                            iterateLeastSquaresFreqMHz = freqOfMin;
                        }
                        ProgressBar += 5;
                        // kick out if the last array value is the end of the perturbation fit
                        double testFreqMhzListGroupVariable = testFreqMhzListGroup[testFreqMhzListGroup.Count - 1];
                        // An exact double comparison is valid here because both values are read
                        // from the same list. Otherwise dataLoop is set to the group's last index,
                        // and the loop's own increment then starts the next group on the following
                        // point.
                        if (testFreqMhzListGroupVariable.Equals(testFreqMhzList[testFreqMhzList.Count - 1]))
                        {
                            break;
                        }
                        else
                            // 'least squares' method needs to move on to the first data point after the current group
                            dataLoop = dataLoop + rippleCntr - 1;
                    }
                }
                ReportActivity("'Least-Squares' method Completed");

                // determine which is the resulting value that we will be reporting in our test
                double firstPeakFreqMHz = Math.Round(firstClassicLogLawRippleFreqMHz, 6);

                // Print out our debug values
                if (IsEngineeringMode)
                {
                    // These detailed classic-method values are shown only in engineering mode; the
                    // overall result lines below always appear.
                    ReportActivity("Classic ripple extraction reports. Largest 'peak-trough' = " + Math.Round(tempLogLawValue, 2) + " dB, at " + Math.Round(firstClassicLogLawRippleFreqMHz, 6) + " MHz, and offset = " + Math.Round(firstClassicLogLawRipple, 2) + " dB");
                }
                // The classic result is always reported, while the least-squares line appears only
                // when that method actually ran.
                ReportActivity("Result using classic ripple extraction method  = " + Math.Round(firstClassicIterate, 2) + " dB");
                if (numRipples > 1)
                {
                    ReportActivity("Result using least squares circle fitter method = " + Math.Round(tempIterateValueLeastSquares, 2) + " dB");
                }

                // We have the largest peak to track down to verify against the limits
                SaveTraceToText(measurementFileName,
                                 "Frequency (MHz)",
                                 testFreqMhzList.ToArray(),
                                 "Trace Ripple Data",
                                 testLogMagAddressDUTTestDataSetList.ToArray(),
                                 "Upper Limit",
                                 null,
                                 "Lower Limit",
                                 null);
                // The saved file and the plot both hold the in-band log-mag ripple trace, with NaN
                // limits, not the computed result.
                ReportData("Raw trace ripple data utilized for computation of: " + testTitle + " (" + measTitle + ")", testFreqMhzList, testLogMagAddressDUTTestDataSetList, testUpperLimitDoubleNaNList, testLowerLimitDoubleNaNList, "", "");

                // finally, save the result to the database and end the test
                double retVal1Evaluate = firstClassicIterate;
                // by default report back the 'classic'  result
                String extractForTestResult = "Select result: " + Math.Round(retVal1Evaluate, 2) + " dB, from 'Classic' ripple method as our final result";
                // determine if we need to report user signal report for 'least squares'
                if ((numRipples > 1) && (tempIterateValueLeastSquares < firstClassicIterate))
                {
                    // Least squares replaces the classic result only when it is strictly smaller.
                    // For example, classic 38.00 dB against least squares 36.50 dB reports 36.50
                    // dB at the least-squares group's middle frequency.
                    firstPeakFreqMHz = Math.Round(iterateLeastSquaresFreqMHz, 6);
                    retVal1Evaluate = tempIterateValueLeastSquares;
                    extractForTestResult = "Select result: " + Math.Round(retVal1Evaluate, 2) + " dB, from 'Least-Squares' circle fitter method as our final result";
                }
                // Make this a 2 digit answer only
                retVal1Evaluate = Math.Round(retVal1Evaluate, 2);
                // report the result we will be using to the user
                ReportActivity(extractForTestResult);

                // evaluate the test result
                retVal = EvaluateTestResult(retVal1Evaluate);
                if (retVal != GenericTestClass.ReturnCode.NoErrorCode) // NoErrorCode indicates the result is in Passed Condition
                {
                    // The message quotes the lower limit column, although the pass/fail decision
                    // itself comes from EvaluateTestResult.
                    ReportError(testTitle + " is out of tolerance on lower limit at peak-trough frequency: " + firstPeakFreqMHz + " MHz, lower test limit is: " + lowerLimit + " dB, test result is: " + retVal1Evaluate + " dB");
                }
                ProgressBar = 95;
                DataTable measDataTable = null;
                // SaveTestResult receives the return code first and the table by ref third, which
                // is a different argument order from SaveResultsIntoDatabase in the other tests.
                SaveTestResult(retVal, retVal1Evaluate, ref measDataTable, retVal1Evaluate + " dB", firstPeakFreqMHz, firstPeakFreqMHz + " MHz (Frequency at Largest peak-trough)", measurementFileName);
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Closes the analyzer from args[0] in the finally, ending the session opened in
        /// Initialize.
        /// </summary>
        public int CorrectedDirSourceMatch_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // return the DUT to its original state
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        #endregion CorrectedDirSourceMatch

        #region TransmissionMeasurementAccuracy_1Port

        /// <summary>
        /// Entry point for the one-port transmission accuracy test; it passes
        /// "TransmissionMeasurementAccuracy_1Port" as the shared prefix.
        /// </summary>
        public int TransmissionMeasurementAccuracy_1Port()
        {
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Prepares a two-device setup and captures one transmission trace. It requires exactly two
        /// devices reported by GetDisplayCount, each with option 021, and sets each to an external
        /// reference, retrying and then prompting if needed. It recalls the calibration file and
        /// checks correction, configures trace 2 on each channel, then holds, sweeps numSweeps
        /// times on the channel named by the SParameter's last character and keeps the trace from
        /// the final sweep. Only [frequencies, trace] go into args, and the session is closed in
        /// the finally on every path.
        /// </summary>
        public int TransmissionMeasurementAccuracy_1Port_Initialize(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // extract test settings
                string[] stimuliArray = testSpecRow["Stimulas"].ToString().Split(',');
                // Five fields are read: 0 is applied as the per-division scale, 1 as the reference
                // level, 2 as the reference position, 3 as the sweep count, and 4 as the full
                // calibration file path.
                float refLev = Convert.ToSingle(stimuliArray[0].Trim());
                float reference = Convert.ToSingle(stimuliArray[1].Trim());
                int refPosition = Convert.ToInt32(stimuliArray[2].Trim());
                int numSweeps = Convert.ToInt32(stimuliArray[3].Trim());

                //Cal File Path/Name
                string calFileLocation = Convert.ToString(stimuliArray[4].Trim());

                string trcParam = testSpecRow["SParameter"].ToString();

                ProgressBar += 3;
                // Cancel here throws OperationCanceledException before any driver exists; it is
                // reported and returns ErrorCode.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Failed to get Test prompt from Database");
                }

                ProgressBar += 3;
                // decide which device we will be using and instantiate
                vna = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                // Open Session
                ReportActivity("Opening DUT session...");
                vna.OpenSession(900000);

                ProgressBar += 3;
                // preset
                ReportActivity("Resetting DUT to default setup...");
                vna.Preset();

                ProgressBar += 5;
                int numberOfPorts = 0;
                // have the DUT check how many USB ports are present, the expectation is that there will be 2
                //      with option 021 support for each DUT
                ReportActivity("Checking for two USB 1 port devices...");
                // The display count is taken as the number of connected devices, and anything
                // other than 2 cancels the test.
                numberOfPorts = vna.GetDisplayCount();

                // Verify number of devices in test setup
                if (numberOfPorts != 2)
                {
                    throw new System.OperationCanceledException("Actual number of usb devices found = " + numberOfPorts + Environment.NewLine +
                                        "The expected number of usb devices to perform the scalar transmission cal = 2");
                }

                ProgressBar += 3;
                string options = "";
                string[] deviceIDs = new string[2] { "", "" };
                string logMessage = "";
                int tempChannelNumber = 0;
                // Check that Option 021 is available on each device
                ReportActivity("Checking if option 021 is enabled on both the two USB 1 port devices ...");
                // Channels 1 and 2 correspond to array slots 0 and 1. Each channel's user title is
                // stored as that device's serial label for later messages, and its option string
                // must contain "021".
                for (int i = 0; i < numberOfPorts; i++)
                {
                    tempChannelNumber = i + 1;
                    deviceIDs[i] = vna.GetUserTitle(tempChannelNumber);
                    ReportActivity("Activate channel on DUT with serial number : " + deviceIDs[i]);
                    vna.SetActiveChannel((int)tempChannelNumber);
                    options = vna.GetOptions();
                    // verify that option 021 is available
                    if (!options.Contains("021"))
                    {
                        options = "";
                        logMessage = "The required option 021 has not been enabled to perform the scalar transmission cal on the DUT with serial number : " + deviceIDs[i];
                        throw new OperationCanceledException(logMessage);
                    }
                }

                // check on each device
                ProgressBar += 3;
                // Each device is switched to the external reference in turn; the check after the
                // loop confirms the result.
                for (int i = 0; i < numberOfPorts; i++)
                {
                    ReportActivity("Activate channel on DUT with serial number : " + deviceIDs[i]);
                    tempChannelNumber = i + 1;
                    // switch to the current device
                    vna.SetActiveChannel((int)tempChannelNumber);
                    // Check if reference is set to external
                    // Loop 3 times if the set and get cmd are not returning the correct value, after 3 times the user is prompted
                    for (int attemptExtRefSetNum = 0; attemptExtRefSetNum < 3; attemptExtRefSetNum++)
                    {
                        // There are up to three attempts, each consisting of a set, a three-second
                        // wait and two sweeps before the reference source is read back. External
                        // ends the attempts early. Internal on the third attempt asks the operator
                        // through prompt 2, and after an OK no further attempt follows because the
                        // loop ends there.
                        ReportActivity("Setting DUT to External Reference...");
                        vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.External);
                        System.Threading.Thread.Sleep(3000);
                        ReportActivity("Please wait for two sweeps to complete...");
                        // two sweeps are necessary to verify that the reference source is set properly.
                        vna.TriggerSweep();
                        ProgressBar += 5;
                        vna.TriggerSweep();
                        ProgressBar += 5;
                        ReportActivity("Sweeps completed...");
                        Rendalor_MS46000x.ReferenceSource extRefSetQueryBack = vna.GetReferenceSource();
                        // The prompt only appears on the last attempt; on the first two an
                        // Internal readback simply leads to another try.
                        if (extRefSetQueryBack == Rendalor_MS46000x.ReferenceSource.Internal && attemptExtRefSetNum >= 2)
                        {
                            // ask the user to set the external reference manually
                            if (ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                            {
                                throw new NullReferenceException("Failed to get test prompt-2 setup instructions from Database to set external reference manually.");
                            }
                        }
                        else if (extRefSetQueryBack == Rendalor_MS46000x.ReferenceSource.External)
                        {
                            break;
                        }
                    }
                }

                ProgressBar += 15;
                // check on each device making sure that the external reference is set
                for (int i = 0; i < numberOfPorts; i++)
                {
                    ReportActivity("Activate channel on DUT with serial number : " + deviceIDs[i]);
                    tempChannelNumber = i + 1;
                    // shift to another device for test

                    vna.SetActiveChannel((int)tempChannelNumber);
                    // Check if reference is set to external
                    ReportActivity("Check if External Reference is set on DUT with serial number : " + deviceIDs[i]);
                    // This second pass is the real gate: any device still reporting Internal
                    // cancels the test, even after the operator prompt above.
                    Rendalor_MS46000x.ReferenceSource refSource = vna.GetReferenceSource();
                    // verify that the external reference was correctly set
                    if (refSource == Rendalor_MS46000x.ReferenceSource.Internal)
                    {
                        throw new OperationCanceledException("The external reference is not detected on DUT with serial number : " + deviceIDs[i]);
                    }
                }
                // Field 4 is passed to RecallCalibrationFile as the complete path, without
                // Path.Combine, so it must include both folder and file name.
                ProgressBar += 7;
                // Recall calCoef File which has a full Rendalor-released Transmission port cal 
                ReportActivity("Recall instrument state which has scalar transmission calibration..." + calFileLocation.ToString());

                // File name is provided in the stimulas field of Test Description 
                vna.RecallCalibrationFile(calFileLocation);


                // Verify Cal is on
                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State calState = vna.GetCorrectionsCalibrationState(1);
                ProgressBar += 10;
                // A correction state other than ON shows a blocking message and cancels, so no
                // trace data is captured without calibration.
                if (calState == InstrumentObject.State.ON)
                {
                    ReportActivity("Successfully recalled calibrated instrument state from location: " + calFileLocation + "..." + Environment.NewLine + "Calibration is applied.");
                }
                else
                {
                    ShowExecMessage("Calibration is not applied." + Environment.NewLine + "Please run transmission Calibration(s) on this instrument", MsgBoxStyle.OkOnly);
                    throw new OperationCanceledException("Calibration is not applied." + Environment.NewLine + "Please run transmission Calibration(s) on this instrument");
                }
                ProgressBar += 10;

                // Trace 2 on each of the two channels gets a trace count of 2 and the configured
                // scale, level and position, with a 100 ms pause after each setting.
                for (int i = 0; i < numberOfPorts; i++)
                {
                    // shift to another device for test
                    ReportActivity("Activate channel on DUT with serial number : " + deviceIDs[i]);
                    tempChannelNumber = i + 1;
                    vna.SetActiveChannel((int)tempChannelNumber);

                    ReportActivity("Setting active DUT Trace count to 2...");
                    vna.SetTraceCount((int)tempChannelNumber, 2);
                    ReportActivity("Setting resolution of active channel to " + refLev.ToString(locale) + " dB");
                    vna.SetTracePerDivScale(tempChannelNumber, 2, refLev);
                    System.Threading.Thread.Sleep(100);
                    ReportActivity("Setting reference level of active channel to " + reference.ToString(locale) + " dB");
                    vna.SetTraceReferenceLevel((int)tempChannelNumber, 2, reference);
                    System.Threading.Thread.Sleep(100);
                    ReportActivity("Setting reference position of active channel to " + refPosition);
                    vna.SetTraceReferencePosition((int)tempChannelNumber, 2, refPosition);
                    System.Threading.Thread.Sleep(100);
                }
                ProgressBar += 15;

                // set tempChannelNumber appropriately
                ReportActivity("Setting active channel.");
                // handle if user manually changed instrument port setup after cal was recalled
                tempChannelNumber = Convert.ToInt32(trcParam.Substring(trcParam.Length - 1, 1));
                // The channel is the SParameter's last character. For example, "S21" gives channel
                // 1 and "S12" gives channel 2. An empty SParameter makes Substring throw
                // ArgumentOutOfRangeException, and a non-digit character throws FormatException.
                vna.SetActiveChannel((int)tempChannelNumber);

                ReportActivity("Setting DUT Sweep mode to Hold...");
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                System.Threading.Thread.Sleep(2000);

                long numPoints = 0;
                double[] frequencyPoints = null;
                double[] trace1 = null;
                string trcInfo = "";

                // Verify nominal number of points
                numPoints = vna.GetSweepPoint((int)tempChannelNumber);

                // collect sweep data
                ReportActivity("Retrieving frequency points ...");
                // The frequencies and the trace are both read for the selected channel with the
                // point count it reports, so they line up index by index.
                frequencyPoints = vna.GetSweepFrequencyValues((int)tempChannelNumber, (int)numPoints);

                // Each pass triggers a sweep and then overwrites trace1, so only the data read
                // after the final sweep is passed on. A sweep count of 0 or less leaves trace1
                // null.
                for (int trigSweepNum = 0; trigSweepNum < numSweeps; trigSweepNum++)
                {
                    ReportActivity("Triggering Sweep " + (trigSweepNum + 1).ToString() + " of " + numSweeps + ". Sweep will take a while..");
                    vna.TriggerSweep();

                    //Wait a small amount of time for the system to return user control after triggering the sweep.  
                    // If sweep time is greater than ~200ms then this may not be required.
                    System.Threading.Thread.Sleep(500);
                    ReportActivity("Setting Active trace to 2 ...");
                    vna.SetActiveTrace((int)tempChannelNumber, 2);
                    ReportActivity("Retrieving trace data ...");
                    trcInfo = "";
                    trace1 = vna.GetTraceData((int)tempChannelNumber, (int)numPoints, ref trcInfo);
                }
                ProgressBar = 95;
                ReportActivity("Setting DUT to continuous sweep mode...");
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.CONT);
                ProgressBar += 3;
                // setup the arguments
                args.Add(frequencyPoints);
                // No instrument object goes into args because the finally below closes the
                // session; Iterate works only from these two arrays.
                args.Add(trace1);

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
                // Runs on success and failure alike, so Terminate has no instrument to release for
                // this test.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
            }

            return (int)retVal;
        }

        /// <summary>
        /// Judges the captured transmission trace against both limits over the spec band. In-band
        /// values are rounded to 0.01 dB and checked point by point, with every violation reported.
        /// The worst case is the point farthest from the midpoint of the two limits. The band's
        /// frequencies, values and limits are saved and plotted, and the worst value with its MHz
        /// location is stored.
        /// </summary>
        public int TransmissionMeasurementAccuracy_1Port_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;

            double[] frequencyPoints = (double[])args[0];
            double[] trace1 = (double[])args[1];

            try
            {
                ProgressBar = 5;
                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // The two limit columns are read here without a unit check; the band columns are
                // converted to Hz by GetFrequencyInHertz.
                double upperLimit = Convert.ToDouble(testSpecRow["upperLimit"]);
                double lowerLimit = Convert.ToDouble(testSpecRow["LowerLimit"]);
                // The ideal value is the midpoint of the limits. For example, limits of +0.5 and
                // -0.5 give 0, and limits of 1 and 0 give 0.5.
                double setTransDroop = (upperLimit + lowerLimit) / 2;
                decimal startFreq = new Decimal(0);
                decimal startFreqInHertz = GetFrequencyInHertz(ref startFreq, testSpecRow, "StartFreq");
                decimal stopFreq = new Decimal(0);
                decimal stopFreqInHertz = GetFrequencyInHertz(ref stopFreq, testSpecRow, "StopFreq");
                string testTitle = testSpecRow["TestDescription"].ToString();
                string measTitle = testSpecRow["MeasurementDescription"].ToString();

                List<double> testFreqMhzList = new List<double>();
                List<double> testTransDroopList = new List<double>();
                List<double> testUpperLimitWorstCase = new List<double>();
                List<double> testLowerLimitWorstCase = new List<double>();


                ProgressBar += 30;

                // cached values
                double setTransDroopReportedToUser = 0;
                double worstcaseValue = 0;
                double worstcaseDeviation = 0;

                double setTransDroopReportedToUserHertz = 0;
                double worstcaseLocation = 0;
                // A separate counter pairs each frequency with its trace value, because foreach
                // gives no index; it advances for every point, in band or not.
                int pointCounter = 0;

                //We are looking for the largest amount of droop in either direction from the ideal droop setting so we will look for the largest absolute difference

                // begin by setting return value acceptable
                GenericTestClass.ReturnCode returnResult = GenericTestClass.ReturnCode.NoErrorCode;
                ReportActivity("Generating and Graphing results for current frequency band (" + startFreq.ToString(locale) + " MHz - " + stopFreq.ToString(locale) + " MHz) and determining worst case point...");
                ProgressBar += 10;
                // The loop runs over the frequency array, so the trace must have at least as many
                // points or indexing it throws.
                foreach (var testFrequency in frequencyPoints)
                {
                    double colFrequency = testFrequency;
                    // make sure that we plot only data that is within the frequency we are to test
                    if ((double)startFreqInHertz <= colFrequency && (double)stopFreqInHertz >= colFrequency)
                    {
                        // Despite the variable's name, this holds the frequency in MHz rounded to
                        // six decimals; for example, 2 450 000 000 Hz gives 2450.
                        setTransDroopReportedToUserHertz = Math.Round(frequencyPoints[pointCounter] / 1e6, 6);
                        testFreqMhzList.Add(setTransDroopReportedToUserHertz);
                        setTransDroopReportedToUser = Math.Round(trace1[pointCounter], 2);
                        testTransDroopList.Add(setTransDroopReportedToUser);
                        testUpperLimitWorstCase.Add(upperLimit);
                        testLowerLimitWorstCase.Add(lowerLimit);
                        //check trans droop limit
                        if (setTransDroopReportedToUser > upperLimit)
                        {
                            returnResult = GenericTestClass.ReturnCode.FailCode;
                            ReportError(setTransDroopReportedToUserHertz + " " + "MHz" + " data point is out of tolerance on upper limit, upper test limit is: " + upperLimit + " dB, test result is: " + setTransDroopReportedToUser + " dB");
                        }

                        if (setTransDroopReportedToUser < lowerLimit)
                        {
                            returnResult = GenericTestClass.ReturnCode.FailCode;
                            ReportError(setTransDroopReportedToUserHertz + " " + "MHz" + " data point is out of tolerance on lower limit, lower test limit is: " + lowerLimit + " dB, test result is: " + setTransDroopReportedToUser + " dB");
                        }

                        // For example, with a midpoint of 0, points at -0.12 and 0.20 give
                        // deviations 0.12 and 0.20, so 0.20 dB becomes the worst case. The strict
                        // > keeps the first point on ties. If every point sits exactly on the
                        // midpoint, 0 is saved with location 0.
                        double deviationFromIdeal = Math.Round(Math.Abs(setTransDroopReportedToUser - setTransDroop), 2);
                        if (deviationFromIdeal > worstcaseDeviation)
                        {
                            worstcaseDeviation = deviationFromIdeal;
                            worstcaseValue = setTransDroopReportedToUser;
                            worstcaseLocation = setTransDroopReportedToUserHertz;
                        }

                    }
                    pointCounter += 1;
                }

                ProgressBar += 20;
                ReportActivity("Storing Trace data to measurement file...");
                SaveTraceToText(measurementFileName,
                                 "Frequency (MHz)",
                                 testFreqMhzList.ToArray(),
                                 "Transmission Measurement Accuracy (dB)",
                                 testTransDroopList.ToArray(),
                                 "Upper Limit",
                                 testUpperLimitWorstCase.ToArray(),
                                 "Lower Limit",
                                 testLowerLimitWorstCase.ToArray());
                ProgressBar += 20;
                ReportData(testTitle + " (" + measTitle + ")", testFreqMhzList.ToArray(), testTransDroopList.ToArray(), testUpperLimitWorstCase.ToArray(), testLowerLimitWorstCase.ToArray(), "", "");

                ProgressBar = 95;

                // Store test results into database
                DataTable measDataTable = null;
                // What is stored is the value of the farthest-from-ideal point, not its deviation,
                // together with its MHz location.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnResult), worstcaseValue, worstcaseValue + " dB", worstcaseLocation, worstcaseLocation + " MHz", measurementFileName, ref measDataTable);

                // required - Pause for 2 seconds before taking another measurement
                System.Threading.Thread.Sleep(2000);

                retVal = returnResult;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 100;
            }

            return (int)retVal;
        }


        /// <summary>
        /// Only sets progress and returns NoErrorCode, because Initialize already closed the
        /// instrument session.
        /// </summary>
        public int TransmissionMeasurementAccuracy_1Port_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;
            try
            {
                ProgressBar = 98;

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }
            return (int)retVal;
        }
        #endregion TransmissionMeasurementAccuracy_1Port

        #region Transmission_2PortCalDroop

        /// <summary>
        /// Entry point for the two-port thru-calibration droop test; it passes
        /// "Transmission_2PortCalDroop" as the shared prefix.
        /// </summary>
        public int Transmission_2PortCalDroop()
        {
            object type = this;

            return MultipleMeasurements(ref type, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Performs a thru calibration on port pair 12 and captures four traces for evaluation. It
        /// presets the analyzer, lays out four traces (S12 and S21, each as log-mag and phase),
        /// clears earlier thru calibrations and selects SOLT coax or SSST waveguide from the
        /// adapter field. It then runs and saves the thru calibration and checks that correction is
        /// on. After held sweeps it reads every trace and the frequencies into a dictionary, which
        /// is the only item in args. The session is closed in the finally on every path.
        /// </summary>
        public int Transmission_2PortCalDroop_Initialize(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;

            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');
                // GetUpperBound(0) is the last index, so a value above 9 means at least eleven
                // fields and makes field 10 available as the adapter text. Otherwise the adapter
                // stays "SOLT".
                int stimulasArrayMax = stimulasArray.GetUpperBound(0);
                string adapterProductNumber = "SOLT";
                if (stimulasArrayMax > 9)
                {
                    adapterProductNumber = Convert.ToString(stimulasArray[10].Trim());
                }
                ProgressBar += 3;
                // Cancel throws OperationCanceledException with its default message, which is
                // reported and returns ErrorCode before the driver is created.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }
                ProgressBar += 5;
                // decide which device we will be using and instantiate
                vna = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                // Open Session
                ReportActivity("Opening DUT session...");
                vna.OpenSession(900000);

                ProgressBar += 3;
                // preset
                ReportActivity("Resetting DUT to default setup...");
                vna.Preset();

                ProgressBar += 3;
                ReportActivity("Setting DUT Sweep type to Linear ...");
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);
                ReportActivity("Setting DUT Trace Display format to 4 rows and 1 columnm...");
                vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C1);
                ReportActivity("Setting DUT Trace count to 4...");
                vna.SetTraceCount(1, 4);
                ReportActivity("Setting Trace 1 = S12, trace 2 = 21...");
                // Trace 1 is S12 log-mag at 0.05 per division, trace 2 is S12 phase at 0.6, trace
                // 3 is S21 log-mag at 0.05 and trace 4 is S21 phase at 0.6. Enum.Parse throws
                // ArgumentException if the enum has no member with the given name.
                vna.SetActiveTrace(1);
                vna.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S12"));
                vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.Log_Mag);
                vna.SetTracePerDivScale(1, 1, (float)0.05);
                vna.SetActiveTrace(2);
                vna.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S12"));
                vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                vna.SetTracePerDivScale(1, 2, (float)0.6);
                vna.SetActiveTrace(3);
                vna.SetMeasurementParameter(1, 3, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S21"));
                vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.Log_Mag);
                vna.SetTracePerDivScale(1, 3, (float)0.05);
                vna.SetActiveTrace(4);
                vna.SetMeasurementParameter(1, 4, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S21"));
                vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.Phase);
                vna.SetTracePerDivScale(1, 4, (float)0.6);
                ReportActivity("Clear All existing Thru Calibrations...");
                // Earlier thru calibrations are cleared so that only the one performed below is
                // applied to channel 1.
                vna.ClearCorrectionThruCalibrations(1);

                // If we are using a coax cal, set the parameters
                if (!adapterProductNumber.Contains("WR"))
                {
                    // Contains is case-sensitive, so any adapter text without "WR" takes this coax
                    // path, including the default "SOLT". Text containing "WR" selects SSST with a
                    // waveguide kit named by that same text.
                    ReportActivity("Setting Cal Method to SOLT...");
                    vna.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
                    ReportActivity("Setting Line Type to Coax...");
                    vna.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                }
                else // if waveguide to coax
                {
                    ReportActivity("Setting cal method to SSST...");
                    vna.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SSST);
                    ReportActivity("Setting line type to Waveguide...");
                    vna.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.WAVEGUIDE);
                    ReportActivity("Select Waveguide kit = " + adapterProductNumber + "...");
                    vna.SetCorrectionWaveGuideKitType(1, adapterProductNumber);
                    ReportActivity("Verify correct Kit is selected = " + adapterProductNumber + "...");
                    string waveguideType = vna.GetCorrectionWaveGuideKitType(1);
                    // The kit name read back must equal the requested name exactly; otherwise the
                    // test is cancelled before any calibration runs.
                    if (adapterProductNumber != waveguideType)
                    {
                        throw new OperationCanceledException("The DUT returned incorrect waveguide kit type. Expected: " + adapterProductNumber + ", DUT returned: " + waveguideType);
                    }
                }
                ReportActivity("Setting Load type to Fixed...");
                vna.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);
                ReportActivity("Turn Off Isolation correction coeff during Thru Cal...");
                // Isolation coefficients are turned off for the thru calibration, alongside the
                // fixed load type set just above.
                vna.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);
                ProgressBar += 10;

                long sweepPoints = 0;
                ProgressBar += 5;
                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);
                ReportActivity("Setting DUT Trace averaging to OFF...");
                vna.SetAverageState(1, InstrumentObject.State.OFF);
                ReportActivity("Adding Thru Port Cal, PORT12 ...");
                // The thru is defined on port pair "12" with zero length and zero loss, at the
                // instrument's current centre frequency.
                vna.SetCorrectionPortCalibrationType(1, "12", Rendalor_MS46000x.PortCalibrationType.TFRB);
                ReportActivity("Set Thru Length to " + 0 + " mm...");
                vna.SetCorrectionPortCalibrationThruLength(1, "12", 0);
                ReportActivity("Set Thru Line Loss to " + 0 + " dB/mm...");
                vna.SetCorrectionPortCalibrationThruLoss(1, "12", 0);
                ReportActivity("Set Thru Frequency to " + vna.GetCenterFreq() + " GHz...");
                vna.SetCorrectionPortCalibrationThruFrequencyHz(1, "12", vna.GetCenterFreq());

                ProgressBar += 5;
                ReportActivity("Performing Thru calibration for PORT12 pair please wait...");
                // This runs the thru calibration itself; the next steps enable frequency-response
                // correction and compute and save the coefficients.
                vna.PerformPortThruCalibration(1, "12");
                ProgressBar += 15;

                ReportActivity("Turn calibration Frequency response on...");
                vna.SetCalibrationCorrectionState(InstrumentObject.State.ON);
                ProgressBar += 15;

                ReportActivity("Calculating and Saving Calibration Coefficients...");
                vna.CalculateAndSaveCalibrationCoefficients(1);
                ReportActivity("Checking Calibration Status...");
                var calState = vna.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + calState.ToString().Remove(0, 1));
                // If correction is not ON after the coefficients are saved, an InstrumentException
                // is thrown, which is reported and returns ErrorCode.
                if (calState != InstrumentObject.State.ON)
                {
                    ReportError("Unable to perfrom the Frequency Repsonse Calibration...");
                    throw new Instrument.InstrumentException("Frequency response calibration is not ON");
                }

                ReportActivity("Setting DUT to Sweep mode to Hold...");
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold);

                int i;
                // Four sweeps are triggered on the held channel before the point count is read;
                // three more follow before the traces are collected.
                for (i = 0; i < 4; i++)
                {
                    ReportActivity("Triggering Sweep..");
                    vna.TriggerSweep();
                }
                System.Threading.Thread.Sleep(500);
                sweepPoints = (int)vna.GetSweepPoint();

                int triggerSweep = 3;

                // num of traces each time we want to grab
                Dictionary<string, double[]> allTraceData = new Dictionary<string, double[]>();
                // Index 0 names the frequency entry, and indices 1 to 4 match trace numbers 1 to
                // 4, so trace 2 is stored as "S12 Phase" and trace 3 as "S21 Mag".
                string[] parameterNames = new string[] { "Freq", "S12 Mag", "S12 Phase", "S21 Mag", "S21 Phase" };
                String trcInfo = "";
                for (int ctr = 0; ctr < triggerSweep; ctr++)
                {
                    ReportActivity("Triggering Sweep " + (ctr + 1).ToString() + " of " + triggerSweep + ". Sweep will take a while..");
                    vna.TriggerSweep();
                    System.Threading.Thread.Sleep(500);
                }
                for (int traceNum = 1; traceNum <= 4; traceNum++)
                {
                    ReportActivity("Retrieving data from the trace number " + traceNum.ToString());
                    vna.SetActiveTrace((int)traceNum);

                    // All four traces share the same point count and the same trcInfo variable,
                    // which the driver overwrites on each read.
                    var traceDataSet = vna.GetTraceData(1, (int)sweepPoints, ref trcInfo);
                    ReportActivity("Retrieving data " + parameterNames[traceNum]);
                    // Dictionary.Add throws on a repeated key; each trace number maps to a
                    // distinct name, so the four adds and the "Freq" add cannot collide.
                    allTraceData.Add(parameterNames[traceNum], traceDataSet);
                }

                ReportActivity("Retrieving sweep frequency values and current trace data..");
                double[] frequencyPointSet = vna.GetSweepFrequencyValues(1, (int)sweepPoints);
                // The frequencies in Hz are stored under "Freq", the key Iterate reads for the
                // x-axis.
                allTraceData.Add(parameterNames[0], frequencyPointSet);
                ProgressBar = 95;

                // setup return arguments
                args.Add(allTraceData);

                retVal = GenericTestClass.ReturnCode.NoErrorCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                // The session is closed after the data has been read, on success or failure, so
                // Iterate and Terminate work without an instrument.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 100;
            }

            return (int)retVal;
        }

        /// <summary>
        /// Checks one of the four stored traces, chosen by the SParameter column plus Stimulas
        /// field 0, against both limits over every point of the stored sweep; no frequency window
        /// is applied here. WorstCaseFinder receives each value with its MHz frequency, each point
        /// is also plotted individually, and the resulting worst case is judged by
        /// EvaluateTestResult and saved with a PASS or FAIL label.
        /// </summary>
        public int Transmission_2PortCalDroop_Iterate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;

            try
            {
                ProgressBar = 1;

                // Get test specifications
                DataRow testSpecRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (testSpecRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string[] stimulasArray = testSpecRow["Stimulas"].ToString().Split(',');

                // Field 0 selects the format half of the dictionary key. For example, SParameter
                // "S21" with field "Mag" gives the key "S21 Mag". Any combination outside the four
                // stored names throws KeyNotFoundException and ends in ErrorCode.
                string traceParameter = Convert.ToString(stimulasArray[0].Trim());
                double upperLimit = Convert.ToDouble(testSpecRow["UpperLimit"]);
                double lowerLimit = Convert.ToDouble(testSpecRow["LowerLimit"]);

                string sParam = testSpecRow["SParameter"].ToString();

                string traceName = sParam + " " + traceParameter;
                var allTraceData = (Dictionary<String, double[]>)args[0];
                double[] sweepFreqList = allTraceData["Freq"];
                double[] dataResultList = allTraceData[traceName];
                double[] upperList = new double[sweepFreqList.Length];
                double[] lowerList = new double[sweepFreqList.Length];

                // Frequencies and values must have equal lengths, because the loop below indexes
                // both with one counter.
                if (sweepFreqList.Length != dataResultList.Length)
                {
                    throw new Exception("Trace data count is mismatched...");
                }

                #region Interpolate and plot results

                // ok we are ready to plot go ahead and do that for us...
                int traceLength = sweepFreqList.Length;

                // The finder receives both limits up front and is then fed every point; its
                // worstcaseValue and worstcaseLocation are read once the loop has finished.
                WorstCaseFinder finder = new WorstCaseFinder(upperLimit, lowerLimit);
                for (int resultLooper = 0; resultLooper < traceLength; resultLooper++)
                {
                    // Frequencies are passed in MHz, so the saved worst-case location is in MHz,
                    // matching the " MHz" label added below.
                    finder.CheckWorstCase(dataResultList[resultLooper], sweepFreqList[resultLooper] / 1e6);

                    // define limit lines
                    ReportData(traceName, sweepFreqList[resultLooper] / 1e6, dataResultList[resultLooper], upperLimit, lowerLimit, "Frequency ", traceParameter);

                    // Constant per-point limit arrays are built so that the saved trace file has a
                    // limit value beside every data row.
                    upperList[resultLooper] = upperLimit;
                    lowerList[resultLooper] = lowerLimit;
                }

                #endregion

                #region Save results use the procedure below this point..

                // The pass/fail decision depends only on the finder's worst value; the label text
                // and the saved code both follow this single result.
                retVal = EvaluateTestResult(finder.worstcaseValue);
                string result;
                if (retVal == GenericTestClass.ReturnCode.NoErrorCode) // NoErrorCode indicates the result is in Passed Condition
                {
                    result = "PASS: " + finder.worstcaseValue.ToString("0.00");
                }
                else
                {
                    result = "FAIL: " + finder.worstcaseValue.ToString("0.00");
                }
                // The location is formatted to two decimals in MHz, while SaveTestResult still
                // receives the unrounded number as well.
                string worstcaseLocation = finder.worstcaseLocation.ToString("0.00") + " MHz";
                SaveTraceToText(measurementFileName, traceName, sweepFreqList, "Frequency(Hz)", dataResultList, "Upper Limit", upperList, "Lower Limit", lowerList);
                SaveTestResult(retVal, finder.worstcaseValue, result, finder.worstcaseLocation, worstcaseLocation, measurementFileName);
                #endregion

            }
            catch (System.Threading.ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.ExceptionCode;
            }
            catch (Exception ex)
            {

                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.ErrorCode;
            }
            finally
            {
                ProgressBar = 0;
            }

            return (int)retVal;
        }

        public int Transmission_2PortCalDroop_Terminate(int iteration, ref List<Object> args)
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.ExceptionCode;

            return (int)retVal;
        }
        #endregion Transmission_2PortCalDroop

        #endregion
    }
}
