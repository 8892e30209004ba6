/*
 * Runs one station's characterization tasks for a VNA common test: a source calibration that
 * levels a signal generator against a power meter at each database test point, and two CSV imports
 * (a power sensor cal factor table and a step attenuator uncertainty table). Every path ends in
 * rows written to the local station database. Each public routine returns an int from ReturnCode,
 * reports percent progress through the supplied callback and text through an ActivityLog window,
 * and asks the operator for actions with message boxes. Most save methods share one pattern: look
 * up AssetID by asset and model number, insert or re-date the CharDataInfo row, then replace every
 * CharData row under its InfoID. Instrument sessions are opened inside SourceCal and closed in its
 * finally block.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.PowerMeter;
using Rendalor.Instrument.SignalGenerator;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// One instance serves one test (testID) and one asset/model pair; every public routine reads
    /// these fields and writes its results under the AssetID that the asset and model numbers
    /// resolve to in the local station database.
    /// </summary>
    public class Characterization
    {
        /// <summary>
        /// Identifies the product test whose DESIGN specification and test points are fetched
        /// through adp.
        /// </summary>
        private readonly long testID;
        /// <summary>
        /// Source of the Stimulas specification field and of the test point table; results are
        /// written through trans instead.
        /// </summary>
        private readonly Adapter adp;
        /// <summary>
        /// Invoked directly on the calling thread by ReportProgress with an object array holding
        /// one int percent.
        /// </summary>
        private readonly System.Threading.SendOrPostCallback progressReporter;
        /// <summary>
        /// Opens the local station database named by localAssetsFilename; besides the Assets,
        /// CharDataInfo and CharData queries, its DataSource locates the folder for the sensor
        /// zero/cal date files.
        /// </summary>
        private readonly StationDataTransaction trans;
        /// <summary>
        /// Instrument communication entries handed to SignalGeneratorFactory and PowerMeterFactory;
        /// SourceCal takes element 0 of each result.
        /// </summary>
        private readonly List<List<object>> assets;
        /// <summary>
        /// Together with modelNum, selects the Assets row whose AssetID owns the saved
        /// characterization.
        /// </summary>
        private readonly string assetNum;
        private readonly string modelNum;
        /// <summary>
        /// Fixed to the invariant culture so sensor cal date stamps and DateCharacterized strings
        /// are written and read in one format regardless of the operator's regional settings.
        /// </summary>
        private readonly System.Globalization.CultureInfo locale = CultureInfo.InvariantCulture; 
        /// <summary>
        /// Activity window whose txtActivity box receives every ReportActivity message; only
        /// SourceCal calls Show, the import routines write to it without showing it.
        /// </summary>
        private readonly ActivityLog log = new ActivityLog();


        /// <summary>
        /// Only stores its arguments and opens the StationDataTransaction; nothing is validated
        /// here, so a null adapter, delegate or asset list fails at its first use inside a routine.
        /// </summary>
        public Characterization(long currentTestID, Adapter adapter, System.Threading.SendOrPostCallback progressDelegate, string localAssetsFilename, List<List<object>> assetComms, string assetNumber, string modelNumber)
        {
            testID = currentTestID;
            adp = adapter;
            progressReporter = progressDelegate;
            trans = new StationDataTransaction(localAssetsFilename);
            assets = assetComms;
            assetNum = assetNumber;
            modelNum = modelNumber;
        }

        /// <summary>
        /// Public routines return these as int; PASS is -1 and FAIL is 0, so callers must compare
        /// against the enum values instead of treating nonzero as success.
        /// </summary>
        private enum ReturnCode
        {
            EXCEPTION = -3,
            ABORT = -2,
            PASS = -1,
            FAIL = 0
        }

        /// <summary>
        /// Runs the whole source calibration: reads eleven leveling settings, opens and presets the
        /// generator and meter, checks the sensor and its zero/cal, then levels the generator at
        /// the test points in two passes per reference setup (Bridge, then Coupler above
        /// totalStart) and saves the generator settings and meter readings. Returns PASS only after
        /// the save succeeds; any exception, including operator cancels raised as
        /// OperationCanceledException, returns EXCEPTION, and a ThreadAbortException returns ABORT.
        /// Instruments are reset or closed and progress is set to 100 on every path.
        /// </summary>
        public int SourceCal()
        {
            // ABORT remains only on thread abort or if the setup dialog returns neither OK nor
            // Cancel; every other path overwrites it.
            int returnValue = (int)ReturnCode.ABORT;
            Rendalor_MG3690x synthesizer = null;
            IPowerMeter powerMeter = null;
            string errorMessage = string.Empty;

            try
            {
                // Shows the activity window so the operator can follow each step; messages reach
                // it through ReportActivity.
                log.Show();

                ReportProgress(1);

                ReportActivity("Getting product specification...");
                DataTable configurationChars = new DataTable();
                // A false return and a missing or null Stimulas value both throw
                // OperationCanceledException, which the generic catch turns into EXCEPTION.
                if (!adp.GetOneProductTestSpecification(ref configurationChars, "DESIGN", Adapter.StationType.VNACommon, testID, "Stimulas"))
                    throw new System.OperationCanceledException("Error while executing GetOneProductTestSpecification() method.");
                if (configurationChars.Rows.Count == 0 || configurationChars.Rows[0].IsNull("Stimulas"))
                    throw new System.OperationCanceledException("Stimulas field not available for attenuator characterization");
                string stimulas = configurationChars.Rows[0]["Stimulas"].ToString();
                // Stimulas is an eleven-field comma list read by position: 0-1 goals used outside
                // the power-limit window, 2-3 goals used inside it, 4-5 that window's MHz bounds,
                // 6 resolution, 7 pad loss in dB, 8 generator settling ms, 9 accepted sensor model
                // text, 10 the Bridge/Coupler split frequency in MHz. Fewer fields throw
                // IndexOutOfRangeException and a non-numeric field throws FormatException, both
                // ending in EXCEPTION; parsing uses the current culture.
                string[] stimulasSplit = stimulas.Split(',');
                decimal lowFrequencyGoal = decimal.Parse(stimulasSplit[0].Trim());
                decimal highFrequencyGoal = decimal.Parse(stimulasSplit[1].Trim());
                decimal lowFrequencyLevelingGoalForHighFreq = decimal.Parse(stimulasSplit[2].Trim());
                decimal highFrequencyLevelingGoalForLowFreq = decimal.Parse(stimulasSplit[3].Trim());
                double frequencyMinimumPowerLimit = double.Parse(stimulasSplit[4].Trim());
                double frequencyMaximumPowerLimit = double.Parse(stimulasSplit[5].Trim());
                decimal powerResolution = decimal.Parse(stimulasSplit[6].Trim());
                int padLoss = int.Parse(stimulasSplit[7].Trim());
                int synthWait = int.Parse(stimulasSplit[8].Trim());
                string sensorModel = stimulasSplit[9].Trim();
                double totalStart = double.Parse(stimulasSplit[10].Trim());


                ReportActivity("Opening Signal Generator session...");
                // Only the first signal generator in the asset list is used. The cast throws if
                // that asset is not a Rendalor_MG3690x.
                synthesizer = (Rendalor_MG3690x)SignalGeneratorFactory.GetSignalGenerators(assets, 1)[0];
                synthesizer.OpenSession(60000, false, true, true);
                ReportActivity("Set Signal Generator RF Output to OFF...");
                // Reset then RF off so no power reaches the connected hardware until
                // ApproximateSynthesizerOutput turns the output on at the first measured point.
                synthesizer.Reset();
                synthesizer.SetRFOutputOff();
                ReportProgress(5);

                ReportActivity("Opening Power Meter session...");
                // Same pattern as the generator: the first meter returned by the factory is used.
                powerMeter = (IPowerMeter)PowerMeterFactory.GetPowerMeters(assets, 1)[0];
                powerMeter.OpenSession(60000, false, true, true);
                powerMeter.Reset();
                // Channel 1 is configured because ApproximateSynthesizerOutput reads Channel1
                // whenever the sensor port is A, which is the only port SourceCal uses.
                powerMeter.SetChannelConfiguration(PowerMeter_Base.ChannelNumber.Channel1, PowerMeter_Base.ChannelConfiguration.CWmode);
                powerMeter.SetChannelResolution(PowerMeter_Base.ChannelNumber.Channel1, 2);
                ReportActivity("Set Power Meter averaging...");
                powerMeter.SetAutoLowLevelAveraging(PowerMeter_Base.SensorPort.A, PowerMeter_Base.LowLevelAveragingMode.LOW);
                powerMeter.SetAveraging(PowerMeter_Base.SensorPort.A, PowerMeter_Base.AveragingType.AUTO, 10);


                ReportActivity("Getting test points...");
                DataTable TestPoints = new DataTable();
                // A failed query and an empty table both stop before any operator prompt; the row
                // count also sizes the progress increment later, so it must be nonzero.
                if (!adp.GetTestPoints(ref TestPoints, testID))
                    throw new System.OperationCanceledException("Error while getting characterization test points from the database.");
                else if (TestPoints.Rows.Count == 0)
                    throw new System.OperationCanceledException("Characterization points not provided!\r\n Please check the database.");
                ReportProgress(10);

                ReportActivity("Verifying Power Sensors at Port A...");
                // VerifyPowerSensor keeps prompting until a matching sensor is seen or the
                // operator cancels; only the cancel path returns false here.
                if (!VerifyPowerSensor(ref powerMeter, PowerMeter_Base.SensorPort.A, sensorModel))
                    throw new System.OperationCanceledException("Power sensor " + sensorModel.ToString() + " verification failed.");

                ReportActivity("Verifying calibration for Sensor A...");
                // Returns false when the operator cancels a zero/cal prompt or the date file
                // cannot be written.
                if (!VerifySensorCalibration(ref powerMeter, PowerMeter_Base.SensorPort.A))
                    throw new System.OperationCanceledException("Power sensor " + sensorModel.ToString() + " calibration verification failed.");
                ReportProgress(30);

                string sourceCalSetupMessage = "";
                sourceCalSetupMessage = "1. Connect RF cable from Synthesizer output to input port of device near the referece/coupling port.\r\n" +
                                        "2. Connect Power Sensor at port A directly to the device's output port.\r\n";
                // A positive pad loss adds two steps naming the pad; zero or a negative value
                // gives the single direct-connection step 3.
                if (padLoss > 0)
                    sourceCalSetupMessage = sourceCalSetupMessage + "3. Connect " + padLoss.ToString() + " dB pad/attenuator to the reference/coupling port of the device.\r\n" +
                                            "4. Connect the other end of the " + padLoss.ToString() + " dB pad/attenuator to Flex cable.";
                else
                    sourceCalSetupMessage = sourceCalSetupMessage + "3. Connect the device's reference/coupling port to Flex cable.";

                // The word 'device' is swapped for 'Bridge' here so the later Coupler phase can
                // reuse the same text by swapping 'Bridge' for 'Coupler'; "device's" becomes
                // "Bridge's" as well.
                sourceCalSetupMessage = sourceCalSetupMessage.Replace("device", "Bridge");

                // Cancel throws and ends in EXCEPTION; only OK proceeds to measurement.
                DialogResult userResponse = MessageBox.Show(sourceCalSetupMessage, "Source Calibration", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);
                if (userResponse == DialogResult.Cancel)
                {
                    throw new OperationCanceledException("Source Calibration Cancelled.");
                }
                else if (userResponse == DialogResult.OK)
                {
                    // approxPower and powerMeterReading are filled by reference on each
                    // ApproximateSynthesizerOutput call and copied into the lists below.
                    decimal approxPower = 0;
                    decimal powerMeterReading = 0;
                    double frequencyInMHz = 0;
                    long frequencyInHz = 0;
                    // Only pass 0 records frequencies; pass 1 appends to the lists ending in 1 in
                    // the same point order, so index i in every list refers to the same frequency
                    // when SaveCharacterizationFile builds row i.
                    List<double> readFrequencies = new List<double>();
                    List<decimal> readSynthPowers = new List<decimal>();
                    List<decimal> readSynthPowers1 = new List<decimal>();
                    List<decimal> readMeterReadings = new List<decimal>();
                    List<decimal> readMeterReadings1 = new List<decimal>();
                    float progress = 20;
                    // Spreads 75 percent over two passes of every point; with 10 test points each
                    // measurement adds 75 / 20 = 3.75 percent, and the float is truncated when
                    // reported.
                    float increment = (95 - progress) / (TestPoints.Rows.Count * 2); // Breaking the job in 2 regions
                    ReportActivity("Begin characterization...");
                    decimal goal = 0;
                    // reconcileHandOff_bypass true means the Bridge phase is running;
                    // reconcileHandOff marks that the Coupler setup prompt is still owed before
                    // the first Coupler measurement.
                    bool reconcileHandOff = false;
                    bool reconcileHandOff_bypass = true;
                    // Runs the two passes once for the Bridge phase and, after the reset below,
                    // again for the Coupler phase. Example with points 10, 50, 100, 200 MHz in
                    // that order and totalStart 50: Bridge passes 0 and 1 each measure 10 and 50
                    // and stop at 100; Coupler passes each measure 50, 100 and 200, skipping 10. A
                    // point equal to totalStart is measured in both phases, giving readFrequencies
                    // 10, 50, 50, 100, 200.
                    for (int readingType = 0; readingType < 2; readingType++)
                    {
                        foreach (DataRow testPoint in TestPoints.Rows)
                        {
                            // Parameter1 is parsed with the current culture, then rejected unless
                            // Parameter1Unit is exactly 'MHz', case included.
                            frequencyInMHz = Double.Parse(testPoint["Parameter1"].ToString());
                            string frequencyUnit = testPoint["Parameter1Unit"].ToString();
                            if (frequencyUnit != "MHz")
                            {
                                errorMessage = "Frequency point " + frequencyInMHz.ToString() + " must be in 'Mega Hertz'";
                                throw new System.OperationCanceledException(errorMessage);
                            }
                            // Strictly inside the window between the two power-limit frequencies,
                            // pass 0 uses lowFrequencyLevelingGoalForHighFreq and pass 1
                            // highFrequencyLevelingGoalForLowFreq; at or outside either bound pass
                            // 0 uses lowFrequencyGoal and pass 1 highFrequencyGoal. Example with
                            // bounds 100 and 500: 100 MHz takes the outer goals, 101 MHz the
                            // window goals.
                            if ((frequencyInMHz > frequencyMinimumPowerLimit) && (frequencyInMHz < frequencyMaximumPowerLimit))
                            {
                                if (readingType == 0)
                                    goal = lowFrequencyLevelingGoalForHighFreq;
                                else if (readingType == 1)
                                    goal = highFrequencyLevelingGoalForLowFreq;
                            }
                            else
                            {
                                if (readingType == 0)
                                    goal = lowFrequencyGoal;
                                else if (readingType == 1)
                                    goal = highFrequencyGoal;
                            }

                            // The first point above totalStart ends the current Bridge pass;
                            // points after it in the table are not visited in that pass, even if
                            // they are lower.
                            if (frequencyInMHz > totalStart)
                            {
                                if (reconcileHandOff_bypass)
                                {
                                    // After pass 0 the foreach simply ends and the for loop moves
                                    // on to pass 1.
                                    if (readingType != 1) break;  // from foreach loop

                                    reconcileHandOff_bypass = false;
                                    reconcileHandOff = true;
                                    // Set to -1 because the for loop's increment runs next and
                                    // brings it to 0, restarting both passes for the Coupler
                                    // phase.
                                    readingType = -1;  // force a whole new redo of  2 sets of for loop variables
                                    // The next setup prompt now names the Coupler instead of the
                                    // Bridge.
                                    sourceCalSetupMessage = sourceCalSetupMessage.Replace("Bridge", "Coupler");  // switching from Bridge to Coupler reference
                                    break;  // from foreach loop
                                }

                            }
                            // In the Bridge phase every visited point is measured; in the Coupler
                            // phase only points at or above totalStart are.
                            if (frequencyInMHz >= totalStart || reconcileHandOff_bypass)
                            {
                                // Runs once, at the first Coupler measurement, turning RF off
                                // before the operator re-cables; Cancel throws and ends in
                                // EXCEPTION.
                                if (reconcileHandOff)
                                {
                                    reconcileHandOff = false;
                                    synthesizer.SetRFOutputOff();
                                    userResponse = MessageBox.Show(sourceCalSetupMessage, "Source Calibration", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);
                                    if (userResponse == DialogResult.Cancel)
                                    {
                                        throw new OperationCanceledException("Source Calibration Cancelled.");
                                    }
                                }

                                // Convert.ToInt64 rounds the MHz value to the nearest whole
                                // number, ties to even, before scaling, so 123.4 MHz becomes
                                // 123000000 Hz and 2.5 MHz becomes 2000000 Hz.
                                frequencyInHz = Convert.ToInt64(frequencyInMHz) * 1000000;
                                // ApproximateSynthesizerOutput sets the same cal factor frequency
                                // again before leveling.
                                powerMeter.SetCalFactorFreq(PowerMeter_Base.SensorPort.A, frequencyInHz);
                                ReportActivity("Cal Factor Frequency in Hz : " + frequencyInHz.ToString() + " Frequency in MHz : " + frequencyInMHz.ToString());

                                // Any false return, such as the generator limit being exceeded or
                                // a sensor reading below -60 dBm, aborts the whole calibration.
                                if (!(ApproximateSynthesizerOutput(ref synthesizer, ref powerMeter, frequencyInHz, goal,
                                                powerResolution, PowerMeter_Base.SensorPort.A, ref approxPower,
                                                ref powerMeterReading, padLoss, synthWait)))
                                    throw new System.OperationCanceledException("Failed to adjust Synthesizer to get " + goal + " dBm at Sensor A!");
                                // errorMessage is reused here only as the text of a normal
                                // progress line.
                                errorMessage = "Frequency in MHz : " + frequencyInMHz.ToString() + "  Adjust Power Level : " + goal.ToString() +
                                               "  Power Meter reading : " + powerMeterReading.ToString() + " Synthesizer Set Power : " + approxPower.ToString();
                                ReportActivity(errorMessage);
                                if (readingType == 0)
                                {
                                    readFrequencies.Add(frequencyInMHz);
                                    readMeterReadings.Add(powerMeterReading);
                                    readSynthPowers.Add(approxPower);
                                }
                                else if (readingType == 1)
                                {
                                    readMeterReadings1.Add(powerMeterReading);
                                    readSynthPowers1.Add(approxPower);
                                }
                                progress += increment;
                                ReportProgress((int)progress);
                            }
                        }
                    } // End of readingType loop

                    ReportActivity("Saving characterization...");
                    // A false return, including the one for an empty frequency list, throws and
                    // returns EXCEPTION.
                    if (!(SaveCharacterizationFile(assetNum, modelNum, readFrequencies, readSynthPowers, readSynthPowers1, readMeterReadings, readMeterReadings1)))
                        throw new System.Exception("Error while saving characterization values to local database.");

                    returnValue = (int)ReturnCode.PASS;

                } // End of userResponse == OK
            }
            catch (System.Threading.ThreadAbortException exp)
            {
                // Thread abort is logged in red and mapped to ABORT.
                errorMessage = "Error in Source Cal routine ThreadAbortException : " + exp.Message.ToString();
                ReportActivity(errorMessage, Color.Red, true);
                returnValue = (int)(ReturnCode.ABORT);
            }
            catch (Exception exp)
            {
                // Every other failure, including the OperationCanceledException thrown for
                // operator cancels and missing data, returns EXCEPTION.
                errorMessage = "Error in Source Cal routine : " + exp.Message.ToString();
                ReportActivity(errorMessage, Color.Red, true);
                returnValue = (int)(ReturnCode.EXCEPTION);
            }
            finally
            {
                if (synthesizer != null)
                {
                    // Reset happens only while the session is open, leaving the generator preset
                    // for other cal operations; CloseSession is then called regardless.
                    if (synthesizer.IsSessionOpen) synthesizer.Reset();  // reset signal generator to setup for use in other cal operations
                    synthesizer.CloseSession();
                    synthesizer = null;
                }

                // The meter gets no reset here, only a close when its session is open.
                if (powerMeter != null)
                {
                    if (powerMeter.IsSessionOpen) powerMeter.CloseSession();
                    powerMeter = null;
                }

                // Runs on every path, so the caller's progress display ends at 100.
                ReportProgress(100);
            }
            return returnValue;

        }


        /// <summary>
        /// Loops until the sensor on sensorPort reports a model found in sensorModel (true) or the
        /// operator answers Cancel (false); Retry reads the sensor again.
        /// </summary>
        private bool VerifyPowerSensor(ref IPowerMeter powerMeter, PowerMeter_Base.SensorPort sensorPort, string sensorModel)
        {
            if (powerMeter == null)
                throw new ArgumentNullException("powerMeter", "Power meter object not specified to verify power sensor");

            bool passFlag = false;
            string errorMessage = string.Empty;
            DialogResult responseResult = DialogResult.Retry;
            while (responseResult == DialogResult.Retry == true)
            {
                // See if the power sensor is connected (something expected)
                string sensorInfo = powerMeter.GetSensorInfo(sensorPort);
                // Only the first comma-separated field of the sensor info is examined.
                string[] sensors = sensorInfo.Split(',');
                if (sensors.Length > 0)
                {
                    // Matches when the first six characters of that field occur anywhere in
                    // sensorModel; e.g. info 'ABC123X,...' checks for 'ABC123', so sensorModel
                    // 'ABC123,DEF456' passes. A first field shorter than six characters throws
                    // ArgumentOutOfRangeException out of this method.
                    if (sensorModel.IndexOf(sensors[0].Substring(0, 6)) + 1 > 0)
                    {
                        passFlag = true;
                        break;
                    }
                }
                else
                    passFlag = false;

                errorMessage = "Sensor " + sensorPort.ToString() + " is missing or unsupported!\r\n\r\nPlease connect the following sensor model(s) '" +
                               sensorModel + "' to Port " + sensorPort.ToString() + " on the Power Meter.\r\n";
                // Retry repeats the check; Cancel leaves passFlag false and ends the loop.
                responseResult = MessageBox.Show(errorMessage.ToString(), "Power Sensor Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Asterisk);
            }

            return passFlag;
        }

        /// <summary>
        /// Decides whether sensorPort needs a zero and 1 mW cal before measuring, using the
        /// instrument's cal and zero state and a two-line date file, then performs it if the
        /// operator agrees and rewrites the file. Returns false only when the operator cancels a
        /// shown prompt or the file cannot be written; otherwise true, whether the cal ran or was
        /// skipped.
        /// </summary>
        private bool VerifySensorCalibration(ref IPowerMeter powerMeter, PowerMeter_Base.SensorPort sensorPort)
        {
            string pathToSensorCalDateFile = Directory.GetParent(this.trans.DataSource).FullName;
            string fileName = Path.Combine(pathToSensorCalDateFile , "Sensor" + sensorPort.ToString() + "CalDate.txt");
            string ErrMsg = string.Empty;
            bool runCal = true;
            bool responseOK = false;
            bool saveCalLog = false;
            // Shown in the prompt as the last cal time when no file could be read.
            DateTime lastCalTime = new DateTime(1899, 12, 31);
            DateTime lastSave = new DateTime(1899, 12, 13);
            double minutesPassed = 0;
            // The file is consulted only when both state queries return 0; any other value leaves
            // runCal true so the mandatory prompt appears.
            if ((powerMeter.GetSensorCalState(sensorPort) == 0)
                && (powerMeter.GetSensorZeroState(sensorPort) == 0))
            {
                if (File.Exists(fileName))
                {
                    System.IO.StreamReader file = null;
                    try
                    {
                        file = File.OpenText(fileName);
                        lastCalTime = Convert.ToDateTime(file.ReadLine(), locale);
                        // A cal counts as current only if it was done on today's calendar date;
                        // one done yesterday at 23:59 already forces a new one.
                        if (System.DateTime.Compare(lastCalTime.Date, DateTime.Now.Date) == 0)
                            runCal = false;
                        else
                            runCal = true;

                        lastSave = Convert.ToDateTime(file.ReadLine(), locale);

                        // Whole minutes since the file was last written, truncated; e.g. 45.8
                        // minutes becomes 45.
                        minutesPassed = (DateTime.Now - lastSave).TotalMinutes;
                        minutesPassed = Math.Truncate(minutesPassed);

                        // With today's cal, more than 29 whole minutes since the last write offers
                        // the optional re-cal prompt; at 20 minutes nothing is shown and the step
                        // is skipped.
                        if (minutesPassed > 29 && runCal == false)
                        {
                            saveCalLog = true;
                        }
                    }
                    catch (Exception readExp)
                    {
                        ReportActivity("Error reading date time stamp of last sensor zero/cal date: " + readExp.Message);
                    }
                    finally
                    {
                        if (file != null)
                        {
                            file.Close();
                            file = null;
                        }
                    }
                }
            }

            // Cancel is the default so that, when no prompt is shown, the flow below falls through
            // to the skip branch.
            DialogResult msgBoxRespose = DialogResult.Cancel;
            // Mandatory case: OK runs zero/cal, Cancel returns false.
            if (runCal == true)
            {
                msgBoxRespose = MessageBox.Show("Power sensor zero/cal must be performed before proceeding to the test." + System.Environment.NewLine + System.Environment.NewLine +
                                                "Power sensor zero/cal last performed: " + lastCalTime + System.Environment.NewLine + System.Environment.NewLine +
                                                "Connect Sensor at Port-" + sensorPort.ToString() + " to 50 MHz calibrator port of Power Meter for zero/calibration.",
                                                "Power Sensor Zero Cal", MessageBoxButtons.OKCancel);
            }
            // Optional case: Yes skips but rewrites the file, No runs zero/cal, Cancel returns
            // false.
            if (saveCalLog == true)
            {
                msgBoxRespose = MessageBox.Show("Power sensor zero/cal is not required." + System.Environment.NewLine + System.Environment.NewLine +
                                                "Power sensor zero/cal last performed: " + lastCalTime + System.Environment.NewLine + System.Environment.NewLine +
                                                "Select 'YES' or enter key to proceed directly to test." + System.Environment.NewLine + System.Environment.NewLine +
                                                "You may choose to optionally perform zero/cal before proceeding to the test." + System.Environment.NewLine + System.Environment.NewLine +
                                                "To force a new zero/cal connect sensor at Port-" + sensorPort.ToString() + " to 50 MHz calibrator port of Power Meter and select 'NO'",
                                                "Power Sensor Zero Cal", MessageBoxButtons.YesNoCancel);
            }
            // Cancel means stop only when a prompt was actually shown; otherwise it is just the
            // default value.
            if (runCal || saveCalLog)
            {
                if (msgBoxRespose == DialogResult.Cancel)
                {
                    return false;
                }
            }

            if ((msgBoxRespose == DialogResult.OK) || (msgBoxRespose == DialogResult.No))
            {
                ReportActivity("Test operator selected option to perform Power Sensor Zero/Cal...");
                ReportActivity("Please wait about 20 seconds to complete zeroing and 1 mW calibration of Power Sensor at Port-" + sensorPort.ToString() + "...");

                ReportActivity("Begin Sensor Zero...");
                // Zero runs before the 1 mW cal; the operator message estimates about 20 seconds
                // for both.
                powerMeter.Zero(sensorPort);
                ReportActivity("Sensor Zero is complete...");

                ReportActivity("Begin Sensor 1mW-Cal...");
                powerMeter.Calibrate0dBm(sensorPort);
                ReportActivity("Sensor 1mW-Cal is complete...");

                responseOK = true;
                lastCalTime = DateTime.Now;
            }
            else
            {
                ReportActivity("Skipping zero/cal of Sensor at Port-" + sensorPort.ToString() + ". Power sensor Zero/Cal last performed: " + lastCalTime);

                // Without the optional prompt the remaining wait is 30 minus minutesPassed, e.g.
                // 20 minutes passed gives 10; after a Yes the wait restarts at 30 because the file
                // is rewritten below.
                if (saveCalLog == false)
                    ReportActivity("Next request for optional user forced Zero-Cal will appear in " + (30 - minutesPassed) + " Minutes...");
                else
                    ReportActivity("Next request for optional user forced Zero-Cal will appear in 30 Minutes...");
                if (saveCalLog == true)
                    responseOK = true;
            }

            if (responseOK)
            {
                System.IO.StreamWriter writeFile = null;
                try
                {
                    writeFile = File.CreateText(fileName);
                    writeFile.WriteLine(lastCalTime.ToString(locale));
                    writeFile.WriteLine(DateTime.Now.ToString(locale));
                }
                catch (Exception writeExp)
                {
                    ErrMsg = "Error saving date time stamp of current sensor zero/cal: " + writeExp.Message.ToString();
                    ReportActivity(ErrMsg, Color.Red, true);
                    // A write failure fails the verification even when the zero/cal itself
                    // succeeded.
                    return false;
                }
                finally
                {
                    if (writeFile != null)
                    {
                        writeFile.Close();
                        writeFile = null;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Levels the generator so the meter on sensorPort reads goal within plus or minus
        /// resolution at frequencyInHz, by repeated set, wait and read steps that add the remaining
        /// error to the setting. Returns false if the setting would exceed 20 dBm plus deviceLoss
        /// or a reading falls below -60 dBm; otherwise returns true after at most 20 adjustments,
        /// with powerMeterReading holding the last reading. The RF output is left on.
        /// </summary>
        public bool ApproximateSynthesizerOutput(ref Rendalor_MG3690x synthesizer, ref IPowerMeter powerMeter, long frequencyInHz, decimal goal, decimal resolution, PowerMeter_Base.SensorPort sensorPort, ref decimal approxPower, ref decimal powerMeterReading, int deviceLoss, int synthWait = 600)
        {
            // Upper bound on the generator setting before deviceLoss is added; with deviceLoss 10
            // the limit is 30 dBm.
            const decimal synthPowerLimit = 20;
            const decimal powerMeterLowLimit = -60;
            // Also bounds the loop: each adjustment increments tryCount and the loop stops once it
            // reaches this count.
            const int maxPowerMeterReadTrys = 20;
            // Step sizes and leveling points set from demo tests
            decimal powerMeterReadingsLowPoint = new decimal(-10);
            decimal powerMeterReadingsHighPoint = new decimal(-10);
            decimal synthSetPowerHighPoint = new decimal(30);
            // Minimum step magnitudes of 0.01 dB up and down, so a tiny remaining error still
            // moves the setting.
            decimal largeStepSize = new decimal(0.01);
            decimal smallStepSize = new decimal(-0.01);

            int tryCount = 0;
            decimal tempVal;
            // Rounded to two decimals to match the 0.01 dB step granularity used below; the first
            // setting tried equals the goal.
            goal = System.Math.Round(goal, 2);
            approxPower = goal;

            // get reading using the calibration factor frequency
            powerMeter.SetCalFactorFreq(sensorPort, frequencyInHz);

            PowerMeter_Base.ChannelNumber powerMeterChannelNumber;
            if (sensorPort == PowerMeter_Base.SensorPort.A)
                powerMeterChannelNumber = PowerMeter_Base.ChannelNumber.Channel1;
            else
                powerMeterChannelNumber = PowerMeter_Base.ChannelNumber.Channel2;

            // Frequency is set and RF enabled once, before the loop; the output stays on after
            // return.
            synthesizer.SetFreq(frequencyInHz, InstrumentObject.FrequencyUnit.Hz);
            synthesizer.SetRFOutputOn();

            string errorMessage = string.Empty;

            // Keep jogging the Synthesizer RF level until we get the PM in the readable range
            do
            {
                // Each iteration first checks the limit, then sets the power, waits synthWait ms
                // for it to settle and reads the meter channel for the port (Channel1 for A,
                // Channel2 otherwise).
                if (approxPower > (synthPowerLimit + deviceLoss))
                {
                    errorMessage = "Power level : " + approxPower.ToString() + " dBm exceeds Power Sensor max limits : " + (synthPowerLimit + deviceLoss).ToString() + " dBm";
                    ReportActivity(errorMessage, Color.Red, true);
                    return false;
                }
                synthesizer.SetPower(Convert.ToDouble(approxPower));
                System.Threading.Thread.Sleep(synthWait);
                powerMeterReading = powerMeter.GetChannelReading(powerMeterChannelNumber, false);
                // A reading below -60 dBm ends leveling with false.
                if (powerMeterReading < powerMeterLowLimit)
                {
                    errorMessage = "Power Sensor reading : " + powerMeterReading.ToString() + " dBm is less than Power Sensor min limits : " + powerMeterLowLimit.ToString() + " dBm";
                    ReportActivity(errorMessage, Color.Red, true);
                    return false;
                }
                // Keep approxPower at lowest value where we get a power meter reading
                if ((powerMeterReadingsHighPoint < powerMeterReading) && (powerMeterReading < goal))
                {
                    // Records the setting that gave the highest reading above -10 dBm but still
                    // below goal.
                    powerMeterReadingsLowPoint = approxPower;
                    powerMeterReadingsHighPoint = powerMeterReading;
                }
                else if ((goal < powerMeterReading) && (powerMeterReading < synthSetPowerHighPoint))
                {
                    // Takes approxPower when a reading lands between goal and the current value of
                    // synthSetPowerHighPoint, which starts at 30.
                    synthSetPowerHighPoint = approxPower;
                }

                if (tryCount >= maxPowerMeterReadTrys)
                {
                    if (synthSetPowerHighPoint - powerMeterReadingsLowPoint < resolution)
                    {
                        errorMessage = "Max'd out on Power Sensor reading attempts : " + maxPowerMeterReadTrys + '\n' +
                                       "Power read " + (synthSetPowerHighPoint - powerMeterReadingsLowPoint).ToString() + " does not meet the resolution criteria : " + resolution.ToString();
                        ReportActivity(errorMessage, Color.Red, true);
                        return false;
                    }
                    else
                    {
                        approxPower = powerMeterReadingsLowPoint + ((synthSetPowerHighPoint - powerMeterReadingsLowPoint) / 2);
                    }

                }
                else
                {
                    // The step is the remaining error goal minus reading, added directly to the
                    // setting. Example: goal -5, reading -7.3 gives +2.3, so the setting goes from
                    // -5 to -2.7; a reading of -5.004 gives 0.004, raised to the 0.01 minimum.
                    tempVal = goal - powerMeterReading;
                    if ((tempVal > smallStepSize) && (tempVal < 0))         // keep adjust step size to .01dBm
                        tempVal = smallStepSize;
                    else if ((tempVal > 0) && (tempVal < largeStepSize))    // keep adjust step size to .01dBm
                        tempVal = largeStepSize;
                    approxPower = approxPower + tempVal;
                    // Keeps the setting at two decimals after each step.
                    approxPower = Math.Round(approxPower, 2);
                    ++tryCount;
                }
                // Keep looping until we get a power meter reading within our set resolution below our goal
            } while (((powerMeterReading <= (goal - resolution)) || (powerMeterReading >= (goal + resolution))) && tryCount < maxPowerMeterReadTrys);
            // Reached when the last reading lies strictly inside goal plus or minus resolution,
            // e.g. between -5.05 and -4.95 for goal -5 and resolution 0.05, or after the twentieth
            // adjustment whether or not it does.
            return true;
        }

        /// <summary>
        /// Imports a reference power sensor cal factor table from a CSV the operator picks: numeric
        /// cells in column 0 below the first row become frequencies, column 1 below it cal factors,
        /// and row 0 column 1 the reference cal factor; then SavePowerSensorCharacterization_HP
        /// replaces the asset's CharData. Returns ABORT when the dialog is cancelled or on thread
        /// abort, EXCEPTION on any load, count or save failure, PASS otherwise.
        /// </summary>
        public int ImportSensorCharacterizationFile_HP()
        {
            int returnValue = (int)ReturnCode.ABORT;

            try
            {
                ReportProgress(1);

                OpenFileDialog openFileDialog1 = new OpenFileDialog();
                openFileDialog1.Filter = "CSV Files (.csv)|*.csv";
                openFileDialog1.Title = "Select a CSV File (select a Ref Power Sensor CF csv file for Asset Number " + assetNum +
                                        "\r\nThe csv file name is named with the asset number of the sensor.)";
                // The initial folder comes from the application settings; RestoreDirectory puts
                // the process working directory back after the dialog closes.
                string initialDir = Properties.Settings.Default.HPPowerSensorCalFactorFolder;
                openFileDialog1.InitialDirectory = initialDir;
                openFileDialog1.Multiselect = false;
                openFileDialog1.FilterIndex = 1;
                openFileDialog1.RestoreDirectory = true;

                string fileName = "";
                ReportActivity("Please select Ref Power Sensor CF csv file for Asset Number " + assetNum + "...");
                if (openFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    fileName = openFileDialog1.FileName;
                }
                else
                {
                    // Cancelling returns ABORT without touching the database.
                    MessageBox.Show("Import cancelled.  Please re-run the Characterization Utility if you wish to update the CF file.",
                                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.ABORT;
                }

                // LoadCSVFile exceptions, such as an empty file or a short row, fall to the outer
                // catch and return EXCEPTION.
                string[,] myCFTable = LoadCSVFile(fileName);
                double temp = 0;
                string tempString;
                int myXlength = 0;
                int myYlength = 0;
                double tempRefCF = 0;
                List<double> freqInHzList = new List<double>();
                List<double> calFactorList = new List<double>();

                // Collect info from CSV file
                for (myXlength = 0; myXlength <= myCFTable.GetUpperBound(0); myXlength++)
                {
                    // Every cell of every row is visited; the row and column position decides
                    // which list a numeric value joins.
                    for (myYlength = 0; myYlength <= myCFTable.GetUpperBound(1); myYlength++)
                    {
                        tempString = myCFTable.GetValue(myXlength, myYlength).ToString();  // read line (cell) from sensor file
                        // Non-numeric cells such as headers are skipped; parsing uses the current
                        // culture.
                        if (Double.TryParse(tempString, out temp) == true)  // make sure it's a valid value for the cell
                        {
                            if (myXlength > 0 && myYlength == 0)  // 1 GHz etc...
                            {
                                // Column 0 values are scaled by 1e9, so a file listing 2.5 yields
                                // 2500000000, stored in Hz.
                                freqInHzList.Add(temp * 1000000000);
                            }

                            // get all but first row in column so, below.. else..get value in first row, column 1
                            if (myXlength > 0 && myYlength == 1)
                            {
                                // Rows after the first supply one cal factor each from column 1.
                                calFactorList.Add(temp);
                            }
                            else if (myXlength == 0 && myYlength == 1)  // get "1 Ghz" cal factor value in first row, col 1
                            {
                                // Only row 0 column 1 sets the reference cal factor; it is stored
                                // later with the first CharData row.
                                tempRefCF = temp;
                            }
                        }
                    }
                }


                // save to Char file
                try
                {
                    // A row with a numeric frequency but a non-numeric cal factor, or the reverse,
                    // makes the counts differ and the import stops before any database write.
                    if (freqInHzList.Count == calFactorList.Count)  // double check that there's a cal factor value for each frequency value
                    {
                        ReportActivity("Saving file into database...");
                        // A false return has already shown its own message box.
                        if (!SavePowerSensorCharacterization_HP(assetNum, modelNum, freqInHzList, calFactorList, tempRefCF))
                            return (int)ReturnCode.EXCEPTION;
                    }
                    else
                    {
                        ReportActivity("freqInHz = " + freqInHzList.Count + Environment.NewLine + "calFactor = " + calFactorList.Count + Environment.NewLine);
                        MessageBox.Show("Record count mismatch (see Activity log window for details)!  Please verify the content and format of the " +
                                        openFileDialog1.FileName + "." + Environment.NewLine + "Please contact Cal Lab or your support group for assistance.",
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return (int)ReturnCode.EXCEPTION;
                    }
                }
                catch (Exception e)
                {
                    // Exceptions from the save path are reported here and return EXCEPTION.
                    MessageBox.Show("Failed to import CF file!" + Environment.NewLine + Environment.NewLine + "(Error: " + e.Message + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.EXCEPTION;
                }

                returnValue = (int)ReturnCode.PASS;
            }
            catch (System.Threading.ThreadAbortException)
            {
                return (int)ReturnCode.ABORT;
            }
            catch (Exception exp)
            {
                MessageBox.Show("Unexpected error occurred!  Please contact support group." + Environment.NewLine +
                                Environment.NewLine + "(Error: " + exp.Message + ")");
                return (int)ReturnCode.EXCEPTION;
            }
            return returnValue;
        }

        /// <summary>
        /// Replaces the CharData rows of the asset's CharDataInfo record with one row per
        /// frequency, creating the CharDataInfo record when none exists and otherwise updating its
        /// DateCharacterized. freqInGHz holds Hz values from the import. An empty list returns true
        /// with no database access; every failure shows a message box and returns false.
        /// </summary>
        private bool SavePowerSensorCharacterization_HP(string assetNumber, string modelNumber, List<double> freqInGHz, List<double> calFactor, double refCF)
        {
            if (freqInGHz.Count == 0)
            {
                return true;  // nothing to save
            }

            DataTable assetInfo = new DataTable();
            // Asset and model numbers pass through EscapeSql so an apostrophe in either cannot end
            // the SQL string literal.
            trans.QueryRecordFromTable(ref assetInfo,
                    "SELECT AssetID FROM Assets WHERE AssetNumber='" + EscapeSql(assetNumber) + "' AND ModelNumber='" + EscapeSql(modelNumber) + "'",
                    CommandBehavior.Default);
            if (assetInfo.Rows.Count == 0)
            {
                MessageBox.Show("Asset not found in local file: " + assetNumber + " (" + modelNumber + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            // Only the first matching asset row is used if several share the asset and model
            // numbers.
            long assetID = Convert.ToInt64(assetInfo.Rows[0]["AssetID"]);

            DataTable charInfo = new DataTable();
            trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            if (charInfo.Rows.Count == 0)
            {
                // Need to insert record into database
                // Query an empty record into the table
                charInfo = new DataTable();
                // WHERE NULL=NULL is never true in SQL, so this returns no rows but gives a
                // DataTable with the CharDataInfo columns for NewRow.
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE NULL=NULL", CommandBehavior.Default);
                DataRow charRecord = charInfo.NewRow();
                charRecord["AssetID"] = assetID;
                charRecord["DateCharacterized"] = DateTime.Now;
                charInfo.Rows.Add(charRecord);
                if (trans.InsertRecordToTable(charInfo, "CharDataInfo") != 1)
                {
                    MessageBox.Show("Failed to insert record in CharDataInfo", "Station Database Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
                charInfo = new DataTable();
                // Re-reads the record just inserted so charInfo holds its InfoID.
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            }
            else
            {
                // Update the record in database with current characterization time
                if (trans.UpdateRecordInTable("CharDataInfo", "DateCharacterized='" + DateTime.Now.ToString(locale) + "'", "InfoID=" + charInfo.Rows[0]["InfoID"]) != 1)
                {
                    MessageBox.Show("Failed to update date characterized", "Station Database Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
            }
            // Guards the re-read after insert; if it finds nothing there is no InfoID to attach
            // data to.
            if (charInfo.Rows.Count == 0)
            {
                MessageBox.Show("Characterization Info not available for AssetID " + assetID, "Insert/Update Failed", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            long infoID = long.Parse(charInfo.Rows[0]["InfoID"].ToString());

            // Store characterization data
            DataTable charDataTable = new DataTable();
            // Empty CharData schema again, filled with new rows below.
            trans.QueryRecordFromTable(ref charDataTable, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.Default);
            for (int myCount = 0; myCount < freqInGHz.Count; myCount++)
            {
                DataRow row = charDataTable.NewRow();
                row["Frequency"] = freqInGHz[myCount];
                row["Magnitude"] = calFactor[myCount];
                row["InfoID"] = infoID;

                // Only the first row carries the reference cal factor; later rows leave
                // CalibrationFactor unset.
                if (myCount == 0) row["CalibrationFactor"] = refCF;

                charDataTable.Rows.Add(row);
            }
            // Every existing CharData row for this InfoID is removed first, so the table ends up
            // holding only this import.
            trans.DeleteCharData(infoID);  // clear history first
            // The inserted count must equal the frequency count; e.g. 20 frequencies must report
            // 20 rows.
            if (trans.InsertRecordToTable(charDataTable, "CharData") != freqInGHz.Count)
            {
                MessageBox.Show("All characterization data was not added!", "Contact Support Group", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Imports a step attenuator uncertainty table: the DESIGN Stimulas field supplies the
        /// dialog's starting folder, numeric cells of columns 0, 1 and 2 become step, true value
        /// and uncertainty lists, and SaveStepAttenuatorUNCFile replaces the asset's CharData.
        /// Unlike SourceCal, a missing Stimulas field returns ABORT after a message; other return
        /// codes follow ImportSensorCharacterizationFile_HP.
        /// </summary>
        public int ImportStepAttenuatorUncertaintyFile()
        {
            int returnValue = (int)ReturnCode.ABORT;

            try
            {
                ReportProgress(1);

                // Get the Step Attenuator Uncertainty csv file path (Stimulas field) from client database
                ReportActivity("Getting stimulas field (Step Attenuator Uncertainty csv file path) from DESIGN table...");
                DataTable configurationChars = new DataTable();
                if (!adp.GetOneProductTestSpecification(ref configurationChars, "DESIGN", Adapter.StationType.VNACommon, testID, "Stimulas"))
                {
                    MessageBox.Show("Stimulas not available for Step Attenuator Characterization", "Stimulas Required", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.ABORT;
                }
                if (configurationChars.Rows.Count == 0 || configurationChars.Rows[0].IsNull("Stimulas"))
                {
                    MessageBox.Show("Stimulas not available for Step Attenuator Characterization", "Stimulas Required", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.ABORT;
                }
                // Only element 0 of the split Stimulas text is used, as the initial directory.
                string[] stimulasSplit = Strings.Split(configurationChars.Rows[0]["stimulas"].ToString(), ",");

                OpenFileDialog openFileDialog1 = new OpenFileDialog();
                openFileDialog1.Filter = "CSV Files (.csv)|*.csv";
                openFileDialog1.Title = "Select a CSV File (select a Step Attenuator Uncertainty csv file for Asset Number " + assetNum +
                                        "\r\nThe csv file name is named with the asset number of the Step Attenuator.)";
                string initialDir = stimulasSplit[0].ToString();
                openFileDialog1.InitialDirectory = initialDir;
                openFileDialog1.Multiselect = false;
                openFileDialog1.FilterIndex = 1;
                openFileDialog1.RestoreDirectory = true;

                string fileName = "";
                ReportActivity("Please select Step Attenuator Uncertainty csv file for Asset Number " + assetNum + "...");
                if (openFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    fileName = openFileDialog1.FileName;
                }
                else
                {
                    MessageBox.Show("Import cancelled.  Please re-run the Characterization Utility if you wish to update the  Step Attenuator Unc file.",
                                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.ABORT;
                }

                string[,] myCFTable = LoadCSVFile(fileName);
                double temp = 0;
                string tempString;
                int myXlength = 0;
                int myYlength = 0;
                List<double> stepAtt = new List<double>();
                List<double> stepAttTrueValue = new List<double>();
                List<double> stepAttUNCValue = new List<double>();

                // Collect info from CSV file
                for (myXlength = 0; myXlength <= myCFTable.GetUpperBound(0); myXlength++)  // X-axix: 0 ~ 65 dB
                {
                    for (myYlength = 0; myYlength <= myCFTable.GetUpperBound(1); myYlength++)  // Y-axix: 3 columns
                    {
                        tempString = myCFTable.GetValue(myXlength, myYlength).ToString();  // read line (cell) from file
                        if (Double.TryParse(tempString, out temp) == true)  // make sure it's a valid value for the cell
                        {
                            // Each column fills its own list independently, so a non-numeric cell
                            // in one column shifts that list against the others.
                            switch (myYlength)
                            {
                                case 0:  // step attenuator
                                    stepAtt.Add(temp);
                                    break;
                                case 1:  // step attenuator true value
                                    stepAttTrueValue.Add(temp);
                                    break;
                                case 2:  // step attenuator uncentainty value
                                    stepAttUNCValue.Add(temp);
                                    break;
                            }
                        }
                    }
                }

                // save to Char file
                try
                {
                    // Only the step and true-value counts are compared; a shorter uncertainty list
                    // makes the save index past its end, which throws and is caught below as
                    // EXCEPTION.
                    if (stepAtt.Count == stepAttTrueValue.Count)  // double check that there's a xxx value for each step attenuator value
                    {
                        ReportActivity("Saving file into database...");
                        if (!SaveStepAttenuatorUNCFile(assetNum, modelNum, stepAtt, stepAttTrueValue, stepAttUNCValue))
                            return (int)ReturnCode.EXCEPTION;
                    }
                    else
                    {
                        ReportActivity("Step Attenuator count = " + stepAtt.Count + Environment.NewLine +
                                        "Step Attenuator True Values count = " + stepAttTrueValue.Count + Environment.NewLine);
                        MessageBox.Show("Record count mismatch (see Activity log window for details)!  Please verify the content and format of the " +
                                        openFileDialog1.FileName + "." + Environment.NewLine + "Please contact Cal Lab or your support group for assistance.",
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return (int)ReturnCode.EXCEPTION;
                    }
                }
                catch (Exception e)
                {
                    MessageBox.Show("Failed to import CF file!" + Environment.NewLine + Environment.NewLine + "(Error: " + e.Message + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return (int)ReturnCode.EXCEPTION;
                }

                returnValue = (int)ReturnCode.PASS;
            }
            catch (System.Threading.ThreadAbortException)
            {
                return (int)ReturnCode.ABORT;
            }
            catch (Exception exp)
            {
                MessageBox.Show("Unexpected error occurred!  Please contact support group." + Environment.NewLine +
                                Environment.NewLine + "(Error: " + exp.Message + ")");
                return (int)ReturnCode.EXCEPTION;
            }
            return returnValue;
        }

        /// <summary>
        /// Same replace pattern as SavePowerSensorCharacterization_HP, storing one CharData row per
        /// step with all three values; an empty step list returns true without database access.
        /// </summary>
        private bool SaveStepAttenuatorUNCFile(string assetNumber, string modelNumber, List<double> stepAtt, List<double> stepAttTrueValue, List<double> stepAttUNCValue)
        {
            if (stepAtt.Count == 0)
            {
                return true;  // nothing to save
            }

            DataTable assetInfo = new DataTable();
            trans.QueryRecordFromTable(ref assetInfo, "SELECT AssetID FROM Assets WHERE AssetNumber='" + EscapeSql(assetNumber) + "' AND ModelNumber='" + EscapeSql(modelNumber) + "'", CommandBehavior.Default);
            if (assetInfo.Rows.Count == 0)
            {
                MessageBox.Show("Asset not found in local file: " + assetNumber + " (" + modelNumber + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            long assetID = Convert.ToInt64(assetInfo.Rows[0]["AssetID"]);

            DataTable charInfo = new DataTable();
            trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            if (charInfo.Rows.Count == 0)
            {
                // Need to insert record into database
                // Query an empty record into the table
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE NULL=NULL", CommandBehavior.Default);
                DataRow charRecord = charInfo.NewRow();
                charRecord["AssetID"] = assetID;
                charRecord["DateCharacterized"] = DateTime.Now;
                charInfo.Rows.Add(charRecord);
                if (trans.InsertRecordToTable(charInfo, "CharDataInfo") != 1)
                {
                    MessageBox.Show("Failed to insert record in CharDataInfo", "Station Database Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            }
            else
            {
                // Update the record in database with current characterization time
                if (trans.UpdateRecordInTable("CharDataInfo", "DateCharacterized='" + DateTime.Now.ToString(locale) + "'", "InfoID=" + charInfo.Rows[0]["InfoID"]) != 1)
                {
                    MessageBox.Show("Failed to update date characterized", "Station Database Error", MessageBoxButtons.OK,
                                    MessageBoxIcon.Hand);
                    return false;
                }
            }
            if (charInfo.Rows.Count == 0)
            {
                MessageBox.Show("Characterization Info not available for AssetID " + assetID, "Insert/Update Failed", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            long infoID = long.Parse(charInfo.Rows[0]["InfoID"].ToString());

            // Store characterization data
            DataTable charDataTable = new DataTable();
            trans.QueryRecordFromTable(ref charDataTable, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.Default);
            for (int myCount = 0; myCount < stepAtt.Count; myCount++)
            {
                DataRow row = charDataTable.NewRow();
                // Columns are reused: Frequency holds the step value, Magnitude the true value and
                // CalibrationFactor the uncertainty.
                row["Frequency"] = stepAtt[myCount];
                row["Magnitude"] = stepAttTrueValue[myCount];
                row["CalibrationFactor"] = stepAttUNCValue[myCount];
                row["InfoID"] = infoID;

                charDataTable.Rows.Add(row);
            }
            // Clears all prior rows for this InfoID before inserting the new set.
            trans.DeleteCharData(infoID);  // clear history first
            if (trans.InsertRecordToTable(charDataTable, "CharData") != stepAtt.Count)
            {
                MessageBox.Show("All characterization data was not added!", "Contact Support Group", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Replaces the asset's CharData with one row per frequency, a Magnitude from the same
        /// index and optional ParameterN columns taken from parameterLists; errors use
        /// Interaction.MsgBox and return false, and an empty frequency list returns true.
        /// </summary>
        private bool SaveCharacterizationMultiColumns(string assetNumber, string modelNumber, List<decimal> freqList, List<decimal> magnitudeList, List<List<string>> parameterLists)
        {
            if (freqList.Count == 0)
            {
                return true;  // nothing to save
            }

            DataTable assetInfo = new DataTable();
            trans.QueryRecordFromTable(ref assetInfo, "SELECT AssetID FROM Assets WHERE AssetNumber='" +
                                        EscapeSql(assetNumber) + "' AND ModelNumber='" + EscapeSql(modelNumber) + "'", CommandBehavior.Default);
            if (assetInfo.Rows.Count == 0)
            {
                Interaction.MsgBox("Asset not found in local file: " + assetNumber + " (" + modelNumber + ")", MsgBoxStyle.Exclamation,
                               "Check Station Asset Utility");
                return false;
            }
            long assetID = long.Parse(assetInfo.Rows[0]["AssetID"].ToString());

            DataTable charInfo = new DataTable();
            trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID, CommandBehavior.Default);
            if (charInfo.Rows.Count == 0)
            {
                // Need to insert record into database
                // Query an empty record into the table
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE NULL=NULL", CommandBehavior.Default);
                DataRow charRecord = charInfo.NewRow();
                charRecord["AssetID"] = assetID;
                charRecord["DateCharacterized"] = DateTime.Now;
                charInfo.Rows.Add(charRecord);
                if (trans.InsertRecordToTable(charInfo, "CharDataInfo") != 1)
                {
                    Interaction.MsgBox("Failed to insert record in CharDataInfo", MsgBoxStyle.Critical, "Station Database Error");
                    return false;
                }
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID, CommandBehavior.Default);
            }
            else
            {
                // Update the record in database with current characterization time
                if (trans.UpdateRecordInTable("CharDataInfo", "DateCharacterized='" + DateTime.Now + "'", "InfoID=" + charInfo.Rows[0]["InfoID"]) != 1)
                {
                    Interaction.MsgBox("Failed to update date characterized", MsgBoxStyle.Critical, "Station Database Error");
                    return false;
                }
            }
            if (charInfo.Rows.Count == 0)
            {
                Interaction.MsgBox("Characterization Info not available for AssetID " + assetID, MsgBoxStyle.Exclamation,
                                   "Insert/Update Failed");
                return false;
            }
            long infoID = long.Parse(charInfo.Rows[0]["InfoID"].ToString());

            // Store characterization data
            DataTable charDataTable = new DataTable();
            trans.QueryRecordFromTable(ref charDataTable, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.Default);
            int freqListCount = 0;
            foreach (decimal m in freqList)
            {
                // Decimal frequencies are stored as double.
                double freq = (double)m;
                DataRow row = charDataTable.NewRow();
                row["Frequency"] = freq;
                row["Magnitude"] = magnitudeList[freqListCount];
                row["InfoID"] = infoID;
                int parameterCount = 1;
                // List k, counted from 1, fills column Parameterk at the current index; an empty
                // list leaves its column unset but still uses up its number. Example with three
                // lists, the second empty: Parameter1 and Parameter3 are filled, Parameter2 is
                // not. Each non-empty list needs at least as many entries as freqList.
                foreach (var parameterList in parameterLists)
                {
                    if (parameterList.Count != 0)
                    {
                        row["Parameter" + parameterCount] = parameterList[freqListCount];
                    }
                    ++parameterCount;
                }
                charDataTable.Rows.Add(row);
                ++freqListCount;
            }
            trans.DeleteCharData(infoID);  // clear history first
            if (trans.InsertRecordToTable(charDataTable, "CharData") != freqList.Count)
            {
                Interaction.MsgBox("All characterization data was not added!", MsgBoxStyle.Critical, "Contact Support Group");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Like SaveCharacterizationMultiColumns, but rows come from a frequency-to-magnitude
        /// dictionary and the CharDataInfo record is tied to a fixed AssetID instead of one looked
        /// up from Assets.
        /// </summary>
        private bool SaveCharacterizationMultiColumnsOutOfLimits(string assetNumber, string modelNumber, Dictionary<double, double> readings, List<List<string>> parameterLists)
        {
            // Fixed key: the Assets table is not queried, so assetNumber and modelNumber play no
            // part in the save.
            long assetID = 9999;  // Assuming the characterization data we are dealing with are out of frequency limits

            DataTable charInfo = new DataTable();
            trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID, CommandBehavior.Default);
            if (charInfo.Rows.Count == 0)
            {
                // Need to insert record into database
                // Query an empty record into the table
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE NULL=NULL", CommandBehavior.Default);
                DataRow charRecord = charInfo.NewRow();
                charRecord["AssetID"] = assetID;
                charRecord["DateCharacterized"] = DateTime.Now;
                charInfo.Rows.Add(charRecord);
                if (trans.InsertRecordToTable(charInfo, "CharDataInfo") != 1)
                {
                    Interaction.MsgBox("Failed to insert record in CharDataInfo", MsgBoxStyle.Critical, "Station Database Error");
                    return false;
                }
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID, CommandBehavior.Default);
            }
            else
            {
                // Update the record in database with current characterization time
                if (trans.UpdateRecordInTable("CharDataInfo", "DateCharacterized='" + DateTime.Now + "'", "InfoID=" + charInfo.Rows[0]["InfoID"]) != 1)
                {
                    Interaction.MsgBox("Failed to update date characterized", MsgBoxStyle.Critical, "Station Database Error");
                    return false;
                }
            }
            if (charInfo.Rows.Count == 0)
            {
                Interaction.MsgBox("Characterization Info not available for AssetID " + assetID, MsgBoxStyle.Exclamation,
                                   "Insert/Update Failed");
                return false;
            }
            long infoID = long.Parse(charInfo.Rows[0]["InfoID"].ToString());

            DataTable charDataTable = new DataTable();

            // Store characterization data
            trans.QueryRecordFromTable(ref charDataTable, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.Default);
            int index = 0;
            // index counts entries in the dictionary's enumeration order and picks the matching
            // entry of each parameter list.
            foreach (var entry in readings)
            {
                DataRow row = charDataTable.NewRow();
                row["Frequency"] = entry.Key;
                row["Magnitude"] = entry.Value;
                row["InfoID"] = infoID;
                int parameterCount = 1;
                foreach (var parameterList in parameterLists)
                {
                    if (parameterList.Count != 0)
                    {
                        row["Parameter" + parameterCount] = parameterList[index];
                    }
                    ++parameterCount;
                }
                charDataTable.Rows.Add(row);
                ++index;
            }
            trans.DeleteCharData(infoID);  // clear history first
            // Success requires one inserted row per dictionary entry.
            if (trans.InsertRecordToTable(charDataTable, "CharData") != readings.Count)
            {
                Interaction.MsgBox("All characterization data was not added!", MsgBoxStyle.Critical, "Contact Support Group");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Stores SourceCal results as one CharData row per measured frequency, replacing the
        /// asset's previous rows. Unlike the other save methods, an empty frequency list returns
        /// false, which SourceCal turns into an exception.
        /// </summary>
        private bool SaveCharacterizationFile(string assetNumber, string modelNumber, List<double> freqsList, List<decimal> synthSetPowerListLow, List<decimal> synthSetPowerListHigh, List<decimal> pwrMeterReadingsListLow, List<decimal> pwrMeterReadingsListHigh)

        {
            if (freqsList.Count == 0)
            {
                return false;
            }

            DataTable assetInfo = new DataTable();
            trans.QueryRecordFromTable(ref assetInfo, "SELECT AssetID FROM Assets WHERE AssetNumber='" + EscapeSql(assetNumber) + "' AND ModelNumber='" + EscapeSql(modelNumber) + "'", CommandBehavior.Default);
            if (assetInfo.Rows.Count == 0)
            {
                MessageBox.Show("Asset not found in local file: " + assetNumber + " (" + modelNumber + ")", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            long assetID = Convert.ToInt64(assetInfo.Rows[0]["AssetID"]);

            DataTable charInfo = new DataTable();
            trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            if (charInfo.Rows.Count == 0)
            {
                // Need to insert record into database
                // Query an empty record into the table
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE NULL=NULL", CommandBehavior.Default);
                DataRow charRecord = charInfo.NewRow();
                charRecord["AssetID"] = assetID;
                charRecord["DateCharacterized"] = DateTime.Now;
                charInfo.Rows.Add(charRecord);
                if (trans.InsertRecordToTable(charInfo, "CharDataInfo") != 1)
                {
                    MessageBox.Show("Failed to insert record in CharDataInfo", "Station Database Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
                charInfo = new DataTable();
                trans.QueryRecordFromTable(ref charInfo, "SELECT * FROM CharDataInfo WHERE AssetID=" + assetID.ToString(), CommandBehavior.Default);
            }
            else
            {
                // Update the record in database with current characterization time
                if (trans.UpdateRecordInTable("CharDataInfo", "DateCharacterized='" + DateTime.Now.ToString(locale) + "'", "InfoID=" + charInfo.Rows[0]["InfoID"]) != 1)
                {
                    MessageBox.Show("Failed to update date characterized", "Station Database Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }
            }
            if (charInfo.Rows.Count == 0)
            {
                MessageBox.Show("Characterization Info not available for AssetID " + assetID, "Insert/Update Failed", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            long infoID = long.Parse(charInfo.Rows[0]["InfoID"].ToString());

            // Store characterization data
            DataTable charDataTable = new DataTable();
            trans.QueryRecordFromTable(ref charDataTable, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.Default);
            for (int myCount = 0; myCount < freqsList.Count; myCount++)
            {
                DataRow row = charDataTable.NewRow();
                // Columns are reused: Frequency is the MHz test point, Magnitude and
                // EffectiveEfficiency the generator settings of passes 0 and 1, CalibrationFactor
                // and Phase the meter readings of passes 0 and 1. Each list is read at the same
                // index, so all five must be at least as long as freqsList.
                row["Frequency"] = freqsList[myCount];
                row["Magnitude"] = synthSetPowerListLow[myCount];
                row["EffectiveEfficiency"] = synthSetPowerListHigh[myCount];
                row["CalibrationFactor"] = pwrMeterReadingsListLow[myCount];
                row["Phase"] = pwrMeterReadingsListHigh[myCount];
                row["InfoID"] = infoID;
                charDataTable.Rows.Add(row);
            }
            // Every earlier row for this InfoID is removed so only this run's points remain.
            trans.DeleteCharData(infoID);  // clear history first
            if (trans.InsertRecordToTable(charDataTable, "CharData") != freqsList.Count)
            {
                MessageBox.Show("All characterization data was not added!", "Contact Support Group", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. AB'C
        /// becomes AB''C; null stays null, which string concatenation then treats as empty.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Chooses the branch from the value converted to Hz; a value of 1000 Hz or less is
        /// returned unchanged with its original units.
        /// </summary>
        private void ConvertToDecimalizedUnits(decimal frequency, InstrumentObject.FrequencyUnit units, ref decimal newFrequency, ref InstrumentObject.FrequencyUnit newUnits)
        {
            if (InstrumentObject.ConvertToHertz(frequency, units) > 1000)
            {
                newFrequency = frequency / 1000;
                newUnits = InstrumentObject.FrequencyUnit.kHz;
            }
            else if (InstrumentObject.ConvertToHertz(frequency, units) > 1000000)
            {
                newFrequency = frequency / 1000000;
                newUnits = InstrumentObject.FrequencyUnit.MHz;
            }
            else if (InstrumentObject.ConvertToHertz(frequency, units) > 1000000000)
            {
                newFrequency = frequency / 1000000000;
                newUnits = InstrumentObject.FrequencyUnit.GHz;
            }
            else
            {
                newFrequency = frequency;
                newUnits = units;
            }
        }

        private void ReportActivity(string message)
        {
            // Appends one line and moves the caret to the end so the box scrolls to the newest
            // message.
            log.txtActivity.Text += (message + System.Environment.NewLine);
            log.txtActivity.SelectionStart = log.txtActivity.TextLength;
            log.txtActivity.ScrollToCaret();
            // Lets the window repaint while the long blocking instrument and dialog calls run on
            // the same thread.
            Application.DoEvents();

        }

        /// <summary>
        /// Error variant: same append and scroll, then changes the colour of the whole text box,
        /// not just the new line, and the colour stays for later messages.
        /// </summary>
        private void ReportActivity(string message, Color txtColor, bool boldFont)
        {
            log.txtActivity.Text += (message + System.Environment.NewLine);
            log.txtActivity.SelectionStart = log.txtActivity.TextLength;
            log.txtActivity.ScrollToCaret();
            log.txtActivity.ForeColor = txtColor;
            if (boldFont)
            {
                // Bold is applied to the log window's font and is not reset afterwards.
                log.Font = new Font(log.Font, FontStyle.Bold);
            }

            Application.DoEvents();
        }

        private void ReportProgress(int value)
        {
            // The value is wrapped in a one-element object array, which the delegate receives as
            // its state argument.
            object[] args = { value };
            progressReporter(args);
        }

        //Method to load a csv file into Array,  hopefully load all record into Memory (about 65 record with 3 column)
        public string[,] LoadCSVFile(System.String fileName)
        {
            // Reads a whole CSV into a rows-by-columns string array sized from the line count and
            // the first line's field count, using a plain comma split with no handling of quoted
            // fields. An empty file throws IndexOutOfRangeException at the first-line access, a
            // later line with fewer fields throws at the copy, and extra fields are dropped.
            string incomingCSVFile = System.IO.File.ReadAllText(fileName);
            // Turning every LF into CR means CRLF becomes two CRs; the split below then drops the
            // empty pieces. Example: 'F,CF\r\n1,99\r\n' becomes 'F,CF\r\r1,99\r\r' and splits into
            // two lines.
            incomingCSVFile = incomingCSVFile.Replace('\n', '\r');  //split error happens if not doing this

            string[] CSVLines;   // Create array to store each record
            int myYMax;             // Determine max column number in the table
            int myXMax;             // Determine max row number in the table
            string[] values;        // Create array to store the column values
            int myXcount;           // Create a counter value
            int myYcount;           // Create a counter value
            string[,] TheCSVArray;   // Create an array to store the return value

            CSVLines = incomingCSVFile.Split(new char[] { '\r' }, StringSplitOptions.RemoveEmptyEntries); //Split the incoming file into rooms 
            myXMax = CSVLines.Length;             // total number of record
            // The column count comes from the first line only.
            myYMax = CSVLines[0].Split(',').Length; // total number of columns in the table

            // Create our array
            TheCSVArray = new string[myXMax, myYMax];

            // Write records contents into table
            for (myXcount = 0; myXcount < myXMax; myXcount++)
            {
                // Put Column out
                values = CSVLines[myXcount].Split(',');
                for (myYcount = 0; myYcount < myYMax; myYcount++)
                {
                    // Throws IndexOutOfRangeException when this line has fewer fields than the
                    // first.
                    TheCSVArray[myXcount, myYcount] = values[myYcount];
                }
            }
            // Return our future array.
            return TheCSVArray;
        }
    } // END public class Characterization
} // END namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
