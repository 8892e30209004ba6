/*
 * Runs three calibration routines on a network analyzer (the DUT), one of which also uses a power
 * meter. Each routine reads a comma-separated "Stimulas" spec row from the database, opens and
 * presets the instrument sessions, and performs its step. It then records a result row through
 * SaveResultsIntoDatabase and returns a ReturnCode as an int. Progress goes through the inherited
 * ProgressBar, which each finally block sets to 100 and in which it also closes the VNA. Other
 * exceptions are reported and give TestExecutionError; a thread abort gives TestAborted.
 */
using System;
using System.Data;
using System.Threading;
using System.Windows.Forms;

using Rendalor.Instrument.PowerMeter;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNAPowerTestLibrary
{
    /// <summary>
    /// Calibration steps for the benchtop VNA, built on Common, which supplies the spec lookup,
    /// prompts, progress, reporting, device info and assets used below.
    /// </summary>
    class Calibration : Common
    {
        private readonly long[] m_selectedTestID;
        private readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        /// <summary>
        /// Passes the same arguments to the base constructor and also keeps them in this class's
        /// own fields.
        /// </summary>
        public Calibration(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Holds no resources of its own beyond the base; disposal is forwarded unchanged.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        #region Calibration
        /// <summary>
        /// Uses a spec of the form "offset[,freqaux]": for example "10.5,true" gives a 10.5 dB
        /// fixed sensor offset and takes the VNA from the asset factory. After the instruments are
        /// set up, the operator judges the result: Yes records a pass, No records a fail, and
        /// Cancel throws, which the general catch turns into TestExecutionError.
        /// </summary>
        public int AlcCalibration()
        {
            // Stays TestAborted only when a thread abort interrupts the run before another value
            // is set.
            ReturnCode returnValue = ReturnCode.TestAborted;
            Rendalor_MS46000x vna = null;
            Rendalor_ML2400x pm = null;

            try
            {
                ProgressBar = 1;

                DataRow specs = GetSpecsRow("Stimulas");
                if (specs == null) throw new NullReferenceException("Failed to get test specifications from Database");

                string[] specification = Strings.Split(specs["Stimulas"].ToString(), ",");
                double offset = Convert.ToDouble(specification[0].Trim());
                bool freqaux = false;
                // The second field is optional and defaults to false; it must read "true" or
                // "false" in any case, or Convert.ToBoolean throws.
                if (specification.Length >= 2)
                    freqaux = Convert.ToBoolean(specification[1].Trim());

                // Instantiate Power Meter
                pm = (Rendalor_ML2400x)PowerMeterFactory.GetPowerMeters(assets, 1)[0];

                ReportActivity("Opening Power Meter session...");
                pm.OpenSession(60000, false, true, true);

                // The sensor is verified and its calibration checked before any setup; either
                // failure aborts the routine through the general catch.
                if (!VerifyPowerSensor(pm, PowerMeter_Base.SensorPort.A, freqaux)) throw new Exception("Failed to verify Power sensor on port A");
                if (!VerifySensorCalibration(pm, PowerMeter_Base.SensorPort.A)) throw new Exception("Failed to calibrate Power Sensor on Port A");

                ProgressBar += 5;

                ReportActivity("Setting up Power Meter...");

                // The reset comes first, so every setting below, including the offset, is applied
                // after it.
                pm.Reset();
                pm.SetChannelConfiguration(PowerMeter_Base.ChannelNumber.ChannelA, PowerMeter_Base.ChannelConfiguration.SingleChannelA);
                pm.SetChannelResolution(PowerMeter_Base.ChannelNumber.ChannelA, 2);
                pm.SetAutoLowLevelAveraging(PowerMeter_Base.SensorPort.A, PowerMeter_Base.LowLevelAveragingMode.OFF);
                pm.SetAveraging(PowerMeter_Base.SensorPort.A, PowerMeter_Base.AveragingType.AUTO);

                ReportActivity("Set Power Meter Offset Mode to FIXED Offset...");
                pm.SetSensorOffsetMode(PowerMeter_Base.SensorPort.A, PowerMeter_Base.SensorOffsetMode.FIXED);
                ReportActivity("Set Power Meter Offset value to " + offset + " dB...");
                pm.SetSensorOffsetValue(PowerMeter_Base.SensorPort.A, offset);

                ProgressBar += 3;

                // With freqaux the first asset from the VNA factory is used; otherwise the
                // analyzer is built from the interface type and address in devInfo.
                if (freqaux)
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];
                else
                    vna = new Rendalor_MS46000x((Rendalor_MS46000x.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);

                ProgressBar += 3;
                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                ProgressBar += 3;

                ReportActivity("Returning DUT to Local Control...");
                // The analyzer is handed back to local control before the operator prompt below.
                vna.ReturnToLocalControl();

                ReportActivity("Closing PM Session...");
                pm.CloseSession();
                // Clearing the reference stops the finally block from closing the power meter
                // session a second time.
                pm = null;

                ProgressBar += 5;

                MsgBoxResult choice = ShowTestPrompt(1, MsgBoxStyle.YesNoCancel);
                ProgressBar = 80;

                string strResult;
                if (choice == MsgBoxResult.Yes)
                {
                    returnValue = ReturnCode.TestPass;
                    strResult = "Pass";
                }
                else if (choice == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("User pressed Cancel. Test Aborted...");
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    strResult = "Fail";
                }
                ProgressBar = 95;

                DataTable measuredValues = null;
                // The ReturnCode is passed through Convert for both the pass flag and the numeric
                // result; no measured values are stored.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), strResult, 0.0, "", "", ref measuredValues, false);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                returnValue = ReturnCode.TestExecutionError;
            }
            finally
            {
                // The power meter is still open here only if the routine left before its session
                // was closed above.
                if (pm != null)
                {
                    pm.CloseSession();
                    pm = null;
                }
                // The VNA handle is passed by reference and is null if the routine failed before
                // it was created.
                TurnOffVnaAndClose(ref vna);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        /// <summary>
        /// Uses a spec of the form "minTemp,timeout". The routine waits until CheckDutTemperature
        /// accepts the DUT, triggers the VCO calibration, and then simply waits timeout seconds
        /// before recording a pass.
        /// </summary>
        public int VCOCalibration()
        {
            ReturnCode returnValue = ReturnCode.TestAborted;
            Rendalor_MS46000x vna = null;

            try
            {
                ProgressBar = 1;
                
                //Get parameter from database
                DataRow specs = GetSpecsRow("Stimulas");
                if (specs == null) throw new NullReferenceException("Failed to get test specifications from Database");
                string[] specification = Strings.Split(specs["Stimulas"].ToString(), ",");
                double minTemp = Convert.ToDouble(specification[0].Trim());
                // The timeout field is required; if it is missing, the index throws and the run
                // ends as TestExecutionError.
                double timeout = Convert.ToDouble(specification[1].Trim());
                ProgressBar += 3;

                // OK continues; Cancel throws and is reported as an execution error.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel) throw new OperationCanceledException("Failed to get Test prompt from Database");
                ProgressBar += 3;

                vna = new Rendalor_MS46000x((Rendalor_MS46000x.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3;
                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                ProgressBar += 3;

                if (!CheckDutTemperature(vna, minTemp, 100.0, 10))
                    throw new OperationCanceledException("DUT Failed to reach Correct temperature");

                ReportActivity("Performing VCO Calibration...");
                vna.TriggerVCOCalibration();

                // Spreads the remaining progress up to 94 evenly over the wait. For example, with
                // the bar at 13 (1+3+3+3+3) and a 120 s timeout, each second adds (94-13)/120 =
                // 0.675. A timeout of 0 gives an infinite ratio but the loop then never runs.
                float timeRatio = (94f - ProgressBar) / Convert.ToInt32(timeout);
                // Progress is accumulated as a float so the fractional steps add up; only the
                // rounded value is written to ProgressBar.
                float currentProgressBarValue = ProgressBar;

                ReportActivity("Please wait...test completion time: " + timeout + " seconds...");
                // Each pass sleeps one second and pumps the UI message queue so the form stays
                // responsive. The instrument is not polled, so the wait always lasts the full
                // timeout.
                for (int i = 0; i < timeout; i++)
                {
                    System.Threading.Thread.Sleep(1000);
                    Application.DoEvents();

                    currentProgressBarValue += (timeRatio);
                    ProgressBar = Convert.ToInt32(currentProgressBarValue);
                }

                ProgressBar = 80;

                string strResult;
                // Reaching this point records a pass; nothing from the calibration itself is
                // checked.
                returnValue = ReturnCode.TestPass;
                strResult = "Pass";

                ProgressBar = 95;

                DataTable measuredValues = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), strResult, 0.0, "", "", ref measuredValues, false);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                returnValue = ReturnCode.TestExecutionError;
            }
            finally
            {
                TurnOffVnaAndClose(ref vna);
                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// Follows the VCO routine, but needs only minTemp in the spec and runs the IF gain
        /// calibration without a timed wait.
        /// </summary>
        public int IfGainCalibration()
        {
            ReturnCode returnValue = ReturnCode.TestAborted;
            Rendalor_MS46000x vna = null;

            try
            {
                ProgressBar = 1;

                //Get parameter from database
                DataRow specs = GetSpecsRow("Stimulas");
                if (specs == null) throw new NullReferenceException("Failed to get test specifications from Database");
                string[] specification = Strings.Split(specs["Stimulas"].ToString(), ",");
                double minTemp = Convert.ToDouble(specification[0].Trim());
                ProgressBar += 3;

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel) throw new OperationCanceledException("Failed to get Test prompt from Database");
                ProgressBar += 3;

                vna = new Rendalor_MS46000x((Rendalor_MS46000x.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                vna.OpenSession(100000, false, true, true);
                ProgressBar += 3;
                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);
                ProgressBar += 3;

                if (!CheckDutTemperature(vna, minTemp, 100.0, 10))
                    throw new OperationCanceledException("DUT Failed to reach Correct temperature");

                ReportActivity("Performing IF Gain Calibration...");
                // A pass is recorded once this call returns without throwing.
                vna.PerformIfGainCal();

                ProgressBar = 80;

                string strResult;
                returnValue = ReturnCode.TestPass;
                strResult = "Pass";

                ProgressBar = 95;

                DataTable measuredValues = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), strResult, 0.0, "", "", ref measuredValues, false);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                returnValue = ReturnCode.TestExecutionError;
            }
            finally
            {
                // Runs whether or not the calibration succeeded, and receives null if the analyzer
                // was never created.
                TurnOffVnaAndClose(ref vna);
                ProgressBar = 100;
            }

            return (int)returnValue;
        }
        #endregion

    }
}
