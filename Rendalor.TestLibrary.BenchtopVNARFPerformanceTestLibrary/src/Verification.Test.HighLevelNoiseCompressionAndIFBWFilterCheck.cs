/*
 * Runs three bench vector network analyzer checks: high-level noise, gain compression and an
 * IF-bandwidth setup. The compression and IF-bandwidth checks start from a public entry point that
 * passes this object and its own method name to MultipleMeasurements. Compression_Initialize opens
 * and configures the device and appends it, plus a spec frequency table, to args.
 * Compression_Iterate reads both back by position, and the _Terminate handlers return the analyzer
 * to continuous sweep and close the session. The noise helpers take repeated magnitude and phase
 * traces, can remove a moving average along each trace, and reduce each frequency point to a
 * spread across sweeps.
 */
using System;
using System.Collections.Generic;

using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Threading;
using System.Reflection;
using Microsoft.VisualBasic;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.Instrument.SignalGenerator;
using Rendalor.DatabaseLibrary;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNARFPerformanceTestLibrary
{
    public partial class Verification : Common
    {
        #region High_Level_Noise
        /// <summary>
        /// Only the progress update sits in the try, so the result is PASS unless that throws. The
        /// cleanup call sits in finally, so it runs on every path, including a thread abort.
        /// </summary>
        public int HighLevelNoise_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.FAILTerminate;
            // The cast sits outside the try. An args list with no device object at index 0 throws
            // out of the method instead of being reported as EXCEPTION.
            Rendalor_MS46000x device = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;

                //Close VNA Session
                rc = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // An abort is mapped to FAILTerminate without an error report, unlike the general
                // catch below.
                rc = GenericTestClass.ReturnCode.FAILTerminate;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
            }
            return ((int)rc);
        }
        /// <summary>
        /// Takes sweepCount traces of sweepPoints each and turns every dB magnitude into a linear
        /// ratio. For each point it finds the mean over sweeps, sums the squared deviations from
        /// that mean and divides by sweepCount, giving a population standard deviation sigma.
        /// Magnitude is returned as 20*log10(1 + sigma) in dB; phase is returned as sigma in the
        /// trace's phase units.
        /// </summary>
        private void ComputeTrueRMSMagnitudePhaseFromTraceRSS(Rendalor_MS46000x device,
            int sweepCount, int sweepPoints, string sweepControl,
            int waitBetweenDataAcq,
            out double[] hlnMagRMS, out double[] hlnPhaseRMS)
        {
            double[] mag, phase;
            
            // Both matrices are indexed [point, sweep]; the sweep loop below counts from 1, so
            // every access uses column i-1.
            double[,] magRaw = new double[sweepPoints, sweepCount];
            double[,] phaseRaw = new double[sweepPoints, sweepCount];

            //Fill in Mag and Phase 2D Matrices
            mag = null;
            phase = null;
            // mag and phase are replaced on each pass. phase is filled through the ref argument of
            // the device call, and both must hold at least sweepPoints values.
            for (int i = 1; i <= sweepCount; i++)
            {
                string flag = "";

                // This is integer division. With sweepCount 8 each pass adds 6 (48 in total),
                // above 50 sweeps each pass adds 0, and a sweepCount of 0 throws
                // DivideByZeroException here.
                ProgressBar += 50 / sweepCount;
                ReportActivity("Acquiring  magnitude and phase data using " + sweepControl + " sweep trigger, sample count = " + i + " of " + sweepCount + "...");
                
                // Only the exact string "WFS" triggers a sweep; any other value reads the trace as
                // it stands on the instrument.
                if (sweepControl == "WFS") device.TriggerSweep();

                // The wait is in seconds, and a value of 1 gives no wait because the test is
                // strictly greater than 1; 3 sleeps 3000 ms.
                if (waitBetweenDataAcq > 1) Thread.Sleep(waitBetweenDataAcq * 1000);
                
                mag = device.GetTraceDataPairDualDisplayType(1, sweepPoints, ref flag, ref phase);

                for (int j = 0; j < sweepPoints; j++)
                {
                    // This converts dB to a linear voltage ratio, so -6 dB becomes 10^(-0.3),
                    // about 0.501.
                    magRaw[j,i-1] = Math.Pow(10,mag[j] / 20);
                    phaseRaw[j,i-1] = phase[j];
                }
            }

            // These lists hold the plain arithmetic mean of each point across sweeps; the next
            // stage measures deviations from it.
            List<double> magRMSsumList = new List<double>();
            List<double> phaseRMSsumList = new List<double>();
            for (int j = 0; j < sweepPoints; j++)
            {
                double magRMSsum = 0;
                double phaseRMSsum = 0;
                for (int i = 1; i <= sweepCount; i++)
                {
                    magRMSsum = magRMSsum + magRaw[j,i-1];
                    phaseRMSsum = phaseRMSsum + phaseRaw[j, i - 1];
                }
                magRMSsumList.Add(magRMSsum / (double)sweepCount);
                phaseRMSsumList.Add(phaseRMSsum / (double)sweepCount);
            }
   
            // Each entry is the sum of squared deviations of one point's sweeps from that point's
            // mean.
            List<double> magRSSList = new List<double>();
            List<double> phaseRSSList = new List<double>();
            for (int j = 0; j < sweepPoints; j++)
            {
                double magRSSsum = 0;
                double phaseRSSsum = 0;
                for (int i = 1; i <= sweepCount; i++)
                {
                    magRSSsum = magRSSsum + Math.Pow(magRaw[j, i - 1] - magRMSsumList[j], 2);
                    phaseRSSsum = phaseRSSsum + Math.Pow(phaseRaw[j, i - 1] - phaseRMSsumList[j], 2);
                }
                magRSSList.Add(magRSSsum);
                phaseRSSList.Add(phaseRSSsum);
            }

            List<double> hlnMagList = new List<double>();
            List<double> hlnPhaseList = new List<double>();
            for (int i = 0; i < sweepPoints; i++)
            {
                // Worked example: linear samples 0.99 and 1.01 give mean 1.00 and sum of squares
                // 0.0002. Dividing by 2 gives 0.0001, so sigma is 0.01 and the result is
                // 20*log10(1.01), about 0.086 dB. Phases 10 and 12 give a phase result of 1.
                hlnMagList.Add(20 * Math.Log10(1 + Math.Sqrt((double)magRSSList[i] / (double)sweepCount)));
                hlnPhaseList.Add(Math.Sqrt((double)phaseRSSList[i] / (double)sweepCount));
            }

            hlnMagRMS = hlnMagList.ToArray();
            hlnPhaseRMS = hlnPhaseList.ToArray();

        }
        #endregion High_Level_Noise

        #region Moving_Average_HLN_Test
        /// <summary>
        /// Acquires the same data as the method above. Before the statistics, it subtracts from
        /// each trace its own moving average along the point axis, so only the deviation from the
        /// local average is measured. When cutOffIndex is above 0, the trace is split at that point
        /// and each part is averaged on its own, so no window spans the split. cutOffIndex must lie
        /// between 0 and sweepPoints, or the arrays below cannot be allocated.
        /// </summary>
        private void ComputeTrueRMSMagnitudePhaseFromTraceRSSMovAverage(Rendalor_MS46000x device,
            int sweepCount, int sweepPoints, int frameLength, string sweepControl,
            int waitBetweenDataAcq,
            int cutOffIndex,
            out double[] hlnMagRMS, out double[] hlnPhaseRMS)
        {
            double[] mag, phase;

            double[,] magRaw = new double[sweepPoints, sweepCount];
            double[,] phaseRaw = new double[sweepPoints, sweepCount];

            // variables to hold the data before and after the cut-off index on a per trace basis
            //
            double[,] magRawPre = new double[cutOffIndex, sweepCount];
            // Pre rows hold points below cutOffIndex; Post rows hold the rest, shifted so that
            // point cutOffIndex becomes row 0. With cutOffIndex 0, Pre has no rows and neither
            // part is filled.
            double[,] phaseRawPre = new double[cutOffIndex, sweepCount];
            double[,] magRawPost = new double[sweepPoints - cutOffIndex, sweepCount];
            double[,] phaseRawPost = new double[sweepPoints - cutOffIndex, sweepCount];

            double[,] mvAvgMagSet, mvAvgPhaseSet;
            double[,] mvAvgMagSetPre, mvAvgPhaseSetPre, mvAvgMagSetPost, mvAvgPhaseSetPost;
            //create a 2-D matrix for tallying the magnitude and phase values after subtracting the moving average
            // the sweepPointsCount and sweepCount dimensions will match the magnitude and phase raw measurements.  
            //Instead of using the raw magnitude and phase dataset, it will be replaced with the data after subtracting their respective moving averages
            //
            double[,] magComputed = new double[sweepPoints, sweepCount];
            double[,] phaseComputed = new double[sweepPoints, sweepCount];

            //Fill in Mag and Phase 2D Matrices
            mag = null;
            phase = null;
            
            for (int i = 1; i <= sweepCount; i++)
            {
                string flag = "";

                ProgressBar += 50 / sweepCount;
                ReportActivity("Acquiring  magnitude and phase data using " + sweepControl + " sweep trigger, sample count = " + i + " of " + sweepCount + "...");

                if (sweepControl == "WFS") device.TriggerSweep();

                if (waitBetweenDataAcq > 1) Thread.Sleep(waitBetweenDataAcq * 1000);

                mag = device.GetTraceDataPairDualDisplayType(1, sweepPoints, ref flag, ref phase);

                for (int j = 0; j < sweepPoints; j++)
                {
                    magRaw[j, i - 1] = Math.Pow(10, mag[j] / 20);
                    phaseRaw[j, i - 1] = phase[j];
                    // Example: with 201 points and cutOffIndex 100, points 0 to 99 go to Pre rows
                    // 0 to 99, and points 100 to 200 go to Post rows 0 to 100.
                    if (cutOffIndex > 0)
                    {
                        if (j < cutOffIndex)
                        {
                            magRawPre[j, i-1] = Math.Pow(10, mag[j] / 20);
                            phaseRawPre[j, i - 1] = phase[j];
                        }
                        else
                        {
                            magRawPost[j - cutOffIndex, i - 1] = Math.Pow(10, mag[j] / 20);
                            phaseRawPost[j - cutOffIndex, i - 1] = phase[j];
                        }
                    }
                }
            }
 

            // Compute the moving average for the magnitude and phase measurements
            //
            mvAvgMagSet = this.ComputeMovingAverage(frameLength, sweepPoints, sweepCount, magRaw);
            // ComputeMovingAverage returns null when the frame is too large for its input. The
            // indexing below then throws NullReferenceException, which the caller receives.
            mvAvgPhaseSet = this.ComputeMovingAverage(frameLength, sweepPoints, sweepCount, phaseRaw);


            //
            // apply separate moving averages to the data before and after the cut-off index
            //
            if (cutOffIndex > 0)
            {
                // Each part is checked against its own element count. A frameLength accepted for
                // the whole trace can still give null for a short part, and the copy loop below
                // then throws.
                mvAvgMagSetPre = this.ComputeMovingAverage(frameLength, cutOffIndex, sweepCount, magRawPre);
                mvAvgPhaseSetPre = this.ComputeMovingAverage(frameLength, cutOffIndex, sweepCount, phaseRawPre);
                mvAvgMagSetPost = this.ComputeMovingAverage(frameLength, sweepPoints - cutOffIndex, sweepCount, magRawPost);
                mvAvgPhaseSetPost = this.ComputeMovingAverage(frameLength, sweepPoints - cutOffIndex, sweepCount, phaseRawPost);

                // The whole-trace averages computed above are overwritten point by point with the
                // averages of each part.
                for (int i = 1; i <= sweepCount; i++)
                {
                    for (int j = 0; j < sweepPoints; j++)
                    {
                        //magnitude
                        if (j < cutOffIndex) mvAvgMagSet[j, i-1] = mvAvgMagSetPre[j, i-1];
                        else mvAvgMagSet[j, i-1] = mvAvgMagSetPost[j - cutOffIndex , i-1];
                        //phase
                        if (j < cutOffIndex) mvAvgPhaseSet[j, i-1] = mvAvgPhaseSetPre[j, i-1];
                        else mvAvgPhaseSet[j, i-1] = mvAvgPhaseSetPost[j - cutOffIndex, i-1];
                    }
                }

            }

            // compute the difference set
            // measurements - moving average of measurments
            // repeat this operation to create the magnitude and phase dataset
            //
            for (int j = 0; j < sweepPoints; j++)
            {
                // Each residual is the raw sample minus its local average; the statistics below
                // use these residuals in place of raw data.
                for (int i = 1; i <= sweepCount; i++)
                {
                    magComputed[j, i-1] = magRaw[j, i-1] - mvAvgMagSet[j, i-1];
                    phaseComputed[j, i-1] = phaseRaw[j, i-1] - mvAvgPhaseSet[j, i-1];
                }
            }

            //proceed with the RMS/RSS computations
            //
            List<double> magRMSsumList = new List<double>();
            // From here the mean, squared-deviation and sigma steps match the plain method,
            // applied to the residuals.
            List<double> phaseRMSsumList = new List<double>();
            for (int j = 0; j < sweepPoints; j++)
            {
                double magRMSsum = 0;
                double phaseRMSsum = 0;
                for (int i = 1; i <= sweepCount; i++)
                {
                    magRMSsum = magRMSsum + magComputed[j, i - 1];
                    phaseRMSsum = phaseRMSsum + phaseComputed[j, i - 1];
                }
                magRMSsumList.Add(magRMSsum / (double)sweepCount);
                phaseRMSsumList.Add(phaseRMSsum / (double)sweepCount);
            }

            List<double> magRSSList = new List<double>();
            List<double> phaseRSSList = new List<double>();
            for (int j = 0; j < sweepPoints; j++)
            {
                double magRSSsum = 0;
                double phaseRSSsum = 0;
                for (int i = 1; i <= sweepCount; i++)
                {
                    magRSSsum = magRSSsum + Math.Pow(magComputed[j, i - 1] - magRMSsumList[j], 2);
                    phaseRSSsum = phaseRSSsum + Math.Pow(phaseComputed[j, i - 1] - phaseRMSsumList[j], 2);
                }
                magRSSList.Add(magRSSsum);
                phaseRSSList.Add(phaseRSSsum);
            }

            List<double> hlnMagList = new List<double>();
            List<double> hlnPhaseList = new List<double>();
            for (int i = 0; i < sweepPoints; i++)
            {
                hlnMagList.Add(20 * Math.Log10(1 + Math.Sqrt((double)magRSSList[i] / (double)sweepCount)));
                hlnPhaseList.Add(Math.Sqrt((double)phaseRSSList[i] / (double)sweepCount));
            }

            hlnMagRMS = hlnMagList.ToArray();
            hlnPhaseRMS = hlnPhaseList.ToArray();

        }
        /// <summary>
        /// Builds a moving average along the point axis for each sweep column, in three regions: a
        /// growing window at the start, a fixed window of frameSize in the middle and a shrinking
        /// window at the end. The guard uses inputData.Length, the total element count across both
        /// dimensions. With 201 points and 10 sweeps, any frameSize below 502 passes.
        /// </summary>
        double[,] ComputeMovingAverage(int frameSize, int sweepPointsCount, int sweepCount, double[,] inputData)
        {          

            double[,] output = new double[sweepPointsCount, sweepCount];
            int k, m;
            int s;
            double tempSum;

            if (frameSize >= (int)(inputData.Length / 4))
            {
                //error frame size needs to be less than 1/4 of available sweep datapoints
                return null;
            }

            else
            {
                 
                // offset is frameSize/2 rounded up: frame 5 gives 3 and frame 4 gives 2.
                int offset = Convert.ToInt32(frameSize / 2);
                if ((frameSize % 2) > 0) offset++;

                for (s = 0; s < sweepCount; s++)
                {
                    //Handle the first section of the trace
                    for (k = 0; k < offset; k++)
                    {
                        // Start region: point k averages points 0 to offset+k-1. With frame 5
                        // (offset 3), k=0 averages points 0 to 2, k=1 averages 0 to 3 and k=2
                        // averages 0 to 4.
                        m = 0;
                        tempSum = 0;
                        int n = 0;
                        while (m < offset + k)
                        {
                            // from the beginning  x1p = sum(x(1:k+m))/(k+m);
                            tempSum = tempSum + inputData[n, s];
                            ++m;
                            ++n;
                        }
                        // m equals offset+k here, the number of points summed.
                        output[k, s] = tempSum / m;
                    }
                    //
                    //compute the moving average from the second frame into the trace. x2p
                    for (k = offset; k < sweepPointsCount - offset; k++)
                    {
                        // Middle region: point k averages frameSize points starting at k-offset.
                        // With frame 5, k=3 uses points 0 to 4; with frame 4 (offset 2), k=2 uses
                        // points 0 to 3.
                        m = 0;
                        tempSum = 0;
                        int n = k;
                        while (m < frameSize)
                        {
                            tempSum = tempSum + inputData[n - offset, s];
                            ++m;
                            ++n;
                        }
                        output[k, s] = tempSum / m;
                    }
                    //
                    // compute the average for the last frame section x3p
                    for (k = sweepPointsCount - offset; k < sweepPointsCount; k++)
                    {
                        // End region: point k averages from k-offset through the last point. With
                        // 201 points and frame 5, k=198 averages points 195 to 200 (six values)
                        // and k=200 averages 197 to 200 (four values).
                        m = 0;
                        tempSum = 0;
                        int n = k - offset;
                        while (n < sweepPointsCount)
                        {
                            tempSum = tempSum + inputData[n, s];
                            ++m;
                            ++n;
                        }
                        output[k, s] = tempSum / m;
                    }
                }
 
            }



            return output;
        }
        #endregion Moving_Average_HLN_Test

        #region Compression_Test
        /// <summary>
        /// GetCurrentMethod().Name yields "Compression", the prefix shared by the _Initialize,
        /// _Iterate and _Terminate methods below, so renaming this method changes the name
        /// MultipleMeasurements receives.
        /// </summary>
        public int Compression()
        {
            object MyMethodBase = this;
            return MultipleMeasurements(ref MyMethodBase, MethodBase.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Reads the spec row and takes four comma-separated Stimulas fields: index 0 for the
        /// frequency-list point count, 4 for IF bandwidth, and 7 and 8 for preset and port
        /// condition. It then prompts the operator, opens and presets the device and loads a
        /// discrete frequency list. On success, args gets the device at position 0 and the
        /// frequency table at position 1, which is the order Compression_Iterate reads them in.
        /// </summary>
        public int Compression_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.FAILTerminate;
            Rendalor_MS46000x device = null;

            try
            {
                ProgressBar = 1;

                System.Data.DataRow dr = GetSpecsRow(
                "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                // A missing row throws into the general catch below and is reported as EXCEPTION.
                if (dr == null) throw new NullReferenceException("Failed to get test specifications from Database");

                String SParameter = dr["SParameter"].ToString();
                // A limit of -1 keeps every field. A Stimulas value with fewer than nine fields
                // makes a later index throw, which is reported as EXCEPTION.
                String[] Stimulus = Strings.Split(dr["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                int powSweepPoints = Convert.ToInt32(Stimulus[0].Trim());
                long ifbw = Convert.ToInt64(Stimulus[4].Trim());
                
                //Test-instructions setup
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    // Cancel is handled as an error through the general catch. The device has not
                    // been created yet at this point.
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }

                // Creating the device object instance
                device = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                device.OpenSession(10000, false, true, true);
                
                ProgressBar += 5;                
                uint UFLPreset = Convert.ToUInt32(Stimulus[7]);
                uint UFLPortCondition = Convert.ToUInt32(Stimulus[8]);
                PerformPresetWithCond(device, UFLPreset, UFLPortCondition);
                
                ProgressBar += 20;                
                SetDUTSngTraceLayoutFormatSParamResponse(device, SParameter, Rendalor_MS46000x.DisplayType.Real, "Log-Mag");

                SetDUTIFBW(device, ifbw);

                System.Data.DataTable tcTable = new System.Data.DataTable();
                GetSpecDataTable(adapter, ref tcTable);
                // The list comes from the "Parameter1" column of tcTable. Compression_Iterate
                // later requires the table's row count to equal the trace's point count.
                SetDUTDiscreteFrequencyList(device, dr, tcTable, 1, powSweepPoints, "Parameter1");
                
                ProgressBar += 60;                
                args.Add(device);
                args.Add(tcTable);
                rc = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // On failure the device was never added to args, so its session is closed here.
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                rc = GenericTestClass.ReturnCode.FAILTerminate;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // finally resets progress to 0 on every path, including success.
                ProgressBar = 0;
            }
            return ((int)rc);
        }
        /// <summary>
        /// Measures gain compression as a ratio to a reference trace. One held sweep at the initial
        /// power is stored to memory, and the display is switched to data divided by memory. The
        /// power is raised and a second sweep shows the change at each frequency in dB. Every point
        /// is checked against the row's limits, and the reading with the largest magnitude is saved
        /// with its frequency. It uses Stimulas indices 1, 2, 3, 5 and 6.
        /// </summary>
        public int Compression_Iterate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.FAILTerminate;
            Rendalor_MS46000x device = (Rendalor_MS46000x)args[0];
            System.Data.DataTable tcTable = (System.Data.DataTable)args[1];

            try
            {
                ProgressBar = 1;
                System.Data.DataRow dr = GetSpecsRow(
                "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (dr == null) throw new NullReferenceException("Failed to get test specifications from Database");

                String[] Stimulus = Strings.Split(dr["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                String TestDescription = dr["TestDescription"].ToString();
                String MeasurementDescription = dr["MeasurementDescription"].ToString();
                String SParameter = dr["SParameter"].ToString();

                Double UpperLimit = Convert.ToDouble(dr["UpperLimit"]);
                Double LowerLimit = Convert.ToDouble(dr["LowerLimit"]);
                float SweepRef = Convert.ToSingle(Stimulus[1].Trim());
                float ScaleRes = Convert.ToSingle(Stimulus[2].Trim());
                int sweepPoints = Convert.ToInt32(Stimulus[3].Trim());
                float powSetInit = Convert.ToSingle(Stimulus[5].Trim());
                float powSetComp = Convert.ToSingle(Stimulus[6].Trim());

                // The port is the last character of SParameter, so "S21" and "21" both give 1; a
                // non-digit there throws FormatException.
                int portIndex = Convert.ToInt32(SParameter.Substring(SParameter.Length - 1, 1));

                // Both start and stop units must contain "MHZ", compared in upper case; otherwise
                // the test throws before touching the device.
                if (!(dr["StartFreqUnits"].ToString().ToUpper().Contains("MHZ")) || !(dr["StopFreqUnits"].ToString().ToUpper().Contains("MHZ")))
                {
                    throw new System.ArgumentException("Error frequency units need to be in 'MHz'..." + Environment.NewLine + "The reported start frequency units are: " +
                        dr["StartFreqUnits"].ToString() + Environment.NewLine + "The reported stop frequency units are: " + dr["StopFreqUnits"].ToString());
                }

                // A bare "21" becomes "S21". Enum.Parse is case-sensitive here and throws
                // ArgumentException for a name that is not a member.
                if (!SParameter.Contains("S")) SParameter = "S" + SParameter;

                ReportActivity("Setting S-Parameter type to " + SParameter + "...");
                device.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)
            Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), SParameter));

                ReportActivity("Setting source " + portIndex + " power initial set level at " + powSetInit);
                device.SetPowerLevelFSEGM(portIndex, powSetInit);

                long numOfSweepPoints = device.GetSweepPoint(1);

                ProgressBar += 20;
                // The wait is 4 ms per sweep point, so 201 points wait 804 ms before the sweep is
                // held.
                System.Threading.Thread.Sleep((int)numOfSweepPoints * 4);

                // Hold followed by a single trigger makes the stored reference come from one
                // sweep. Storing the trace, then setting division and data/memory display, must
                // all happen before the power change, so that the next sweep is shown as a ratio.
                device.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Hold);
                device.TriggerSweep();

                ProgressBar = 50;
                ReportActivity("Storing current trace for initial power set level = " + powSetInit + "dB  to memory...");
                device.StoreTraceToMemory(1);

                ReportActivity("Setting trace Math operation to division...");
                device.SetTraceMemoryMathOperation(1, Rendalor_MS46000x.MathOperation.DIV);

                ReportActivity("Displaying new normalized trace (current trace / memory trace)");
                device.SetTraceMemoryDisplayOperation(1, Rendalor_MS46000x.TraceMemDisplayOp.DMM);

                SetDUTRefPosRefLevYScaleRes(device, sweepPoints, ScaleRes, SweepRef);

                ReportActivity("Setting source " + portIndex + " power secondary set level at " + powSetComp);
                device.SetPowerLevelFSEGM(portIndex, powSetComp);

                // The analyzer is still in hold, so this single sweep at the compression power is
                // the one read back below.
                device.TriggerSweep();


                ProgressBar = 70;
                ReportActivity("Acquire compression data for parameter " + SParameter + " at second power set level = " + powSetComp + "....");
                
                double[] frequencies;
                double[] magnitude;
                GetFormattedSweepFrequencyValuesAndSingleDataOnActiveTrace(device, 1, (int)numOfSweepPoints, out frequencies, out  magnitude);

                ProgressBar = 85;
                // A count mismatch throws into the general catch and is reported as EXCEPTION.
                if(tcTable.Rows.Count != frequencies.Length) throw new System.OperationCanceledException
                        (  "Number of frequency points in table from database and DUT sweep points do not match."
                         + Environment.NewLine + "DUT sweep points = " + frequencies.Length + ", data table points = " + tcTable.Rows.Count);


                double compressionLevel = 0;
                double compressionFreq = 0;
                double[] frequenciesHz = new double[numOfSweepPoints];
                double[] upperLimitArray = new double[numOfSweepPoints];
                double[] lowerLimitArray = new double[numOfSweepPoints];

                //set the error counts and any associated frequency and level readings

                int i = 0;//indexer
                compressionLevel = 0;
                compressionFreq = 0;
                rc = GenericTestClass.ReturnCode.PASS;
                // Table row i is paired with trace point i, so the table order must match the
                // sweep order.
                foreach( System.Data.DataRow row in tcTable.Rows)
                {
                    decimal usf = new Decimal(0);
                    decimal freq = GetFrequencyInHertz(ref usf, row, "Parameter1");
                    // Both sides are rounded to whole hertz before comparing, so 1000000000.4 and
                    // 1000000000 match.
                    if (Convert.ToInt64(freq) != Convert.ToInt64(frequencies[i])) throw new System.Exception("Error processing pass/fail. Test point frequency does not match DUT trace data point frequency.");
                    // Decimal division gives MHz: 1500000000 Hz becomes 1500.
                    frequenciesHz[i] = Convert.ToDouble(freq / 1000000); //coverting the frequency data point collected from the database into MHz
                    // round it off to three decimal places in dB 
                    magnitude[i] = Math.Round(magnitude[i], 3);
                    double magnitudeDB = magnitude[i];
                    upperLimitArray[i] = UpperLimit;
                    lowerLimitArray[i] = LowerLimit;

                    // Keeps the signed reading with the largest absolute value, so -0.2, 0.5 and
                    // -1.1 give -1.1. A tie keeps the first point. If every reading is 0, both
                    // summary values stay 0.
                    if (Math.Abs(magnitudeDB) > Math.Abs(compressionLevel))
                    {
                        compressionLevel = magnitudeDB;
                        compressionFreq = frequenciesHz[i];
                    }

                    // rc was set to PASS before the loop and only moves to FAIL. Every
                    // out-of-limit point is reported, not only the first.
                    if (magnitudeDB > upperLimitArray[i])
                    {
                        rc = GenericTestClass.ReturnCode.FAIL;
                        ReportError(frequenciesHz[i] + " MHz data point is out of tolerance on upper limit, upper test limit is: "
                            + upperLimitArray[i] + " dB, test result is: " + magnitudeDB + " dB");
                    }
                    if (magnitudeDB < lowerLimitArray[i])
                    {
                        rc = GenericTestClass.ReturnCode.FAIL;
                        ReportError(frequenciesHz[i] + " MHz data point is out of tolerance on lower limit, lower test limit is: "
                            + lowerLimitArray[i] + " dB, test result is: " + magnitudeDB + " dB");
                    }
                    i++;
                }

                // magnitude now holds the values rounded to three decimals, which are also the
                // values written to file.
                ReportData((TestDescription + " (" + MeasurementDescription + ")"), frequenciesHz, magnitude, upperLimitArray, lowerLimitArray, "", "");

                //set the hold to CONTINUOUS to free the VNA from the hold condition
                device.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Continuous);
                // The analyzer is released from hold first, then given a short pause before the
                // scale change.
                System.Threading.Thread.Sleep(500);
                device.SetTracePerDivScale(5F);

 
                // The limit columns are passed as null, so only frequency and magnitude data are
                // given to SaveTraceToText.
                SaveTraceToText(measurementFileName, "Frequency (MHz)", frequenciesHz, "Magnitude (dB)", magnitude, "Upper Limit", null, "Lower Limit", null);
                
                ProgressBar = 95;
                DataTable jitterBugFix = null; 
                // The saved summary is the signed worst reading and its frequency, each also
                // passed as a string with its unit appended.
                SaveResultsIntoDatabase(Convert.ToBoolean(rc), compressionLevel, compressionLevel + " dB", compressionFreq, compressionFreq + " MHz", measurementFileName, ref jitterBugFix);

            }
            catch (ThreadAbortException)
            {
                // Both failure paths close the session here, while the device stays in args for
                // the terminate handler.
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                rc = GenericTestClass.ReturnCode.FAILTerminate;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // Progress is set to 100 on every path, including failures.
                ProgressBar = 100;
            }
            return ((int)rc);
        }
        /// <summary>
        /// Works like HighLevelNoise_Terminate: the device is cast from args[0] outside the try,
        /// and cleanup runs in finally.
        /// </summary>
        public int Compression_Terminate(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.FAILTerminate;
            Rendalor_MS46000x device = (Rendalor_MS46000x)args[0];

            try
            {
                ProgressBar = 98;

                //Close VNA Session

                rc = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.FAILTerminate;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
            }
            return ((int)rc);
        }
        #endregion Compression_Test

        #region IF_BW_Settting_Verification
        public int IFBWFilterCheck()
        {
            object MyMethodBase = this;
            // GetCurrentMethod().Name yields "IFBWFilterCheck", which is the name
            // MultipleMeasurements receives.
            return MultipleMeasurements(ref MyMethodBase, MethodBase.GetCurrentMethod().Name);
        }
        /// <summary>
        /// Uses a different Stimulas layout from compression: 0 for reference, 1 for scale, 2 for
        /// point count, and 8 and 9 for preset and port condition. It sets start and stop
        /// frequencies from the spec row instead of loading a frequency table. Only the device is
        /// appended to args, and the session timeout argument is 25000, against 10000 for
        /// compression.
        /// </summary>
        public int IFBWFilterCheck_Initialize(int iteration, ref List<object> args)
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.FAILTerminate;
            Rendalor_MS46000x device = null;

            try
            {
                ProgressBar = 1;

                System.Data.DataRow dr = GetSpecsRow(
                "StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

                if (dr == null) throw new NullReferenceException("Failed to get test specifications from Database");

                String SParameter = dr["SParameter"].ToString();
                String[] Stimulus = Strings.Split(dr["Stimulas"].ToString(), ",", -1, Microsoft.VisualBasic.CompareMethod.Binary);

                float SweepRef = Convert.ToSingle(Stimulus[0].Trim());                
                float ScaleRes = Convert.ToSingle(Stimulus[1].Trim());
                int sweepPoints = Convert.ToInt32(Stimulus[2].Trim());
                
                //Test-instructions setup
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    // Cancel reaches the general catch before the device exists and is reported as
                    // EXCEPTION.
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }

                // Creating the device object instance
                device = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                device.OpenSession(25000, false, true, true);

                ProgressBar += 5;
                uint UFLPreset = Convert.ToUInt32(Stimulus[8]);
                uint UFLPortCondition = Convert.ToUInt32(Stimulus[9]);
                PerformPresetWithCond(device, UFLPreset, UFLPortCondition);

                ProgressBar += 20;
                SetDUTSngTraceLayoutFormatSParamResponse(device, SParameter, Rendalor_MS46000x.DisplayType.Real, "Log-Mag");

                SetDUTRefPosRefLevYScaleRes(device, sweepPoints, ScaleRes, SweepRef);
                SetDUTStartStopFrequenciesDataPoints(device, dr, 1, 0);
                                
                args.Add(device);
                rc = GenericTestClass.ReturnCode.PASS;
            }
            catch (ThreadAbortException)
            {
                // The device is added to args only on success, so on failure its session is closed
                // here.
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                rc = GenericTestClass.ReturnCode.FAILTerminate;
            }
            catch (Exception ex)
            {
                ReturnVNAToContinuousSweepCloseDUTSession(ref device);
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                // As in Compression_Initialize, progress returns to 0 on every path.
                ProgressBar = 0;
            }
            return ((int)rc);
        }

        #endregion IF_BW_Settting_Verification
    }
}
