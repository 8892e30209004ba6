using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.PowerMeter;
using Rendalor.Instrument.SignalGenerator;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
using MatrixLibrary;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    public class Common : GenericTestClass
    {
        public const int GHZ = 1000000000;
        public const int MHZ = 1000000;
        public const int KHZ = 1000;

        // Declare Database encapsulated / abstracted identifiers
        public const string TABLEKEYFREQUENCY = "Parameter1";

        public const string TABLEKEYUNCERTAINTY = "TestPointUncertainty";
        public const string TABLEKEYTESTSPECUPPERLIMIT = "TestPointTestSpecUpperLimit";
        public const string TABLEKEYTESTSPECLOWERLIMIT = "TestPointTestSpecLowerLimit";
        public const string TABLEKEYSALESSPECUPPERLIMIT = "TestPointSalesSpecUpperLimit";
        public const string TABLEKEYSALESSPECLOWERLIMIT = "TestPointSalesSpecLowerLimit";

        // Declare internal data identifiers
        public const string STATION_CHARACTERIZATION_LOC = "StationData.mdb";

        private readonly long[] m_selectedTestID;
        private readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName = string.Empty;
        protected CultureInfo locale = CultureInfo.InvariantCulture;

        // define symbol identifiers to use in the stimulus field
        public enum SLine_PresetPreTasks : ulong
        {
            None = 0, // Ensure that there are no presets performed before executing VNA preset
            All = ulong.MaxValue // Set all possible pre-conditions prior to preset
        }

        // Define symbol identifiers to use in the stimulus field
        public enum SLine_PresetPostTasks : ulong
        {
            None = 0, // Ensure post-preset pre-conditions are not performed
            SetAutoIFCalStateToOFF = 1,
            SetFactoryRcvrCalStateToOFF = 16,
            SetFactoryRFCalStateToOFF = 256,
            All = ulong.MaxValue // Set all possible post preset tasks
        }

        // SLine-/110 VNA: Query 'IDN' response
        // Parameters are
        // MANUFACTURER_NAME,MODEL_NUMBER,SERIAL_NUMBER,BOOT_VERSION,FIRMWARE_VERSION
        public enum SLine_SLInfo : ulong
        {
            SL_MFG = 0,
            SL_MODEL = 1,
            SL_SERNO = 2,
            SL_SFPSWVER = 3,
            SL_FWVER = 4
        }

        // Power levels that are valid for ShockLine VNA uses
        public enum PowerLevel : int
        {
            LOW = 980,
            HIGH = 990,
            DEFAULT = -999
        }

        public Common(long[] selectedTestID, Adapter databaseAdapter, string pipeName) : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }
        // If any class overrides the Dispose() then
        // The override should always call base.Dispose()
        // using base.Dispose() will ensure that critical
        // resources are cleaned up even if the test does not
        // do a clean exit.
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        // Verify that Power sensor is calibrated if not then instruct user to
        // perform zero/cal on PowerSensor
        // if zeroing and calibration is already performed recently display the results of last
        // measurement, cache is expired in 30 Min
        protected bool VerifySensorCalibration(IPowerMeter powerMeter, PowerMeter_Base.SensorPort sensorPort)
        {
            if (IsSimulationMode)
                return true;

            string zeroCalFilePath = Path.Combine(ATEDataFolder, "Sensor" + sensorPort.ToString() + "CalDate.txt");
            var showZeroCalMsg = true;
            var UpdateZeroCalText = false;
            var lastZeroCalDate = new DateTime(1899, 12, 31);
            var dateTimofLastZeroCal = new DateTime(1899, 12, 13);
            var fpart = 0.0;

            // The cache file is read only when the meter already reports the sensor as calibrated
            // and zeroed. Otherwise showZeroCalMsg stays true and a zero/cal is always requested.
            if (powerMeter.GetSensorCalState(sensorPort) == PowerMeter_Base.SensorCalibrationState.CALIBRATED && powerMeter.GetSensorZeroState(sensorPort) == 0)
            {
                if (File.Exists(@zeroCalFilePath))
                {
                    StreamReader objreadertxt = null;
                    try
                    {
                        objreadertxt = File.OpenText(zeroCalFilePath);
                        lastZeroCalDate = Convert.ToDateTime(objreadertxt.ReadLine(), locale);
                        // The cached date only skips the mandatory prompt when it is today. A cal
                        // from a previous day forces a new one.
                        showZeroCalMsg = !(DateTime.Compare(lastZeroCalDate.Date, DateTime.Now.Date) == 0);
                        dateTimofLastZeroCal = Convert.ToDateTime(objreadertxt.ReadLine(), locale);
                        var dbl = (DateTime.Now - dateTimofLastZeroCal).TotalMinutes;
                        fpart = Math.Truncate(dbl);
                        // Once more than 29 whole minutes have passed since the second stamp, the
                        // optional Yes/No/Cancel prompt appears. The stamp is rewritten below,
                        // which restarts the 30 minute window.
                        if (fpart > 29.0 && !showZeroCalMsg)
                            UpdateZeroCalText = true;
                    }
                    catch (Exception ex)
                    {
                        // A missing or unreadable line is logged, and the flags keep the values
                        // they had, so a failure on the first line still leaves the mandatory
                        // prompt on.
                        ReportActivity("Error reading date time stamp of last sensor zero/cal date: " + ex.Message);
                    }
                    finally
                    {
                        if (objreadertxt != null)
                        {
                            objreadertxt.Close();
                            objreadertxt = null;
                        }
                    }
                }
            }

            // When neither prompt is shown, UserChoice stays Cancel and falls into the skip
            // branch. That is valid here because Cancel only aborts when a prompt was actually
            // shown.
            MsgBoxResult UserChoice = MsgBoxResult.Cancel;
            if (showZeroCalMsg)
            {
                UserChoice = ShowExecMessage(@"Power sensor zero/cal must be performed before proceeding to the test." + Environment.NewLine + Environment.NewLine + "Power sensor zero/cal last performed: " + lastZeroCalDate + Environment.NewLine + Environment.NewLine + 
                                             "Connect Sensor at Port-" + sensorPort.ToString() + " to 50 MHz calibrator port of Power Meter for zero/calibration.", MsgBoxStyle.OkCancel, 0L);
            }

            if (UpdateZeroCalText)
            {
                UserChoice = ShowExecMessage(@"Power sensor zero/cal is not required." + Environment.NewLine + Environment.NewLine +
                                             "Power sensor zero/cal last performed: " + lastZeroCalDate + Environment.NewLine + Environment.NewLine + "Select 'YES' or enter key to proceed directly to test." + Environment.NewLine + Environment.NewLine +
                                             "You may choose to optionally perform zero/cal before proceeding to the test." + Environment.NewLine + Environment.NewLine +
                                             "To force a new zero/cal connect sensor at Port-" + sensorPort.ToString() + " to 50 MHz calibrator port of Power Meter and select 'NO'", MsgBoxStyle.YesNoCancel, 0L);
            }

            if (showZeroCalMsg || UpdateZeroCalText)
            {
                if (UserChoice == MsgBoxResult.Cancel)
                    return false;
            }

            bool isNewZeroCalRequired = false;
            // Ok comes from the mandatory prompt and No from the optional one. Both lead to zero
            // followed by a 1 mW cal.
            if (UserChoice == MsgBoxResult.Ok || UserChoice == MsgBoxResult.No)
            {
                ReportActivity("Test operator selected option to perform Power Sensor Zero/Cal...");
                ReportActivity("Please wait about 20 seconds to complete zeroing and 1 mW calibration of Power Sensor at Port-"+ sensorPort.ToString()+"...");
                ReportActivity("Begin Sensor Zero...");
                powerMeter.Zero(sensorPort);
                ReportActivity("Sensor Zero is complete...");
                ReportActivity("Begin Sensor 1mW-Cal...");
                powerMeter.Calibrate0dBm(sensorPort);
                ReportActivity("Sensor 1mW-Cal is complete...");
                isNewZeroCalRequired = true;
                lastZeroCalDate = DateAndTime.Now;
            }
            else
            {
                ReportActivity("Skipping zero/cal of Sensor at Port-" + sensorPort.ToString() + ". Power sensor Zero/Cal last performed: " + lastZeroCalDate);
                if (!UpdateZeroCalText)
                    ReportActivity(@"Next request for optional user forced Zero-Cal will appear in " + (30 - fpart) + " Minutes...");
                else
                    ReportActivity(@"Next request for optional user forced Zero-Cal will appear in 30 Minutes...");

                // Choosing Yes on the optional prompt still rewrites the file, so the prompt will
                // not appear again for another 30 minutes.
                if (UpdateZeroCalText)
                    isNewZeroCalRequired = true;
            }

            if (isNewZeroCalRequired)
            {
                StreamWriter objwritertxt = null;
                try
                {
                    objwritertxt = File.CreateText(zeroCalFilePath);
                    // The first line is the date of the last real zero/cal. The second is when the
                    // prompt timer was last reset. Both are written with locale so that
                    // Convert.ToDateTime can read them back.
                    objwritertxt.WriteLine(lastZeroCalDate.ToString(locale));
                    objwritertxt.WriteLine(DateTime.Now.ToString(locale));
                }
                catch (Exception ex)
                {
                    ReportError("Error saving date time stamp of current sensor zero/cal: " + ex.Message);
                    return false;
                }
                finally
                {
                    if (objwritertxt != null)
                    {
                        objwritertxt.Close();
                        objwritertxt = null;
                    }
                }
            }
            return true;
        }

        // To adjust the start-stop frequency we need to first know which value is smaller, once we determine,
        // we need to adjust accordingly. If we change the smaller mumber first the instrument will error out
        protected bool SetShocklineStartStopFrequencies(Rendalor_MS46000x device, int channel, decimal startFreqHz, decimal stopFreqHz)
        {
            // The start frequency can never be greater than or equal to stop frequency
            if (startFreqHz >= stopFreqHz)
                return false;

            // compare the hz values to know which one to adjust first
            var currentStopFreqHz = device.GetStopFreq(channel);
            // The start can never exceed the current stop. When the new stop is not above the
            // current one, the start goes down first; otherwise the stop goes up first.
            if (stopFreqHz <= currentStopFreqHz)
            {
                device.SetStartFreq(channel, startFreqHz);
                device.SetStopFreq(channel, stopFreqHz);
            }
            else
            {
                device.SetStopFreq(channel, stopFreqHz);
                device.SetStartFreq(channel, startFreqHz);
            }

            return true;
        }

        protected bool IsDutSweeping(Rendalor_MS46000x device, int channel, int marker, int delayBetweenMeasMsec)
        {
            // get the marker value
            device.SetMarkerToPeak(marker);
            var markerY1 = device.GetMarkerY(channel, marker);

            // slight delay
            Thread.Sleep(delayBetweenMeasMsec);

            device.SetMarkerToPeak(marker);
            var markerY2 = device.GetMarkerY(channel, marker);

            // A single pair of equal readings could happen by chance, so a third reading is taken.
            // Only three identical peak values count as "not sweeping". The third read does not
            // move the marker to the peak again.
            if (markerY1 == markerY2)
            {
                Thread.Sleep(delayBetweenMeasMsec);
                if (markerY1 == device.GetMarkerY(channel, marker))
                    return false;
            }

            return true;
        }

        // extract frequency value from database
        protected decimal GetFrequencyInHertz(ref decimal frequency, DataRow testSpecs, string freqType)
        {
            frequency = System.Convert.ToDecimal(testSpecs[freqType]);
            InstrumentObject.FrequencyUnit freqUnitHz;
            // note that discrete point frequency param1 uses Unit as opposed to start/stop frequency legacy parameters use Units e.g. testSpecs("Parameter1Unit") , testSpecs("StartFreqUnits")
            if (freqType.Contains("Parameter"))
                freqUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs[freqType + "Unit"]), true);
            else
                freqUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs[freqType + "Units"]), true);
            var frequencyHz = InstrumentObject.ConvertToHertz(frequency, freqUnitHz);

            return frequencyHz;
        }

        // Check DUT (VNA) operating temperature, wait for specified timeout and re-read until temperature limit is met
        protected bool CheckDutTemperature(Rendalor_MS46000x device, double temperatureLimitLower, double temperatureLimitUpper, int timeOutInMinutes)
        {
            double currentDeviceTemperature = default;
            long timeoutCounter = 0;
            ReportActivity("Checking DUT temperature. Please wait...");
            currentDeviceTemperature = device.GetInternalTemperature();
            ReportActivity("DUT temperature is " + currentDeviceTemperature.ToString("0.00") + " LCL: " + temperatureLimitLower.ToString("0.00") + " UCL:" + temperatureLimitUpper.ToString("0.00"));
            // The first pass reads without waiting. After that the loop polls every 10 s, and each
            // pass adds one to timeoutCounter.
            do
            {
                if (timeoutCounter > 0L)
                    Thread.Sleep(10000);
                currentDeviceTemperature = device.GetInternalTemperature();
                timeoutCounter += 1L;
                // Each count stands for 10 s. For example, 5 minutes allows 30 passes, and the
                // 31st pass fails even if that reading is in range.
                if (timeoutCounter * 10L > timeOutInMinutes * 60)
                {
                    ReportError("Failed to reach required temperature between " + temperatureLimitLower + " and " + temperatureLimitUpper + " degC after " + timeOutInMinutes + " minutes... the temperature reported is: " + currentDeviceTemperature + " degC");
                    return false;
                }
                // Every 6 passes, which is about once a minute, the reading is logged again.
                if (timeoutCounter % 6L == 0L)
                    ReportActivity("DUT temperature is " + currentDeviceTemperature.ToString("0.00") + " LCL: " + temperatureLimitLower.ToString("0.00") + " UCL:" + temperatureLimitUpper.ToString("0.00"));
            }
            while (!(currentDeviceTemperature >= temperatureLimitLower && currentDeviceTemperature <= temperatureLimitUpper));

            // A count of 1 means the very first loop reading was already in range.
            if (timeoutCounter == 1L)
                ReportActivity("DUT is at required temperature between " + temperatureLimitLower + " and " + temperatureLimitUpper + " degC on initial reading. The temperature reported is: " + currentDeviceTemperature + " degC");
            else
                ReportActivity("DUT reached required temperature between " + temperatureLimitLower + " and " + temperatureLimitUpper + " degC in " + timeoutCounter * 10L + " Seconds... the temperature reported is: " + currentDeviceTemperature + " degC");
            return true;
        }

        // Communication with DUT is done as VNA type object, if the test needs to be performed under DUT user mode then close VNA object and re-open in DUT mode in your test
        protected void ReturnVNAToContinuousSweepCloseDUTSession(ref Rendalor_MS46000x device, int channel = 1)
        {
            if (device is not null)
            {
                if (device.IsSessionOpen)
                {
                    // Continuous_Sweep leaves the sweep running continuously, while
                    // TurnOffVnaAndClose uses Hold and switches the RF off.
                    device.SetHoldFunction(channel, VectorNetworkAnalyzer_Base.HoldMode.Continuous_Sweep);
                    device.CloseSession();
                }
                device = null;
            }
        }

        // After performing measurement (or test) we must close the VNA session otherwise it will occupy the instrument resource
        // In general we turn off the power sweep on any active trace that was used within the test and close the session
        protected void TurnOffVnaAndClose(ref Rendalor_MS46000x device, int channel = 1)
        {
            if (device is not null)
            {
                if (device.IsSessionOpen)
                {
                    device.SetHoldFunction(channel, VectorNetworkAnalyzer_Base.HoldMode.Hold);
                    device.SetHoldModeRfState(InstrumentObject.State.OFF);
                    device.CloseSession();
                }
                device = null;
            }
        }

        // Check the directory of the VNA object for the preinstalled Smartcal file, if the file exists you should be able to recall the setup from this instrument object.
        public static bool FileExists(Rendalor_MS46000x device, string pathVNA, string fileNameVNA)
        {
            var sicalData = false;

            string vnaDirectory = Path.Combine(pathVNA, fileNameVNA);
            var returnVNAdirectory = device.GetDirectoryCatalog(vnaDirectory);

            // get the directory after the file name is within
            returnVNAdirectory = returnVNAdirectory.Replace(vnaDirectory, "");

            // confirm the path contains your SmartCal file
            if (returnVNAdirectory.Contains(fileNameVNA))
                sicalData = true;

            return sicalData;
        }

        // Sort option from database
        public string SortOption(string optionsInstalled)
        {
            // turn string into list to perform the ordered sort
            List<string> optionList = new List<string>(Strings.Split(optionsInstalled, ",", -1, 0));
            frmSetOptions.OptionSort(ref optionList);

            // restructure string from list
            var orderedOptionList = string.Join(", ", optionList);

            return orderedOptionList;
        }

        // Perform SLine VNA preset operation and set one or more optional post-condition tasks post preset
        protected void PerformPresetWithCond(Rendalor_MS46000x device, ulong preConditions, ulong postConditions)
        {
            // Any pre-condition bit is rejected, because only None is valid.
            if ((preConditions & Convert.ToUInt64(SLine_PresetPreTasks.All)) == Convert.ToUInt64(SLine_PresetPreTasks.None))
            {
                // only legal stimulus pre-condition — wait then proceed to preset
                System.Threading.Thread.Sleep(50);
                ReportActivity("Prepare for preset no pre-conditions set prior to preset ");
            }
            else
            {
                throw new ArgumentException("Incorrect assignment on stimulus field for DUT preset pre-conditions please contact test engineering support");
            }

            ReportActivity("Please wait resetting DUT to default setup...");
            device.SendWriteOPCCommand(":SYSTem:PRESet");
            // The sleep after the OPC-synchronized preset allows time before the post-preset cal
            // state changes are sent.
            Thread.Sleep(1500);

            // Factory Cal states must be OFF to query trace values
            if ((postConditions & Convert.ToUInt64(SLine_PresetPostTasks.SetAutoIFCalStateToOFF)) == Convert.ToUInt64(SLine_PresetPostTasks.SetAutoIFCalStateToOFF))
            {
                ReportActivity("Post preset condition set: Auto If calibration state = OFF");
                device.SetIfCalState(InstrumentObject.State.OFF);
                System.Threading.Thread.Sleep(250);
            }

            if ((postConditions & Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRcvrCalStateToOFF)) == Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRcvrCalStateToOFF))
            {
                ReportActivity("Post preset condition set: Factory receiver calibration state = OFF");
                device.SetFactoryReceiverCalState(InstrumentObject.State.OFF);
                System.Threading.Thread.Sleep(250);
            }

            if ((postConditions & Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRFCalStateToOFF)) == Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRFCalStateToOFF))
            {
                ReportActivity("Post preset condition set: Factory RF-Calibration state = OFF");
                device.SetFactoryRFCalState(InstrumentObject.State.OFF);
                System.Threading.Thread.Sleep(250);
            }


            // Validates stimulus fields assignment code for post preset tasks is working as expected, Verify expected post presets were performed.
            var expectedAllPostPresets = Convert.ToUInt64(SLine_PresetPostTasks.SetAutoIFCalStateToOFF) + Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRcvrCalStateToOFF) + Convert.ToUInt64(SLine_PresetPostTasks.SetFactoryRFCalStateToOFF);
            // Masking against the known bits must match masking against All. Any bit other than 1,
            // 16 or 256 makes the two differ and throws. Example: a postConditions value of 2
            // gives 0 against 2.
            if (Convert.ToUInt64(postConditions & Convert.ToUInt64(expectedAllPostPresets)) != Convert.ToUInt64(postConditions & Convert.ToUInt64(SLine_PresetPostTasks.All)))
            {
                throw new ArgumentException("Incorrect assignment on stimulus field for DUT preset post-conditions. Please contact test engineering support");
            }
        }



        protected virtual void SetDUTStartStopFrequenciesDataPoints(Rendalor_MS46000x device, DataRow testSpecs, int channel, long sweepPointsCount)
        {
            decimal freqStart = System.Convert.ToDecimal(testSpecs["StartFreq"]);
            InstrumentObject.FrequencyUnit freqUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs["StartFreqUnits"]), true);
            var freqStartHz = InstrumentObject.ConvertToHertz(freqStart, freqUnitHz);

            decimal freqStop = System.Convert.ToDecimal(testSpecs["StopFreq"]);
            InstrumentObject.FrequencyUnit freqStopUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs["StopFreqUnits"]), true);
            var freqStopHz = InstrumentObject.ConvertToHertz(freqStop, freqStopUnitHz);

            // Validate inputs
            if (freqStartHz >= freqStopHz)
                throw new ArgumentException("Error setting DUT start-stop frequencies and sweep data points. Requested start frequency is greater than or equal to requested stop frequency. Please contact test engineering support");

            // Validate start freq is less than stop freq, else swap order of set operation
            // automation command will throw an error if start is greater than current stop, just swap order
            ReportActivity("Setting Start frequency to " + freqStart + " " + testSpecs["StartFreqUnits"] + "Stop Frequency to " + freqStop + " " + testSpecs["StopFreqUnits"]);
            var currentStopFreqHz = device.GetStopFreq(channel);
            // The sweep point count is read from channel 1 no matter which channel is passed in.
            var currentSweepPoints = device.GetSweepPoint(1);
            if (freqStopHz <= currentStopFreqHz)
            {
                device.SetStartFreq(channel, freqStartHz);
                device.SetStopFreq(channel, freqStopHz);
            }
            else
            {
                device.SetStopFreq(channel, freqStopHz);
                device.SetStartFreq(channel, freqStartHz);
            }

            // Only set sweep points if needed, this way we don't have to take the sweep time penalty
            if (currentSweepPoints != sweepPointsCount && sweepPointsCount > 1L)
            {
                ReportActivity("Set sweep data points = " + sweepPointsCount + "...");
                device.SetSweepPoint(sweepPointsCount);
            }
            else
            {
                ReportActivity("Skip setting of sweep data points current DUT sweep data points = " + currentSweepPoints + "...");
            }

            // Wait till sweep parameters are changed, add additional time if testing or extended range frequencies
            WaitForSweepTableRecalculation(sweepPointsCount, "Please wait recalculating sweep table after setting start-stop frequencies and or new sweep points count...");
        }


        protected virtual void SetDUTStartStopFrequenciesDataPoints(Rendalor_MS46000x device, DataRow testSpecs, decimal startFrequency, decimal stopFrequency, int channel, long sweepPointsCount)
        {
            InstrumentObject.FrequencyUnit freqUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs["StartFreqUnits"]), true);
            var freqStartHz = InstrumentObject.ConvertToHertz(startFrequency, freqUnitHz);

            InstrumentObject.FrequencyUnit freqStopUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(testSpecs["StopFreqUnits"]), true);
            var freqStopHz = InstrumentObject.ConvertToHertz(stopFrequency, freqStopUnitHz);

            // Validate inputs
            if (freqStartHz >= freqStopHz)
                throw new ArgumentException("Error setting DUT start-stop frequencies and sweep data points. Requested start frequency is greater than or equal to requested stop frequency.");

            // Validate start freq is less than stop freq, else swap order of set operation
            // automation command will throw an error if start is greater than current stop, just swap order
            ReportActivity("Setting Start frequency to " + startFrequency + " " + testSpecs["StartFreqUnits"] + ", Stop Frequency to " + stopFrequency + " " + testSpecs["StopFreqUnits"]);
            var currentStopFreqHz = device.GetStopFreq(channel);
            var currentSweepPoints = device.GetSweepPoint(1);
            if (freqStopHz <= currentStopFreqHz)
            {
                device.SetStartFreq(channel, freqStartHz);
                device.SetStopFreq(channel, freqStopHz);
            }
            else
            {
                device.SetStopFreq(channel, freqStopHz);
                device.SetStartFreq(channel, freqStartHz);
            }

            // Only set sweep points if needed, this way we don't have to take the sweep time penalty
            if (currentSweepPoints != sweepPointsCount && sweepPointsCount > 1L)
            {
                ReportActivity("Set sweep data points = " + sweepPointsCount + "...");
                device.SetSweepPoint(sweepPointsCount);
            }
            else
            {
                ReportActivity("Skip setting of sweep data points current DUT sweep data points = " + currentSweepPoints + "...");
            }

            // Wait till sweep parameters are changed, add additional time if testing or extended range frequencies
            WaitForSweepTableRecalculation(sweepPointsCount, "Please wait recalculating sweep table after setting start-stop frequencies and or new sweep points count...");
        }

        // Set DUT sweep frequency to a list of discrete frequencies
        // Start Frequency = first data point, Stop frequency = last data point given Sweep count is equal to number of data points
        protected virtual void SetDUTDiscreteFrequencyList(Rendalor_MS46000x device, DataRow basicSettings, DataTable discreteList, int channel, long sweepPointsCountExpected, string freqParamKey = TABLEKEYFREQUENCY)
        {
            decimal freqStop = System.Convert.ToDecimal(basicSettings["StopFreq"]);
            InstrumentObject.FrequencyUnit freqStopUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(basicSettings["StopFreqUnits"]), true);
            var freqStopHz = InstrumentObject.ConvertToHertz(freqStop, freqStopUnitHz);

            // Allow for test where data points and start, stop frequency is supplied, in which case database discrete list is only used to report measured data
            // To determine expected number of data points found within the table.
            SetDUTStartStopFrequenciesDataPoints(device, basicSettings, channel, 0L);

            // Set DUT list from discrete frequency table
            ReportActivity("Setting up discrete frequency table on DUT...");
            // The expected count must match the number of table points at or below the stop
            // frequency. If it does not, an OperationCanceledException is thrown before the DUT
            // list is written.
            var discreteFreqPointsMHz = GetSpecDataTableFrequencyListMHz(discreteList, freqStopHz, (int)sweepPointsCountExpected);
            device.SetDiscreteFrequencyListMHz(discreteFreqPointsMHz, (int)sweepPointsCountExpected);
        }

        // Set DUT sweep frequency to a list of discrete frequencies
        // Start Frequency = first point, Stop frequency = last point given Sweep count is equal to number of data points
        protected virtual void SetDUTDiscreteFrequencyList(Rendalor_MS46000x device, DataRow basicSettings, DataTable discreteList, decimal startFrequency, decimal stopFrequency, int channel, int sweepPointsCountExpected, string freqParamKey = TABLEKEYFREQUENCY)
        {
            InstrumentObject.FrequencyUnit freqStopUnitHz = (InstrumentObject.FrequencyUnit)Enum.Parse(typeof(InstrumentObject.FrequencyUnit), System.Convert.ToString(basicSettings["StopFreqUnits"]), true);
            var freqStopHz = InstrumentObject.ConvertToHertz(stopFrequency, freqStopUnitHz);

            // Need to set number of data points for recalculating sweep table, set to zero first to suppress recalculation
            // Allow for test where number of data points is supplied, in which case database discrete list is only used to report measured data
            // To determine expected number of data points found within the table.
            SetDUTStartStopFrequenciesDataPoints(device, basicSettings, startFrequency, stopFrequency, channel, 0L);

            // Set DUT list from discrete frequency table
            ReportActivity("Setting up discrete frequency table on DUT...");
            var discreteFreqPointsMHz = GetSpecDataTableFrequencyListMHz(discreteList, freqStopHz, sweepPointsCountExpected);
            device.SetDiscreteFrequencyListMHz(discreteFreqPointsMHz, sweepPointsCountExpected);
        }


        // Set DUT sweep frequency to a list of discrete frequencies, leaving out table points below the start frequency
        // The expected reported test points count is decremented by the number of test points found below the start frequency.
        protected virtual void SetDUTDiscreteFrequencyListFilterLow(Rendalor_MS46000x device, DataRow basicSettings, DataTable discreteList, decimal startFrequency, decimal stopFrequency, int channel, int sweepPointsCountExpected, string freqParamKey = TABLEKEYFREQUENCY)
        {
            // First set the DUT sweep start and stop frequency, sweep data points are not set here.
            SetDUTStartStopFrequenciesDataPoints(device, basicSettings, startFrequency, stopFrequency, channel, 0L);

            // Set DUT list from discrete frequency table
            ReportActivity("Setting up discrete frequency table on DUT...");

            // Keep only table points between start and stop frequency, and adjust the number of points expected to be measured.
            var discreteFreqPointsMHz = GetSpecDataTableFrequencyListMHzFilterLow(discreteList, startFrequency * MHZ, stopFrequency * MHZ, ref sweepPointsCountExpected);

            // If the first table point differs from the start frequency, set the DUT start frequency to the first table point
            if (startFrequency != discreteFreqPointsMHz.ElementAt(0))
            {
                device.SetStartFreq(discreteFreqPointsMHz.ElementAt(0) * MHZ);
                // 1 * KHZ is used here only as 1000 ms.
                Thread.Sleep(1 * KHZ);
            }

            // Set DUT discrete frequency list
            device.SetDiscreteFrequencyListMHz(discreteFreqPointsMHz, sweepPointsCountExpected);
        }

        // Set DUT sweep frequency to a list of discrete frequencies
        // Start Frequency = first point, Stop frequency = last point given Sweep count is equal to number of data points
        protected virtual void SetDUTDiscreteFrequencyList(Rendalor_MS46000x device, DataRow basicSettings, DataTable discreteList, int channel, decimal stopFrequency, long sweepPointsCountExpected, string freqParamKey = TABLEKEYFREQUENCY)
        {
            // Need to set number of data points for recalculating sweep table, set to zero first to suppress recalculation
            // Allow for test where number of data points is supplied, in which case database discrete list is only used to report measured data
            // To determine expected number of data points found within the table.
            decimal freqStart = System.Convert.ToDecimal(basicSettings["StartFreq"]);
            SetDUTStartStopFrequenciesDataPoints(device, basicSettings, freqStart, stopFrequency, channel, 0L);

            // Set DUT list from discrete frequency table
            ReportActivity("Setting up discrete frequency table on DUT...");
            var discreteFreqPointsMHz = GetSpecDataTableFrequencyListMHz(discreteList, stopFrequency * MHZ, (int)sweepPointsCountExpected);
            device.SetDiscreteFrequencyListMHz(discreteFreqPointsMHz, (int)sweepPointsCountExpected);
        }

        // Setup the VNA selecting one trace and layout format, enter the specific Parameter response thus S11 set the DUT dB magnitude as default and single trace layout
        // then 1-Row 1-Column sweep type.
        protected void SetDUTSngTraceLayoutFormatSParamResponse(Rendalor_MS46000x device, string sParamResponse, VectorNetworkAnalyzer_Base.DisplayType traceFormat, string userMsgTraceFormat)
        {
            ReportActivity("Setting DUT: trace count = 1, trace layout = 1-Row 1-Col, format = " + userMsgTraceFormat + ", S - Param = " + sParamResponse);
            device.SetTraceCount(1, 1);
            device.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1);
            Thread.Sleep(100);
            device.SetActiveTrace(1, 1);
            Thread.Sleep(100);

            // If S-Param is set to skip then don't set anything
            if (!sParamResponse.ToUpper(locale).Contains("SKIP"))
            {
                // If the S is missing from the S-Param (S-param cell = 11, 12, 21, 22)
                if (!sParamResponse.Contains("S"))
                    sParamResponse = "S" + sParamResponse;
                device.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParamResponse));
            }

            device.SetTraceFormat(1, traceFormat);
        }


        // Setup the VNA specifying the trace, vertical Reference level and position and Y axis scale resolution in dB
        protected void SetDUTRefPosRefLevYScaleRes(Rendalor_MS46000x device, int refPosition, float refLevel, float yScaleResolution)
        {
            ReportActivity("Setting DUT: Reference position to graticule " + refPosition + ", Reference Level = " + refLevel + " dB, Y Scale resolution = " + yScaleResolution + " dB...");
            device.SetTraceReferencePosition(1, 1, refPosition);
            Thread.Sleep(100);
            device.SetTraceReferenceLevel(1, 1, refLevel);
            Thread.Sleep(100);
            device.SetTracePerDivScale(1, 1, yScaleResolution);
            Thread.Sleep(100);
        }

        // Overloaded version of set the position, offset and scale resolution on VNA when active trace is in dual graphic mode
        protected void SetDUTRefPosRefLevYScaleResOnDualTraceType(Rendalor_MS46000x device, int refPositionTrace1, float refLevelTrace1, float yScaleResolutionTrace1, int refPositionTrace2, float refLevelTrace2, float yScaleResolutionTrace2)
        {
            ReportActivity("Setting magnitude upper trace: Reference position to graticule " + refPositionTrace1 + ", Reference Level = " + refLevelTrace1 + " dB, Y Scale resolution = " + yScaleResolutionTrace1 + " dB...");
            device.SetTraceReferencePosition(1, 1, refPositionTrace1);
            device.SetTraceReferenceLevel(1, 1, refLevelTrace1);
            device.SetTracePerDivScale(1, 1, yScaleResolutionTrace1);
            ReportActivity("Setting phase lower trace: Reference position to graticule " + refPositionTrace2 + ", Reference Level = " + refLevelTrace2 + " deg, Y Scale resolution = " + yScaleResolutionTrace2 + " deg...");
            device.SetTraceReferencePositionLowerOnDual(1, 1, refPositionTrace2);
            device.SetTraceReferenceLevelLowerOnDual(1, 1, refLevelTrace2);
            device.SetTracePerDivScaleLowerOnDual(1, 1, yScaleResolutionTrace2);
        }

        // Set the IF Bandwidth pass in the database IFBW to set
        protected virtual void SetDUTIFBW(Rendalor_MS46000x device, long IFBW)
        {
            var IFBWPresetSetting = device.GetIFBW(1);
            // When the IFBW already matches, the set and the recalculation wait are both skipped.
            if (IFBWPresetSetting == IFBW)
            {
                ReportActivity("Skip setting DUT IF Bandwidth, IFBW is already at " + IFBW + " Hz...");
            }
            else
            {
                var sweepPointsCount = device.GetSweepPoint(1);
                ReportActivity("Setting DUT IF Bandwidth to " + IFBW + " Hz...");
                device.SetIFBW(1, (long)IFBW);
                WaitForSweepTableRecalculation(sweepPointsCount, "Please wait recalculating sweep table after setting IF Bandwidth...");
            }
        }

        // DUT power levels Low and High are given as discrete key values rather than dBm values
        protected bool IsPowerLevelLowHighOption(int powerValue)
        {
            return powerValue == (int)PowerLevel.HIGH || powerValue == (int)PowerLevel.LOW;
        }

        // Set the DUT port 1 power state per the test specifications, Low and High Power state
        protected void SetDUTPowerState(Rendalor_MS46000x device, int numericKeyValue)
        {
            if (numericKeyValue == (int)PowerLevel.HIGH)
            {
                ReportActivity("Setting DUT power to 'HIGH' state");
                device.SetPortPowerState(1, Rendalor_MS46000x.SourcePowerState.HIGH);
            }
            else if (numericKeyValue == (int)PowerLevel.LOW)
            {
                ReportActivity("Setting DUT power to 'LOW' state");
                device.SetPortPowerState(1, Rendalor_MS46000x.SourcePowerState.LOW);
            }
        }

        // Wait till sweep parameters are changed, add additional time if testing or extended range frequencies.
        protected void WaitForSweepTableRecalculation(long sweepPointsCount, string userMsg)
        {
            ReportActivity(userMsg);
            Thread.Sleep(1500);
            if (sweepPointsCount > 201L)
            {
                // This only adds time above 201 points. For example, 1001 points gives 200 + 10 +
                // 200 = 410 ms on top of the 1.5 s. The division is integer division.
                Thread.Sleep(200 + System.Convert.ToInt32(System.Convert.ToDouble(10L + sweepPointsCount / 5L)));
            }
        }

        // Set the DUT port power, or the Low/High power state, or leave the default power setting
        protected void SetDUTPower(Rendalor_MS46000x device, int channel, int portNumber, double power, bool isSegmented)
        {
            // Check if power is set to low/high state, if power setting = Default power then no power setting will be performed
            if (IsPowerLevelLowHighOption((int)power))
            {
                SetDUTPowerState(device, (int) power);
            }
            else if ((int)power != (int)PowerLevel.DEFAULT)
            {
                ReportActivity("Setting DUT Port " + portNumber + " Power to " + power + " dBm...");
                if (isSegmented == true)
                    device.SetPowerLevelFSEGM(channel, portNumber, (float)power);
                else
                    device.SetPortPower(channel, portNumber, power);
            }
            else
            {
                ReportActivity("Test will be run at default ALC setting of ShockLine VNA...");
            }
        }

        // Get Shockline Information for Model Serial Number etc.
        protected void GetConnectedShockLineInformation(Rendalor_MS46000x device, out string[] slVNAInfo)
        {
            ReportActivity("Query ShockLine VNA for Model Serial Number etc....");
            var responseReadyForParsingIdn = string.Empty;
            device.IdentityQuery(ref responseReadyForParsingIdn);
            slVNAInfo = new string[responseReadyForParsingIdn.Split(',').Length];
            slVNAInfo = responseReadyForParsingIdn.Split(',');
        }

        // Assemble the VNA's SMARTCAL filename which is automatically stored after completion of
        // SMARTCAL, The filename is equivalent to the format where the "REPLACEME string is utilized to represent the VNA that was utilized to generated the file. the string can be replaced with information from the query string.
        // "REPLACEME_" + deviceInfo.SerialNumber + ".Factory"
        protected string GetSmartCalFileName(Rendalor_MS46000x device, string smartCalFileName, out string slVNASerialNumber)
        {
            string[] slVNAInfo;

            // Get DUT type for calibration purpose
            GetConnectedShockLineInformation(device, out slVNAInfo);
            // Index 2 of the comma-separated IDN reply. A reply with fewer than 3 fields throws
            // here.
            slVNASerialNumber = slVNAInfo[(int)SLine_SLInfo.SL_SERNO].ToString(locale);
            // The smartCalFileName parameter is reused to hold the result. The file name combines
            // the station-level devInfo and the VNA serial number.
            smartCalFileName = smartCalFileName.Replace("REPLACEME", ModelNumberWithoutCM(devInfo.ModelNumber.ToString()) + "_" + devInfo.SerialNumber.ToString() + "_VNA" + slVNAInfo[(int)SLine_SLInfo.SL_SERNO]);
            return smartCalFileName;
        }

        protected void SetLimitLines(Rendalor_MS46000x device, int channel, decimal[] startFreqInHzArr, decimal[] stopFreqInHzArr, double[] X1Y1LimitLine, double[] X2Y2LimitLine, string scaleAndLimitLineUnits)
        {
            var X1Y1 = 0.0;
            var X2Y2 = 0.0;

            decimal sfreq = 0;
            decimal stopfreq = 0;
            decimal sfreqMHz = 0;
            decimal stopfreqMHz = 0;
            string fStr = "";

            for (int i = 0, loopTo = startFreqInHzArr.Length - 1; i <= loopTo; i++)
            {
                sfreq = startFreqInHzArr[i];
                stopfreq = stopFreqInHzArr[i];

                sfreqMHz = sfreq / MHZ;
                stopfreqMHz = stopfreq / MHZ;

                fStr = sfreqMHz.ToString() + " to " + stopfreqMHz.ToString() + " MHz...";

                ReportActivity("Add Segment Upper range: " + fStr);
                X1Y1 = X1Y1LimitLine[i];
                X2Y2 = X2Y2LimitLine[i];
                ReportActivity("Set Segment limits: " + X1Y1.ToString() + " to " + X2Y2.ToString() + scaleAndLimitLineUnits);
                device.AddLimitSegmentUpper(channel, sfreq, stopfreq, X1Y1, X2Y2);
                // The lower segment mirrors the upper one around zero. For example, a spec of 0.5
                // gives an upper limit of 0.5 and a lower limit of -0.5 across the segment.
                X1Y1 = -X1Y1;
                X2Y2 = -X2Y2;

                ReportActivity("Add Segment Lower range: " + fStr);
                ReportActivity("Set Segment limits: " + X1Y1.ToString() + " to " + X2Y2.ToString() + scaleAndLimitLineUnits);
                device.AddLimitSegmentLower(channel, sfreq, stopfreq, X1Y1, X2Y2);
            }
        }

        protected void LimitLineFreqSegments(string[] specs, string[] freqSegmentsInGHz, out decimal[] startFreqInHz, out decimal[] stopFreqInHz, out double[] X1Y1LimitLine, out double[] X2Y2LimitLine)
        {
            int upperBoundY = specs.GetUpperBound(0);

            startFreqInHz = new decimal[upperBoundY + 1];
            stopFreqInHz = new decimal[upperBoundY + 1];
            X1Y1LimitLine = new double[upperBoundY + 1];
            X2Y2LimitLine = new double[upperBoundY + 1];

            int freqCount = 0;
            for (int i = 0, loopTo = startFreqInHz.Length - 1; i <= loopTo; i++)
            {
                // Each spec consumes two GHz values, start then stop, so freqSegmentsInGHz needs
                // twice as many entries as specs. For example, "1","2","2","4" with two specs
                // gives 1–2 GHz and 2–4 GHz. Both ends of a segment get the same limit.
                startFreqInHz[i] = Convert.ToDecimal(freqSegmentsInGHz[freqCount]) * GHZ;
                X1Y1LimitLine[i] = Convert.ToDouble(specs[i]);
                X2Y2LimitLine[i] = Convert.ToDouble(specs[i]);
                freqCount += 1;
                stopFreqInHz[i] = Convert.ToDecimal(freqSegmentsInGHz[freqCount]) * GHZ;
                freqCount += 1;
            }
        }

        protected void GetFormattedSweepFrequencyValuesAndSingleDataOnActiveTrace(Rendalor_MS46000x device, int channel, int numberOfdataPointsExpected, out double[] sweepfreqValues, out double[] visibleDataOnActiveTrace)
        {
            ReportActivity("Retrieving sweep frequency values and current trace data..");
            sweepfreqValues = device.GetSweepFrequencyValues(channel, numberOfdataPointsExpected);
            string description = "";
            visibleDataOnActiveTrace = device.GetTraceData(1, numberOfdataPointsExpected, ref description);
        }

        protected List<decimal> GetSpecDataTableFrequencyListMHz(DataTable discreteList, decimal stopfrequencyHz, int sweepPointsCountExpected)
        {
            List<decimal> customFreqPointsMHz = new List<decimal>();

            // frequency data above the stop frequency that the DUT is sweeping is dropped
            foreach (DataRow row in discreteList.Rows)
            {
                decimal dataPoint = new decimal(0);
                var frequencyResultInHz = GetFrequencyInHertz(ref dataPoint, row, TABLEKEYFREQUENCY);
                // Points above the stop are dropped silently, but points below the start are kept.
                if (frequencyResultInHz <= stopfrequencyHz)
                {
                    customFreqPointsMHz.Add(frequencyResultInHz / MHZ);
                }
            }

            // verify number of points downloaded from database matches number expected
            if (sweepPointsCountExpected != customFreqPointsMHz.Count)
            {
                throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine + "expected number of Points = " + sweepPointsCountExpected + ", DataTable Points = " + customFreqPointsMHz.Count);
            }
            return customFreqPointsMHz;
        }

        protected List<decimal> GetSpecDataTableFrequencyListMHzFilterLow(DataTable discreteList, decimal startfrequencyHz, decimal stopfrequencyHz, ref int sweepPointsCountExpected)
        {
            List<decimal> customFreqPointsMHz = new List<decimal>();

            // Must keep track of unsupported frequencies found otherwise test counts will not map
            int unSupportedFreqCount = 0;

            // frequency data outside the start to stop frequency range that the DUT is sweeping is dropped
            foreach (DataRow row in discreteList.Rows)
            {
                decimal dataPoint = new decimal(0);
                var frequencyResultInHz = GetFrequencyInHertz(ref dataPoint, row, TABLEKEYFREQUENCY);
                // Points above the stop are dropped without being counted, while points below the
                // start are subtracted from the expected count, so only the expected count for the
                // low side has to agree.
                if (startfrequencyHz <= frequencyResultInHz && frequencyResultInHz <= stopfrequencyHz)
                {
                    customFreqPointsMHz.Add(frequencyResultInHz / MHZ);
                }
                else if (startfrequencyHz > frequencyResultInHz)
                {
                    // track frequencies below the start frequency
                    unSupportedFreqCount += 1;
                }
            }

            // remove test points we dumped out of the custom frequency point list to ensure counts are correctly mapped
            sweepPointsCountExpected -= unSupportedFreqCount;

            // verify the number of points downloaded from database matches number expected
            if (sweepPointsCountExpected != customFreqPointsMHz.Count)
            {
                throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine + "expected number of Points = " + sweepPointsCountExpected + ", DataTable Points = " + customFreqPointsMHz.Count);
            }

            return customFreqPointsMHz;
        }

        protected void GetSpecDataTable(Adapter dbAdapter, ref DataTable discreteFreqTable)
        {
            ReportActivity("Loading discrete frequency and specification table...");
            // A false result from GetTestPoints or an empty table both throw, so callers never
            // receive an empty table.
            if (!dbAdapter.GetTestPoints(ref discreteFreqTable, testID))
            {
                ReportError("Failed to connect to Database and retrieve discrete datapoint table.");
                throw new NullReferenceException("Failed to connect to Database and retrieve discrete datapoint table.");
            }

            // validate result
            if (discreteFreqTable.Rows.Count == 0)
            {
                throw new NullReferenceException("Discrete tests points available for test in database. Please contact test engineering support");
            }
        }

        // Get test point count, start frequency and compute stop frequency from the discrete values reported from DUT
        protected decimal GetTestPointsCountStartAndStopFrequency(Rendalor_MS46000x device, DataTable discreteList, ref int testPointsCount, ref decimal startFrequency)
        {
            decimal stopFrequency;

            try
            {
                ReportActivity("Reading Start Frequency...");
                startFrequency = device.GetStartFreq(1);
                ReportActivity("Reported Start Frequency is: " + startFrequency / MHZ + " MHz...");
                ReportActivity("Reading Stop Frequency...");
                stopFrequency = device.GetStopFreq(1);
                ReportActivity("Reported Stop Frequency is: " + stopFrequency / MHZ + " MHz...");

                // Models 122 and 322 reporting a 40 GHz stop frequency are tested up to 43.5 GHz from 1 MHz
                if (devInfo.ModelNumber.Contains("122") || devInfo.ModelNumber.Contains("322"))
                {
                    if (stopFrequency / MHZ == 40000)
                    {
                        stopFrequency = 43500m * MHZ;
                        ReportActivity("Reassign stop frequency to be used for this test = " + (stopFrequency / MHZ) + " MHz...");
                    }

                    ReportActivity("Reassign start frequency to be used for this test = 1 MHz...");
                    startFrequency = 1 * MHZ;
                }

                // Only model series 522 and 524 may report 300 kHz start frequency, their start frequency is then set to 50 kHz
                if (startFrequency / MHZ == 0.3m)
                {
                    if (devInfo.ModelNumber.Contains("522") || devInfo.ModelNumber.Contains("524"))
                    {
                        ReportActivity("Initially set DUT start frequency to 50 kHz...");
                        startFrequency = 50.00m * KHZ;
                    }
                    else
                    {
                        throw new DataException("The DUT returned 300 kHz as the current start frequency after preset." + Environment.NewLine + "The model number returned by DUT is: " + devInfo.ModelNumber + Environment.NewLine + "This does not match expectation, only model series MS46522x and MS46524x should return 300 kHz start frequency");
                    }
                }

                ReportActivity("Computing number of test points...");
                decimal frequenciesWithinRange = new decimal(0);
                foreach (DataRow specRow in discreteList.Rows)
                {
                    var frequencyWithinRangeHz = GetFrequencyInHertz(ref frequenciesWithinRange, specRow, TABLEKEYFREQUENCY);
                    // The frequency compared here is the hertz result, so it lines up with
                    // stopFrequency whatever unit the table uses. Counting
                    // stops at the first point above the stop, so the rows must be in ascending
                    // order. testPointsCount is incremented from the caller's value, not reset.
                    if (frequencyWithinRangeHz > stopFrequency)
                        break;
                    testPointsCount += 1;
                }

                return stopFrequency;
            }
            catch (Exception ex)
            {
                ReportError("Error computing number of test points and stop frequency: " + ex.Message);
                // Any failure returns 0 as the stop frequency, so callers need to check for that
                // value.
                return new decimal(0);
            }
        }

        // Check the measured data from Measurement trace is in table, read the upper and lower limits into two different arrays
        // and perform comparison. Result will be true if all test data is below the upper limits and above the lower limits
        protected int CheckPassFailUsingDataTableUpperLowerLimits(DataTable testSpecs, string frequencyKey, string upperSpecKey, string lowerSpecKey, string specUnits, double[] sweepfreqPoints, double[] testData, out double[] upperSpec, out double[] lowerSpec)
        {
            // result is defaulted to unchecked value
            const int uncheckedCase = -1;
            const int failCase = 0;
            int result = uncheckedCase;

            // initialize memory requirement for comparison to minimize resizing of arrays.
            int numSweepFreqPoints = sweepfreqPoints.GetUpperBound(0);
            // Entries for sweep points that no table row matched stay at 0.0 in both output
            // arrays.
            upperSpec = new double[numSweepFreqPoints + 1];
            lowerSpec = new double[numSweepFreqPoints + 1];

            // get each test spec and compare with its equivalent test data within the same domain row format, only break when sweep data points are exhausted
            double testResult;
            int index = 0;

            foreach (DataRow row in testSpecs.Rows)
            {
                decimal freqPointData = new decimal(0);
                var freqDataPointInHz = GetFrequencyInHertz(ref freqPointData, row, frequencyKey);

                // A row is used only when its frequency is at or above the next unmatched sweep
                // point and not beyond the last sweep point. Table rows below the sweep are
                // skipped, and the index moves on only when a row matches.
                if (freqDataPointInHz >= System.Convert.ToDecimal(sweepfreqPoints[index]) && (Decimal)sweepfreqPoints[sweepfreqPoints.GetUpperBound(0)] >= freqDataPointInHz)
                {
                    // verify the frequencies are matching to ensure a flawless spec-data matching this is included to unearth vulnerability within the comparison method
                    // this should not trigger unless large defects are found 
                    if (Convert.ToInt64(freqDataPointInHz) != Convert.ToInt64(sweepfreqPoints[index]))
                    {
                        throw new Exception("Error processing pass/fail test point frequency does not match DUT sweep data point frequency. Please contact test engineering support");
                    }


                    testResult = testData[index];
                    upperSpec[index] = System.Convert.ToDouble(row[upperSpecKey]);
                    lowerSpec[index] = System.Convert.ToDouble(row[lowerSpecKey]);

                    // The upper and lower checks are independent and strict, so a value equal to a
                    // limit passes.
                    if (testResult > upperSpec[index])
                    {
                        // update result to be false, meaning failed..
                        result = failCase;
                        ReportError(Convert.ToInt64(sweepfreqPoints[index]) / 1000000L + " MHz data point is out of tolerance on upper limit, upper test limit is: " + upperSpec[index] + " " + specUnits + " test result is: " + testResult + " " + specUnits);
                    }

                    if (testResult < lowerSpec[index])
                    {
                        // update result to be false, meaning failed..
                        result = failCase;
                        ReportError(Convert.ToInt64(sweepfreqPoints[index]) / 1000000L + " MHz data point is out of tolerance on lower limit, lower test limit is: " + lowerSpec[index] + " " + specUnits + " test result is: " + testResult + " " + specUnits);
                    }

                    index += 1;

                    // The loop stops once every sweep point has been paired. Extra table rows
                    // after that point are ignored.
                    if (index > sweepfreqPoints.GetUpperBound(0))
                        break;
                }
            }

            // The result stays -1 when every compared point is within limits, or when nothing was
            // compared. It is 0 if any point failed, so a caller cannot tell a pass from an
            // unchecked run by this value alone.
            return result;
        }

        // Compute the peak to peak data from the measured trace using the InflectionMethod algorithm
        protected void ComputePeakToPeakRippleInflectionMethod(double[] freqPoints, double[] traceData, ref double peaktoPeakRipple, ref double offsetAtpeaktoPeakRipple, ref double peaktoPeakRippleFreq)
        {
            double prevPoint = 0.0;
            double point, nxtPoint, firstdatapoint;
            double lastdatapt = 0.0;

            int pltlast = 0;
            int pointNum = 1;
            int maxPoints = 0;
            int minPoints = 0;
            bool isEquivalentValues = false;

            var peakInflectionPoint = new List<double>();
            var peakInflectionPointFreq = new List<double>();

            firstdatapoint = traceData[0];

            // Iterate through the data looking for inflection points.
            // i.e. where the data is on its way up a peak or on its way down into a trough.


            int i;
            // Only the points from index 1 to Length - 2 are checked, because each one needs a
            // neighbour on both sides. A trace with fewer than 3 points finds no inflections, and
            // an empty trace throws at traceData[0].
            for (i = 1; i < traceData.Length - 1; i++)
            {
                point = traceData[i];
                nxtPoint = traceData[i + 1];

                // check if there are equivalent values consecutively these could be 3 or 4 points
                if (nxtPoint.Equals(point))
                {
                    pointNum += 1;
                    // determine if there are more than or equal to three consecutive equivalent values
                    if (pointNum > 2)
                    {
                        ReportActivity("Multiple equivalent consecutive data points located. The value: " + point + " dB, found at " + freqPoints[i] + " MHz, and " + freqPoints[i + 1] + " MHz" + Environment.NewLine + "Number of equivalent consecutive points in this grouping = " + pointNum + ", DUT Model: " + devInfo.ModelNumber + ", Serial Number:  " + devInfo.SerialNumber);
                    }
                    else
                    {
                        ReportActivity("A pair of equivalent consecutive data points located. The value: " + point + " dB, found at " + freqPoints[i] + " MHz, and " + freqPoints[i + 1] + " MHz" + Environment.NewLine + "Number of equivalent consecutive points in this grouping = " + pointNum + ", DUT Model: " + devInfo.ModelNumber + ", Serial Number:  " + devInfo.SerialNumber);
                    }

                    if (isEquivalentValues == false)
                    {
                        pltlast = i - 1;
                    }

                    isEquivalentValues = true;
                }
                else
                {
                    if (isEquivalentValues)
                    {
                        // When the run ends, the point before the plateau is used as the previous
                        // value. A plateau that rises and then falls is therefore still counted as
                        // one hump.
                        prevPoint = traceData[pltlast];
                        isEquivalentValues = false;
                        pointNum = 1;
                    }
                    else
                    {
                        prevPoint = traceData[i - 1];
                    }
                }

                // The comparisons are strict, so a point that equals either neighbour is never
                // counted as a hump or a dip.
                if (point > prevPoint && point > nxtPoint)
                {
                    // Is hump
                    peakInflectionPoint.Add(point);
                    peakInflectionPointFreq.Add(freqPoints[i]);
                    maxPoints += 1;
                }

                if (point < prevPoint && point < nxtPoint)
                {
                    // Is dip
                    peakInflectionPoint.Add(point);
                    peakInflectionPointFreq.Add(freqPoints[i]);
                    minPoints += 1;
                }

                // This ends as the last interior point, traceData[Length - 2], and not the final
                // sample.
                lastdatapt = traceData[i];
            }


            ReportActivity("Total number of peaks detected = " + maxPoints + ", Total number of troughs detected = " + minPoints);

            // If the result is only one single hump or a dip, can't think as ripple and return
            if (peakInflectionPoint.Count < 3)
            {
                if (peakInflectionPoint.Count > 0)
                    peaktoPeakRippleFreq = peakInflectionPointFreq[System.Convert.ToInt32(peakInflectionPoint.Count / 2)];

                switch (peakInflectionPoint.Count)
                {
                    case 2:
                        // one hump and one dip
                        peaktoPeakRipple = Math.Abs(peakInflectionPoint[0] - peakInflectionPoint[1]);
                        offsetAtpeaktoPeakRipple = (peakInflectionPoint[0] + peakInflectionPoint[1]) / 2.0;
                        break;
                    case 1:
                        // single hump or dip, compared to the mean of first and last data point
                        peaktoPeakRipple = Math.Abs((firstdatapoint + lastdatapt) / 2.0 - peakInflectionPoint[0]);
                        offsetAtpeaktoPeakRipple = (firstdatapoint + lastdatapt) / 2.0;
                        break;
                    default:
                        // no inflection points found
                        peaktoPeakRipple = 0.030d;
                        offsetAtpeaktoPeakRipple = 0.010d;
                        break;
                }

                return;
            }

            // Each interior extreme is measured against the mean of its two neighbours, and the
            // largest deviation wins. Example: the sequence -1, -0.4, -1.2 gives |(-1 + -1.2)/2 -
            // (-0.4)| = 0.7. The ref inputs act as the starting maximum, so the caller's initial
            // value matters.
            for (i = 1; i < peakInflectionPoint.Count - 1; i++)
            {
                var diffResult = Math.Abs((peakInflectionPoint[i - 1] + peakInflectionPoint[i + 1]) / 2.0 - peakInflectionPoint[i]);
                if (diffResult > peaktoPeakRipple)
                {
                    peaktoPeakRipple = diffResult;
                    // The offset is the midpoint between the mean of the neighbours and the
                    // extreme itself.
                    offsetAtpeaktoPeakRipple = ((peakInflectionPoint[i - 1] + peakInflectionPoint[i + 1]) / 2.0 + peakInflectionPoint[i]) / 2.0;
                    peaktoPeakRippleFreq = peakInflectionPointFreq[i];
                }
            }
        }


        // Iterate until the value returns what is reasonably close to peak to peak ripple.
        // difference between result and peak to peak ripple within 0.001 or when iterating 1000 times
        protected double IterateRippleToReflectionCoefficient(double peakToPeakRipple)
        {
            // initial reference attenuation to iterate from
            double initialPeakRippleAtten = peakToPeakRipple / 2.0d;
            var initialCheck = initialPeakRippleAtten;
            // Lower bound of gamma, taken from half the ripple. For example, 1 dB of ripple gives
            // half 0.5 dB and 1 - 10^(-0.025), which is about 0.0559.
            var unmatched = 1 - Math.Pow(10, -1 * initialPeakRippleAtten / 20.0);

            // Upper bound of the search
            var matched = Math.Pow(10, initialCheck / 20.0) - 1;
            double gamma, x, y, curLength, iterationError;

            // Initial value in the center.
            gamma = (unmatched + matched) / 2.0d;
            iterationError = 1.0d;

            // Bisection between the two bounds stops once the ripple built from gamma is within
            // 0.001 of the target, or after 1000 passes (1 * KHZ is used only as the count). If
            // the limit is reached, the current midpoint is returned without any sign that it did
            // not converge.
            for (int iterationCounter = 0; Math.Abs(iterationError) > 0.001d && iterationCounter < 1 * KHZ; iterationCounter++)
            {
                // For 0 < gamma < 1, x is the dB loss at |gamma - 1| and y the dB loss at |gamma +
                // 1|. Their difference is the ripple that this gamma would give.
                x = -20.0d * Math.Log10(Math.Abs(gamma - 1)); // loss of front to back
                y = -20.0d * Math.Log10(Math.Abs(gamma + 1)); // loss of back to front
                curLength = Math.Abs(x - y);
                iterationError = curLength - peakToPeakRipple;

                // A computed ripple that is too small means gamma is too low, so the lower bound
                // moves up. Otherwise the upper bound moves down.
                if (iterationError < 0.0d)
                {
                    // Raise the lower level.
                    unmatched = gamma;
                    // Shift the M
                    gamma = (unmatched + matched) / 2.0d;
                }
                else
                {
                    // Lower the upper level.
                    matched = gamma;
                    // Shift the M
                    gamma = (unmatched + matched) / 2.0d;
                }
            }

            return gamma;
        }

        // Least squares fit of the real and imaginary trace data, the ripple is reported as 10 log((a/2)^2 + (b/2)^2)
        // this method is performed as precursor to peak to peak algorithm
        protected double ComputeLeastSquaresCorrectedResult(double[] real, double[] imag)
        {
            // Code utilizes Matrix library
            var A = new Matrix(real.Length, 3);
            var Y = new Matrix(real.Length, 3);
            // The loop stops at Length - 2, so the last sample is never written and its row in A
            // and Y stays as the matrix default.
            for (int loopCounter = 0; loopCounter < real.Length - 1; loopCounter++)
            {
                A[loopCounter, 0] = 1.0d;
                A[loopCounter, 1] = real[loopCounter];
                A[loopCounter, 2] = imag[loopCounter];
                // Each row fits r² + i² = c0 + a·r + b·i, which is the circle equation. X[1] and
                // X[2] are a and b, and (a/2, b/2) is the centre of the fitted circle.
                Y[loopCounter, 0] = Math.Pow(real[loopCounter], 2.0) + Math.Pow(imag[loopCounter], 2.0);
            }

            var B = Matrix.Transpose(A);
            // Normal equations give X = (AᵀA)⁻¹AᵀY. Y has three columns, but only column 0 is
            // filled, and only column 0 of X is read.
            var X = Matrix.Multiply(Matrix.Multiply(Matrix.Inverse(Matrix.Multiply(B, A)), B), Y);
            double loadCorrectionA = X[1, 0];
            double loadCorrectionB = X[2, 0];
            // 10·log10 of the squared centre distance, reported as a magnitude. For example, a =
            // 0.2 and b = 0 give a centre at 0.1 and 20 dB.
            var LSCorrectedReportRipple = Math.Abs(10.0d * Math.Log10(Math.Pow(loadCorrectionA / 2.0d, 2.0) + Math.Pow(loadCorrectionB / 2.0d, 2.0)));
            return LSCorrectedReportRipple;
        }


        // takes number of points and a smoothing point value determines the percentage required  to meet the desired smoothing amount
        protected float ComputeSmoothingPercentageFromSmoothingPoints(int sweepPoints, int numberOfSmoothingPointsRequired)
        {
            int expectedSmoothMinValueAmongPoints = numberOfSmoothingPointsRequired;
            double smoothingPercent = 0.0d;

            // round an odd number of smoothing points up to the next even number by adding one
            if (numberOfSmoothingPointsRequired % 2 != 0)
            {
                expectedSmoothMinValueAmongPoints = numberOfSmoothingPointsRequired + 1;
            }

            // A sweepPoints value of zero divides to infinity, its reciprocal becomes 0, and the
            // method returns 0 %.
            smoothingPercent = Convert.ToDouble(sweepPoints) / Convert.ToDouble(expectedSmoothMinValueAmongPoints);
            // take the reciprocal and round to the 4th decimal result.
            smoothingPercent = 1.0d / smoothingPercent;
            smoothingPercent = Math.Round(smoothingPercent, 4);
            smoothingPercent = 100.0d * smoothingPercent;
            return (float)smoothingPercent;
        }
    }
}
