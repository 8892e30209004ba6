/*
 * Runs one factory-calibration verification on a vector network analyzer. Iterate reads the test
 * spec row and a per-point limit table, then programs a discrete frequency list on the instrument.
 * It takes one held sweep and checks each point against upper and lower limits, then reports the
 * result and saves it to a text file and the database. Terminate returns the instrument to
 * continuous sweep and closes the DUT session. Both methods use the instrument passed as the first
 * element of args and the class's ProgressBar. On success Iterate only turns hold off, so the
 * session is closed by Terminate.
 */
using System;
using CommonLib = Rendalor.TestLibrary.Common;
using System.Data;
using Microsoft.VisualBasic;
using Rendalor.Instrument.VectorNetworkAnalyzer;
namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{

    public partial class Verification : Common
    {



        public int VerifyVNAFactoryCal_Iterate(int iteration, ref System.Collections.Generic.List<object> args)
        {
            var retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.NoTestPerformed;
            // The cast sits outside the try, so an empty args list or an object of another type
            // throws to the caller instead of producing a return code.
            Rendalor_MS46000x ms46000x = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 1;
                DataRow testSpecsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if ((testSpecsRow == null))
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                string testName = testSpecsRow["TestDescription"].ToString();
                string measurement = testSpecsRow["MeasurementDescription"].ToString();
                // Stimulus is a comma-separated list: element 0 is read as the sweep count and
                // element 5 must parse as a number. With fewer than six fields, or a non-numeric
                // value, the code throws and the general catch below handles it.
                string[] stimulusArr = Microsoft.VisualBasic.Strings.Split(testSpecsRow["Stimulas"].ToString(), ",");
                int sweepsCount = System.Convert.ToInt32(stimulusArr[0].Trim());
                System.Convert.ToSingle(stimulusArr[5].Trim());
                // Cancelling the prompt throws, so the general catch reports the message, returns
                // the VNA to continuous sweep and yields UnspecifiedError.
                if (ShowTestPrompt(1U, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }
                var tableLimits = new DataTable();
                GetSpecDataTable(adapter, ref tableLimits);
                ProgressBar += 10;
                var testPointCount = 0;
                decimal testPointCountStartFrequency = 0;
                // Returns the stop frequency and fills the point count and start frequency through
                // the ref arguments. Both frequencies are divided by 1,000,000 below, e.g.
                // 6,000,000,000 becomes 6000.
                decimal testPointCountStopFrequency = GetTestPointsCountStartAndStopFrequency(ms46000x, tableLimits, ref testPointCount, ref testPointCountStartFrequency);              
                SetDUTDiscreteFrequencyListFilterLow(ms46000x, testSpecsRow, tableLimits, testPointCountStartFrequency / 1000000, testPointCountStopFrequency / 1000000, 1, testPointCount, "Parameter1");
                ReportActivity("Factory cal verification will be run at default ALC setting...");
                var points = ms46000x.GetSweepPoint(1);
                ProgressBar += 20;
                // Waits 2 ms per sweep point before the sweep is taken, e.g. 401 points gives 802
                // ms.
                System.Threading.Thread.Sleep((int)points * 2);
                ProgressBar = 50;
                // Single-sweep hold is set and given 200 ms before the trigger, and the trace is
                // read only after both steps.
                ms46000x.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.SingleSweep);
                System.Threading.Thread.Sleep(200);
                ms46000x.TriggerSweep();
                ProgressBar = 75;
                GetFormattedSweepFrequencyValuesAndSingleDataOnActiveTrace(ms46000x, 1, (int)points, out double[]  xVal, out double[]   yVal);
                ProgressBar = 85;
                ReportActivity("Check Pass fail on " + testName);
                double[] arrUpperLimits,arrLowerLimits;
                // The limit check runs on the raw frequency values and unrounded magnitudes. The
                // scaling loop comes after it, so moving that loop earlier would change the values
                // matched against the limit table.
                retVal = (CommonLib.GenericTestClass.ReturnCode)CheckPassFailUsingDataTableUpperLowerLimits(tableLimits, "Parameter1", "TestPointTestSpecUpperLimit", "TestPointTestSpecLowerLimit", "dB", xVal, yVal,out arrUpperLimits,out arrLowerLimits);
                // Assumes both arrays hold at least points entries. For the report and text file,
                // 2,500,000,000 becomes 2500 and -0.4567 becomes -0.46.
                for (int index = 0; index < points; index++)
                {
                    xVal[index] = xVal[index] / 1000000.0;
                    yVal[index] = Math.Round(yVal[index], 2);
                }
                ReportData(testName + " (" + measurement + ")", xVal, yVal, arrUpperLimits, arrLowerLimits, "", "");
                ProgressBar = 85;
                ms46000x.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Off);
                System.Threading.Thread.Sleep(500);
                ReportActivity("Storing Trace data to measurement file...");
                SaveTraceToText(measurementFileName, "Frequency (MHz)", xVal, "Magnitude (dB)", yVal, "Upper Limit", arrUpperLimits, "Lower Limit", arrLowerLimits);
                ProgressBar = 95;
                string errorDescription = "Fail";
                int errorCount = 0;
                // Convert.ToBoolean treats any nonzero return code as true, which gives Pass.
                // errorCount is then set to -1 whatever the result.
                if (Convert.ToBoolean(retVal))
                    errorDescription = "Pass";
                errorCount = -1;
                DataTable dtRaw = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(retVal), errorCount, errorDescription, 0, "", measurementFileName, ref dtRaw, false);
            }
            catch (System.Threading.ThreadAbortException)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref ms46000x, 1);
                retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.NoTestPerformed;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref ms46000x, 1);
                this.ReportError(ex.Message);
                retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.UnspecifiedError;
            }
            finally
            {
                // Runs on every path, including cancellation and errors.
                ProgressBar = 100;
            }
            return (int)retVal;
        }

        /// <summary>
        /// Reports TestPass unless an exception occurs. On every path it returns the VNA to
        /// continuous sweep, closes the DUT session and resets the progress bar to 0.
        /// </summary>
        public int VerifyVNAFactoryCal_Terminate(int iteration, ref System.Collections.Generic.List<object> args)
        {
            var retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.NoTestPerformed;
            Rendalor_MS46000x ms46000x = (Rendalor_MS46000x)args[0];
            try
            {
                ProgressBar = 98;
                retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.TestPass;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // Ignore
                retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.NoTestPerformed;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = (CommonLib.GenericTestClass.ReturnCode)CommonLib.GenericTestClass.ReturnCode.UnspecifiedError;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref ms46000x, 1);
                ProgressBar = 0;
            }
            return (int)retVal;
        }

        /// <summary>
        /// Splits on each tab character and keeps empty strings where tabs are adjacent.
        /// </summary>
        private static string[] SplitOnTab(string text)
        {
            return text.Split('\t');
        }
    }
}
