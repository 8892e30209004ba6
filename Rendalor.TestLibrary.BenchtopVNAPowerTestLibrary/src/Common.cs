/*
 * Power-meter helpers for benchtop VNA power tests, built on the shared test base class, which
 * receives the same test IDs, database adapter and pipe name. VerifyPowerSensor checks which
 * sensor model sits on a meter port and prompts the operator when it is not a listed model.
 * SetPmFrequency sets the sensor's calibration-factor frequency and retries on failure until the
 * operator cancels. FastPmMeasurement averages meter readings while filtering out isolated spikes.
 */
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.PowerMeter;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Microsoft.VisualBasic;
using System;
using System.Globalization;
using System.Threading;

namespace Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary
{
    /// <summary>
    /// Common implements shared functionality.
    /// </summary>
    internal class Common : Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.Common
    {
        private readonly long[] m_selectedTestID;
        private readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName;
        /// <summary>
        /// Invariant culture, available to derived classes for culture-independent number and text
        /// formatting.
        /// </summary>
        protected CultureInfo locale = CultureInfo.InvariantCulture;

        public Common(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {

            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        #region IDisposable Support

        /// <summary>
        /// Adds no cleanup of its own and passes straight to the base class.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }
        #endregion IDisposable Support

        protected bool VerifyPowerSensor(IPowerMeter powerMeter, PowerMeter_Base.SensorPort sensorPort, bool testTetheredComponents = false)
        {
            // In simulation mode no meter is queried and every sensor is accepted.
            if (IsSimulationMode)
                return true;

            if (powerMeter == null)
                throw new ArgumentNullException("powerMeter", "Power meter object not specified to verify power sensor");

            MsgBoxResult result = MsgBoxResult.Cancel;
            string sensorName = "";

            do
            {
                sensorName = powerMeter.GetSensorInfo(sensorPort);
                // Only the text before the first comma of the sensor info is used as the model
                // identifier.
                string[] sensorTypeIndex = Strings.Split(sensorName, ",", -1, CompareMethod.Binary);

                if (sensorTypeIndex.Length > 0)
                {
                    // Matched by ordinal prefix, so any model suffix after these codes is also
                    // accepted.
                    if (sensorTypeIndex[0].StartsWith("SC7770", StringComparison.Ordinal) ||
                        sensorTypeIndex[0].StartsWith("SC7400", StringComparison.Ordinal) ||
                        sensorTypeIndex[0].StartsWith("SC7413", StringComparison.Ordinal) ||
                        sensorTypeIndex[0].StartsWith("MA2442", StringComparison.Ordinal) ||
                        sensorTypeIndex[0].StartsWith("MA2475", StringComparison.Ordinal))
                    {
                        return true;
                    }
                    else if (testTetheredComponents && sensorTypeIndex[0].StartsWith("MA2474A", StringComparison.Ordinal))
                    {
                        return true;
                    }
                    else
                    {
                        // The loop repeats only when this prompt returns Retry; any other answer
                        // ends the loop and the method returns false.
                        result = ShowExecMessage("Sensor " + sensorPort.ToString() + " is missing or unsupported!" + Environment.NewLine + Environment.NewLine +
                                                  "Please connect one of the following sensors: SC7770, SC7400, SC7413, or MA2442x to Port " + sensorPort.ToString() + " on the Power Meter." + Environment.NewLine,
                                                  MsgBoxStyle.OkCancel | MsgBoxStyle.YesNo | MsgBoxStyle.Information);

                        Thread.Sleep(1000);
                    }
                }
            }
            while (result == MsgBoxResult.Retry);

            return false;
        }

        protected void SetPmFrequency(IPowerMeter pm, PowerMeter_Base.SensorPort sensorPort, decimal frequency)
        {

            bool success = false;
            do
            {
                try
                {
                    // Convert.ToInt64 rounds a fractional frequency to the nearest whole hertz,
                    // with ties going to the even value.
                    pm.SetCalFactorFreq(sensorPort, Convert.ToInt64(frequency));
                    success = true;
                }
                catch (InstrumentException ex)
                {
                    // Retry runs the call again with the same frequency; Cancel passes the
                    // instrument exception on to the caller.
                    if (ShowExecMessage("Cal Factor was not set to " + frequency + " Hz", MsgBoxStyle.RetryCancel) == MsgBoxResult.Cancel)
                    {
                        throw ex;
                    }
                }
            } while (!success);
        }

        /// <summary>
        /// Perform an average of filtered measurements. Also Perform a high rate 
        /// data acquire in groups of filtered data points to skip PM internal spikes and errors:
        /// Since when a rate is very high, the PM may record occasional spikes, this function rejects the spikes 
        /// and performs an average of 'non-error' measurements
        /// </summary>
        protected decimal FastPmMeasurement(IPowerMeter pm, PowerMeter_Base.ChannelNumber channel, int noAverages)
        {
            decimal measurement = new decimal(0);
            decimal counter = new decimal(0);
            decimal lastMeasurement = new decimal(-99999999);

            // A zero or negative count is treated as one reading.
            if (noAverages < 1)
                noAverages = 1;

            for (int avg = 0; avg <= noAverages - 1; avg++)
            {
                // Each averaged value gets up to ten attempts; if none settles, the last reading
                // taken is used anyway.
                for (int attempt = 0; attempt <= 9; attempt++)
                {
                    measurement = pm.TriggerImmediate(channel);
                    decimal m = measurement;
                    // A reading within 0.1 of the previously accepted one is taken at once. Before
                    // the first acceptance the -99999999 start value makes this check fail.
                    if (Math.Abs(lastMeasurement - measurement) < 0.1m)
                    {
                        break;
                    }
                    Thread.Sleep(90);

                    measurement = pm.TriggerImmediate(channel);
                    // Otherwise a second reading within 0.0013 of the first is taken. For example,
                    // readings of -10.0000 and -10.0010 differ by 0.0010, so -10.0010 is kept.
                    if (Math.Abs(m - measurement) < 0.0013m)
                    {
                        break;
                    }
                    Thread.Sleep(150);
                }
                counter += measurement;
                lastMeasurement = measurement;
            }

            // Sum divided by the count. For example, accepted values of -10.0010 and -10.0500 give
            // -10.0255.
            counter = counter / noAverages;
            return counter;
        }
    }
}
