/*
 * Measures one trace on the analyzer and checks each returned point against per-frequency limits
 * from the database, for a mechanical stability or drift test. The Iterate method reads the spec
 * row, the stimulus fields and the test points. It selects the trace and, in HOLD mode, holds the
 * sweep and triggers a single one. It then pairs each test point at or below the maximum frequency
 * with the trace value at the same position, counting failures and tracking the worst point.
 * Afterwards it reports, saves and stores the result. Terminate returns the analyzer to continuous
 * sweep, and DriftComplexLimits hands itself and its own method name to MultipleMeasurements.
 */
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;
using System;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Threading;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    /// <summary>
    /// Class for verification tests on benchtop VNA
    /// </summary>
    internal partial class Verification : BenchtopVNAAuxFeaturesTestLibrary.Common
    {

        /// <summary>
        /// Args are positional: [0] analyzer, [1] operator confirmation, [2] maximum frequency in
        /// Hz, [3] number of trace points. A wrong type or a short list throws before the try
        /// block, so no cleanup runs. Otherwise it returns the ReturnCode as an int.
        /// </summary>
        public int MechanicalStabilityComplexLimits_Iterate(int iteration, ref System.Collections.Generic.List<Object> args)
        {
            // Stays ABORT unless the try block or a catch assigns a different code.
            ReturnCode returnResults = ReturnCode.ABORT;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];
            bool operatorConfirmed = (bool)args[1];
            decimal maxFreq = (decimal)args[2];
            int noOfPoints = (int)args[3];

            try
            {
                ProgressBar = 5;

                // get the spec parameters
                DataRow testSpecParametersRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,sParameter");
                // A missing spec row becomes an exception, so the generic catch returns EXCEPTION
                // and restores continuous sweep.
                if (testSpecParametersRow == null) { throw (new System.NullReferenceException("Failed to get test specifications from Database")); }

                string sParameter = testSpecParametersRow["SParameter"].ToString();
                // Stimulus fields are comma separated and read by zero-based index, so the field
                // list needs at least nine entries for index 8 below.
                string[] stimulusParameters = Microsoft.VisualBasic.Strings.Split(testSpecParametersRow["Stimulas"].ToString(), ",");

                // stimulas fields, argument 6 and 9 defined as 
                //  argument 6 = Post Sweep Control, hold waits till trigger 'HOLD' or run continuous sweep 'CONT'
                // argument 9 = trace number to measure data on
                string DUTTriggerMode = Convert.ToString(stimulusParameters[6].Trim());
                // Compared upper-cased with locale, so "hold" or "Cont" are accepted; anything
                // else aborts the test as an exception.
                if (!(DUTTriggerMode.ToUpper(locale) == "CONT") && (!(DUTTriggerMode.ToUpper(locale) == "HOLD")))
                {
                    throw (new System.ArgumentException("Incorrect setting in stimulus field for argument 6 post sweep control expected either 'CONT' or 'HOLD', the value returned is: " + DUTTriggerMode));
                }
                // Index 8 is the ninth field; a non-numeric value throws a FormatException, which
                // is caught as EXCEPTION.
                int traceNumberToMeasureData = Convert.ToInt32(stimulusParameters[8].Trim());
                ProgressBar += 3;

                string testDescription = testSpecParametersRow["TestDescription"].ToString();
                string measurementDescription = testSpecParametersRow["MeasurementDescription"].ToString();

                // Defaults to phase in degrees and switches to magnitude in dB only when the
                // Measurement field contains "MAG" in any case.
                string ampPhase = "Phase";
                string units = "(deg)";
                if (testSpecParametersRow["Measurement"].ToString().ToUpper().Contains("MAG"))
                {
                    ampPhase = "Mag";
                    units = "(dB)";
                }

                // download test point limit data 
                DataTable testPoints = new DataTable();
                // Both a failed read and an empty table are reported and then thrown, ending in
                // the EXCEPTION result.
                if (adapter.GetTestPoints(ref testPoints, testID) == false)
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw (new System.NullReferenceException("Failed to connect to Database and retrieve datapoint table."));
                }
                if (testPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw (new System.NullReferenceException("No tests points available for test in database."));
                }

                ReportActivity("Setting Active trace to " + traceNumberToMeasureData + "...");
                vna.SetActiveTrace(1, traceNumberToMeasureData);      // set active trace
                // Waits 500 ms after changing the active trace before issuing further commands.
                Thread.Sleep(500);

                // set DUT to Hold if required
                if (DUTTriggerMode.ToUpper(locale) == "HOLD")
                {
                    ReportActivity("Setting DUT to Hold mode...");
                    vna.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                    ReportActivity("Triggering Sweep..");
                    // In HOLD mode one sweep is triggered after holding, so the data read below
                    // comes from a single completed sweep.
                    vna.TriggerSweep();
                    Thread.Sleep(500);
                }
                else
                {
                    ReportActivity("Skip setting of sweep mode let DUT sweep continuously without interruption...");
                }
                ProgressBar += 5;


                ReportActivity("Retrieving trace data ...");

                String retFormatUnits = "";
                // The returned array is indexed in step with the kept test-point rows, so its
                // order must match the database row order.
                double[] mag = vna.GetTraceData(1, noOfPoints, ref retFormatUnits);

                System.Collections.Generic.List<double> freq = new System.Collections.Generic.List<double>();
                System.Collections.Generic.List<double> higherLimit = new System.Collections.Generic.List<double>();
                System.Collections.Generic.List<double> lowerLimit = new System.Collections.Generic.List<double>();

                ReturnCode result = ReturnCode.Success;

                ReturnCode mechanicalStabilityTestResult = ReturnCode.Success;

                int noOfFailPoints = 0; // default the number of fail points
                // Counts kept points; it indexes freq, the limit lists and mag together.
                int inc = 0;

                // declare vars for identifying worst case point
                double worstCaseMag = 0;
                double worstCaseFreq = 0;
                double worstCaseLimLower = 0;
                double worstCaseLimUpper = 0;

                // declare vars for the current point
                double minMag = double.MinValue;
                double minFreq = double.MinValue;

                // loop through datapoints
                foreach (System.Data.DataRow dr in testPoints.Rows)
                {
                    Decimal frequency = new decimal();
                    frequency = GetFrequencyInHertz(ref frequency, dr, "Parameter1");
                    // Rows above maxFreq are skipped without advancing inc, so the next kept row
                    // still pairs with the next trace value.
                    if (frequency <= maxFreq)
                    {
                        // Converts Hz to MHz, e.g. 1,500,000,000 Hz gives 1500, then rounds to 6
                        // decimals.
                        freq.Add((double)(frequency / 1000000));
                        freq[inc] = Math.Round(freq[inc], 6);  // removed untidy floating point position
                        minFreq = freq[inc];

                        // round to 2 decimals
                        mag[inc] = Math.Round(mag[inc], 2);
                        minMag = mag[inc];
                        higherLimit.Add(Convert.ToDouble(dr["TestPointTestSpecUpperLimit"]));
                        lowerLimit.Add(Convert.ToDouble(dr["TestPointTestSpecLowerLimit"]));
                        // The pass/fail decision comes from EvaluateTestPointResult using the
                        // row's TestPointID. The double cast requires the column to hold a boxed
                        // int, otherwise it throws InvalidCastException.
                        result = EvaluateTestPointResult(mag[inc], (long)(int)dr["TestPointID"]);
                        if (result == ReturnCode.ERROR_FAIL)
                        {
                            noOfFailPoints++;
                        }
                        // Keeps the largest absolute value. For example, -0.8 then 0.5 leaves -0.8
                        // because 0.5 is not greater than 0.8, and ties keep the earlier point.
                        if (Math.Abs(mag[inc]) > Math.Abs(worstCaseMag))
                        {
                            worstCaseMag = minMag;
                            worstCaseFreq = minFreq;
                            worstCaseLimLower = lowerLimit[inc];
                            worstCaseLimUpper = higherLimit[inc];
                        }
                        // The messages only explain failures the evaluator already counted. A
                        // value equal to a limit is reported on that side.
                        if (result == ReturnCode.ERROR_FAIL && (minMag >= higherLimit[inc]))
                        {
                            ReportError(minFreq + " MHz data point is out of tolerance on upper limit, upper test limit is: " + higherLimit[inc] + " " + units + ", test result is: " + minMag + " " + units);
                        }
                        if (result == ReturnCode.ERROR_FAIL && (minMag <= lowerLimit[inc]))
                        {
                            ReportError(minFreq + " MHz data point is out of tolerance on lower limit, lower test limit is: " + lowerLimit[inc] + " " + units + ", test result is: " + minMag + " " + units);
                        }
                        inc++;
                    }

                    // Stops once noOfPoints values are used. For example, with 3 points, inc
                    // reaches 3 after the third kept row and 3 > 2 breaks the loop.
                    if (inc > noOfPoints - 1)
                    {
                        break;
                    }

                }
                // Releases the hold set earlier so the analyzer sweeps continuously again.
                if (DUTTriggerMode == "HOLD")
                {
                    ReportActivity("Setting DUT to continuous sweep...");
                    vna.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.CONT);
                }
                else
                {
                    ReportActivity("Skip setting of sweep mode let DUT sweep continuously without interruption...");
                }

                ReportData(testDescription + " (" + measurementDescription + ")", freq.ToArray(), mag, higherLimit.ToArray(), lowerLimit.ToArray(), "", "");

                ReportActivity("Storing Trace data to measurement file...");
                // Writes four columns: frequency in MHz, the measured value labelled with its
                // units, the upper limit and the lower limit.
                SaveTraceToText(this.measurementFileName, "Frequency (MHz)", freq.ToArray(),
                    ampPhase + units, mag,
                    "Upper Limit", higherLimit.ToArray(),
                    "Lower Limit", lowerLimit.ToArray());

                // decide final results
                if (noOfFailPoints < 1 && operatorConfirmed != false)
                {
                    mechanicalStabilityTestResult = ReturnCode.Success;
                }
                else
                {
                    mechanicalStabilityTestResult = ReturnCode.ERROR_FAIL;
                }

                ReportActivity("-------------");
                ReportActivity("Result for measurement " + sParameter + " " + ampPhase);
                ReportActivity("Worst case result = " + worstCaseMag + " " + units + ", at " + worstCaseFreq + " MHz, Limit Lower = " + worstCaseLimLower + " " + units + ", Limit Upper = " + worstCaseLimUpper + " " + units);
                if (noOfFailPoints > 0)
                {
                    ReportActivity("Total number of frequency points which are out of tolerance = " + noOfFailPoints);
                }

                ReportActivity("-------------");
                ProgressBar = 95;
                DataTable specTable = null;

                // Stores the worst-case value and frequency as numbers and as text, e.g. "-0.8 dB"
                // and "1500 MHz", along with the measurement file name.
                SaveResultsIntoDatabase(Convert.ToBoolean(mechanicalStabilityTestResult), worstCaseMag, worstCaseMag + " " + units, worstCaseFreq, (worstCaseFreq) + " MHz", this.measurementFileName, ref specTable, false);
                returnResults = mechanicalStabilityTestResult;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // On abort or error the analyzer is still returned to continuous sweep before the
                // code is set.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                returnResults = ReturnCode.ABORT;           //abort
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                this.ReportError(ex.Message);
                returnResults = ReturnCode.EXCEPTION;       //exception
            }
            finally
            {
                // Progress always ends at 100, whatever path was taken.
                ProgressBar = 100;
            }
            return (int)returnResults;   // this maps to the expected error code returned
        }

        /// <summary>
        /// Has no measurement steps; it reports success unless an exception occurs and always
        /// leaves the analyzer in continuous sweep.
        /// </summary>
        public int MechanicalStabilityComplexLimits_Terminate(int iteration, ref System.Collections.Generic.List<Object> args)
        {
            ReturnCode returnResults = ReturnCode.ABORT;
            Rendalor_MS46000x vna = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;

                returnResults = ReturnCode.Success;   /* not error i.e. pass */
            }
            catch (System.Threading.ThreadAbortException)
            {
                returnResults = ReturnCode.ABORT;           /* abort */
            }
            catch (Exception ex)
            {
                this.ReportError(ex.Message);
                returnResults = ReturnCode.EXCEPTION;       /* exception */
            }
            finally
            {
                // Runs on every path, so the continuous-sweep restore happens even after an abort
                // or exception, and progress resets to 0.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna, 1);
                ProgressBar = 0;
            }
            return (int)returnResults;   // this maps to the expected error code returned
        }

        /// <summary>
        /// Drift Many Fixed points in Complex limits
        /// Many-Fixed (Drift) test for type "DUTPostCal" and category "Drift Stability".
        /// This test uses a DUT and allows the use of more than 1 frequency point.
        /// Limits are defined in the database "DataPoints" table and apply to each curve.
        /// If any trace exceeds the defined limit then this is a failure. No measurement data is replaced.
        /// </summary>
        /// <returns> The test result.</returns>
        public int DriftComplexLimits()
        {
            object thisTest = this;
            return MultipleMeasurements(
                ref thisTest,
                MethodBase.GetCurrentMethod().Name);
        }

    }
}
