/*
 * Runs three calibration routines on a vector network analyzer, each driven by a comma-separated
 * stimulus string and by rows read from the test database. Each public method takes the same path:
 * fetch the spec row, parse the stimulus fields by position, open an instrument session, delete
 * any earlier calibration file, set up sweep, traces, power and calibration type, guide the
 * operator through the calibration standards, compute the coefficients and save a file. All three
 * share the members devInfo, adapter, testID and locale, along with the prompt, progress and
 * reporting helpers from Common. A thread abort gives UserCancelled, any other exception gives
 * TestFailed, and the finally block always hands the instrument to a teardown helper. Otherwise
 * the result depends only on whether the instrument reports calibration ON.
 */
using System;
using System.Data;
using System.IO;
using System.Threading;
using Microsoft.VisualBasic;

using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNACustomerVerificationTestLibrary
{
    /// <summary>
    /// Calibration steps for the customer verification library. The constructor forwards its
    /// arguments to Common and turns off the license requirement for these tests.
    /// </summary>
    internal class Calibration : Common
    {
        /// <summary>
        /// Copies of the constructor arguments, kept alongside the ones passed to the base. The
        /// test methods below read devInfo, adapter and testID rather than these fields.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;
        public Calibration(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {

            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
            // Calibration tests here run with the license requirement switched off.
            SetIsLicenseRequired(false);
        }

        /// <summary>
        /// Only forwards to the base, so any cleanup specific to this class has to be added before
        /// that call.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            // if adapter and connection are disposed call Common Code
            base.Dispose(isDisposing);
        }

        /// <summary>
        /// Full two-port SOLT calibration that uses a discrete frequency list built from database
        /// test points. The order is thru, open/short on both ports, load on both ports, then
        /// isolation. The calibration file is saved before the state is checked, and the method
        /// returns the int value of a ReturnCode.
        /// </summary>
        public int Full2PortCalManual()
        {
            // Every path that reaches a return assigns rc first, so callers never see this
            // starting value.
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.UserCancelled;
            // Stays null until the driver object is built, so the finally block may receive null
            // when the failure happens earlier.
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                //Get Specifications from Database (Test Table and DUT Table)
                DataRow dutSpecsRow = default(DataRow);
                // Returns null when the spec row can't be read; the throw is caught below and
                // reported as TestFailed with this message.
                dutSpecsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (dutSpecsRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                //Parse Stimulas
                string[] parameters = Strings.Split(dutSpecsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Stimulus fields by position: 0 point count, 1 the value later logged in Hz and
                // passed to SetIFBW, 2 sweep power, 3 thru frequency in GHz, 4 port pair, 5
                // calibration file path, 6 prompt flag, 7 and 8 connector type names. If there are
                // fewer than nine fields the index throws and the run ends as TestFailed.
                int expectedNumberOfPoints = Convert.ToInt32(parameters[0].Trim());
                long powerLevel = Convert.ToInt64(parameters[1].Trim());
                // Exact, case-sensitive match on the full model number string. For that one model,
                // field 1 is ignored and 30 is used wherever powerLevel feeds the IF bandwidth
                // calls.
                if (devInfo.ModelNumber.Equals("ME7868A"))
                {
                    powerLevel = 30;// Force 30 dbm for ME7868A
                }

                float sweepPower = Convert.ToSingle(parameters[2].Trim());
                // Read as GHz and converted at the next step, so a field value of 40 becomes
                // 40,000,000,000 Hz.
                decimal busRFFreq = Convert.ToDecimal(parameters[3].Trim());
                string pname = Convert.ToString(parameters[4].Trim());
                string saveToFileFileName = Convert.ToString(parameters[5].Trim());
                bool userPrompt = Convert.ToBoolean(parameters[6].Trim());
                string Port1Conn = Convert.ToString(parameters[7].Trim());
                string Port2Conn = Convert.ToString(parameters[8].Trim());
                ProgressBar = ProgressBar + 3;

                //Get Start and stop frequecies from datatable
                decimal stopFreq = new decimal(0);
                // The ref argument receives the value in the units named by its units column,
                // which is used only in the log text. The returned figure is the hertz value that
                // is sent to the instrument and compared with the test points.
                decimal stopFreqHz = GetFrequencyInHertz(ref stopFreq, dutSpecsRow, "StopFreq");
                decimal startFreq = new decimal(0);
                decimal startFreqHz = GetFrequencyInHertz(ref startFreq, dutSpecsRow, "StartFreq");
                decimal busRFFreqInHertz = InstrumentObject.ConvertToHertz(busRFFreq, InstrumentObject.FrequencyUnit.GHz);

                // The port pair must be at least two characters, and each port is a single digit:
                // "12" gives ports 1 and 2. A shorter string throws and fails the test.
                string sPortNumber1 = pname.Substring(0, 1);
                string sPortNumber2 = pname.Substring(1, 1);

                //Get Datapoints or test points from datatable for frequency table
                DataTable dataPointsTable = new DataTable();
                // A false return means the test point query failed. The error is reported to the
                // operator and also thrown, so the message appears twice.
                if (adapter.GetTestPoints(ref dataPointsTable, testID) == false)
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }

                //If no test points then cancel vna cal and test
                if (dataPointsTable.Rows.Count == 0)
                {
                    // An empty table stops the run before any instrument session is opened.
                    ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                //Loop through values to populate discrete frequency table on DUT and save into a list
                //We sould end up with at least 8 to 10 frequencies to be entered into the dut.
                //192.2, 193.3, 2004.5, and 205.66 MHz.... etc
                System.Collections.Generic.List<decimal> frequencyList = new System.Collections.Generic.List<decimal>();
                // Points above the stop frequency are skipped, and each kept point is divided by
                // 1,000,000 to convert hertz to megahertz. For example, 192,200,000 becomes 192.2.
                // Points below the start frequency are not filtered out here.
                foreach (DataRow dr in dataPointsTable.Rows)
                {
                    decimal parameter1 = new decimal(0);
                    decimal parameter1Hz = GetFrequencyInHertz(ref parameter1, dr, "Parameter1");
                    if (parameter1Hz <= stopFreqHz)
                    {
                        frequencyList.Add(parameter1Hz / 1000000);
                    }
                }

                // The filtered count must equal stimulus field 0. For example, 10 rows with 2
                // above the stop frequency leave 8 points, which passes only if field 0 is 8.
                if (expectedNumberOfPoints != frequencyList.Count)
                {
                    throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine
                       + "expected number of Points = " + expectedNumberOfPoints + " : DataTable Points = " + frequencyList.Count);
                }

                ProgressBar = ProgressBar + 5;

                //Show prompt for connecting a known mechanical cal kit and calibrating
                if (userPrompt)
                {
                    // Only this first prompt depends on the stimulus flag; every later
                    // ShowTestPrompt in this method is always shown. Pressing Cancel throws, and
                    // the general catch reports the message and returns TestFailed.
                    if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new NullReferenceException("Failed to get Test prompt' from Database");
                    }
                }
                ProgressBar = ProgressBar + 3;

                // Built directly from the device's interface type and address. The other two
                // methods go through the factory and a model-number check instead.
                vna = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                // 120000 is passed as the session timeout argument, twice the figure used by the
                // reflection-only method.
                vna.OpenSession(120000);
                ProgressBar = ProgressBar + 3;

                ReportActivity("Resetting DUT to default setup...");
                // Preset runs before any configuration, so every setting below starts from the
                // instrument's default state.
                vna.Preset(false);

                ReportActivity("Deleting existing calibration file: " + saveToFileFileName + " if present...");
                // The error queue is cleared first so that GetSystemError reports only what the
                // delete produced. The delete counts as failed only when that error text contains
                // the file name; other errors are ignored here.
                vna.ClearError();
                vna.DeleteFile(saveToFileFileName);
                string dutError = vna.GetSystemError();
                if (dutError.Contains(saveToFileFileName))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + saveToFileFileName + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }
                ProgressBar = ProgressBar + 3;

                ReportActivity("Setting DUT Sweep type to Linear ...");
                // The leading 1 passed to this and most of the calls below is the same index
                // throughout. The sweep type is read back later, after the discrete list is
                // loaded.
                vna.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

                ReportActivity("Clearing Service Log...");
                vna.ClearServiceLog();

                ReportActivity("Clearing All existing Thru Calibrations...");
                vna.ClearCorrectionThruCalibrations(1);

                // Prompt 9 is shown whatever the prompt flag is. Pressing Cancel aborts before any
                // traces are configured.
                if (ShowTestPrompt(9U, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt from Database");
                }

                ReportActivity("Setting DUT Trace count to 4...");
                vna.SetTraceCount(1, 4);
                ProgressBar = ProgressBar + 3;

                //And then set tr1= S11, tr2=S12, tr3=S21, and tr4=S22.
                ReportActivity("Setting trace 1 Parameter type to S" + sPortNumber1 + sPortNumber1 + "...");
                // Parameter names are built from the port pair and parsed as enum names. "12"
                // gives S11, S12, S21 and S22; "13" would give S11, S13, S31 and S33. A name that
                // isn't in the enum throws ArgumentException.
                vna.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber1 + sPortNumber1));
                ReportActivity("Setting trace 2 Parameter type to S" + sPortNumber1 + sPortNumber2 + "...");
                vna.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber1 + sPortNumber2));
                ReportActivity("Setting trace 3 Parameter type to S" + sPortNumber2 + sPortNumber1 + "...");
                vna.SetMeasurementParameter(1, 3, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber2 + sPortNumber1));
                ReportActivity("Setting trace 4 Parameter type to S" + sPortNumber2 + sPortNumber2 + "...");
                vna.SetMeasurementParameter(1, 4, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber2 + sPortNumber2));


                ReportActivity("Setting up DUT for a FULL 2 Port Calibration...");
                // The calibration type is tied to the same port-pair string that the thru length,
                // loss and frequency calls use below.
                vna.SetCorrectionPortCalibrationType(1, pname, Rendalor_MS46000x.PortCalibrationType.FULL2);
                ProgressBar = ProgressBar + 5;

                ReportActivity("Setting Cal Method to SOLT...");
                vna.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
                ReportActivity("Setting Line Type to Coax...");
                vna.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                ReportActivity("Setting Load type to Fixed...");
                vna.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                //this turns off the isolation correction coeff. during thru isolation cal.  Setting is updated after completing isolation cal
                ReportActivity("Turn Off Isolation correction coeff during Thru Cal...");
                vna.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);

                //Set Thru length to 0mm.
                ReportActivity("Set Thru Length to 0 mm...");
                vna.SetCorrectionPortCalibrationThruLength(1, pname, 0);
                //Set the Thru Line Loss to 0 dB/mm. (Line is cables for kit connected between ports, Loss is 0)
                ReportActivity("Set Thru Line Loss to 0 dB/mm...");
                vna.SetCorrectionPortCalibrationThruLoss(1, pname, 0.0);

                ReportActivity("Set Thru Frequency to 40 GHz...");
                // Uses the frequency from stimulus field 3 after it has been converted from GHz.
                vna.SetCorrectionPortCalibrationThruFrequencyHz(1, pname, busRFFreqInHertz);



                //NOTE: Start/Stop frequency must be the same as discrete frequency table
                ReportActivity("Setting Start frequency to " + startFreq + " " + dutSpecsRow["StartFreqUnits"].ToString() + " and Stop Frequency to " + stopFreq + " " + dutSpecsRow["StopFreqUnits"].ToString() + "...");
                // A false return is turned into an exception, so the test fails before any
                // standard is measured.
                if (!SetShocklineStartStopFrequencies(vna, 1, startFreqHz, stopFreqHz))
                  throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                ProgressBar = ProgressBar + 5;

                ReportActivity("Set Port-" + sPortNumber1 + " Connector Type = " + Port1Conn + ", and Port-" + sPortNumber2 + " Connector Type = " + Port2Conn + "...");
                // Connector names from fields 7 and 8 must match enum member names exactly,
                // because Enum.Parse is case-sensitive here. Any other name throws.
                vna.SetCorrectionPortConnectorType(1, Convert.ToInt32(sPortNumber1), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), Port1Conn));
                vna.SetCorrectionPortConnectorType(1, Convert.ToInt32(sPortNumber2), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), Port2Conn));
                ProgressBar = ProgressBar + 5;

                //Set Thru Length to 0mm.
                vna.SetCorrectionPortCalibrationThruLength(1, pname, 0.0);

                // Prompt 3 comes just before the discrete list is loaded. Cancel ends the run
                // through the general catch.
                if (ShowTestPrompt(3, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }
                //Set the Discrete Frequency Display using the List that was created earlier in the test
                ReportActivity("Setting Discrete Frequency List...");
                // Takes the MHz list together with the expected count. The check above guarantees
                // the two agree.
                vna.SetDiscreteFrequencyListMHz(frequencyList, expectedNumberOfPoints);


                //NOTE: CHECK SWEEP TYPE. IF SET TO FSEGM OR FIFTH, ALTERNATE COMMANDS WILL MUST BE USED.IF (In VNA SCPI, SetSweepType(1,LINEAR) is used) Then
                bool isFifthOrFSEGM = false;
                ReportActivity("Checking Dut Sweep Type...");
                // Only an FSEGM readback sets the flag. From here on it selects the segmented
                // variants of the averaging, IF bandwidth and power commands.
                if (vna.GetSweepType(1) == Rendalor_MS46000x.SweepType.FSEGM)
                {
                    isFifthOrFSEGM = true;
                }


                ProgressBar = ProgressBar + 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);


                ReportActivity("Setting DUT Trace averaging to OFF...");
                // The segmented path sets the average count to 1 instead of switching averaging
                // off.
                if (isFifthOrFSEGM)
                {
                    vna.SetAverageCountFSEGM(1, 1);//0 count is not allowed will cause error -211.
                }
                else
                {
                    vna.SetAverageState(1, InstrumentObject.State.OFF);
                }

                ReportActivity("Setting DUT IF Bandwidth to " + powerLevel.ToString(locale) + " Hz...");
                // The segmented IF bandwidth call takes an extra index argument. Both branches
                // pass powerLevel as the bandwidth.
                if (isFifthOrFSEGM)
                {
                    vna.SetIFBW(1, 1, powerLevel);
                }
                else
                {
                    vna.SetIFBW(1, powerLevel);
                }


                //Set DUT power output
                SetDUTPower(vna, 1, Convert.ToInt32(sPortNumber1), sweepPower, isFifthOrFSEGM);
                // Both ports of the pair get the same sweep power from field 2. The flag picks the
                // segmented power command when the readback was FSEGM.
                SetDUTPower(vna, 1, Convert.ToInt32(sPortNumber2), sweepPower, isFifthOrFSEGM);
                ProgressBar = ProgressBar + 10;

                // Prompt 7 is the last chance to cancel before the first standard is measured.
                if (ShowTestPrompt(7, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }

                ReportActivity("Performing THRU Calibration on Ports " + pname + "...");
                // In this routine the thru is measured first, before any reflection standard.
                vna.PerformPortThruCalibration(1, pname);
                ProgressBar = ProgressBar + 5;


                if (ShowTestPrompt(4, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }

                ReportActivity("Performing OPEN Calibration on Port " + sPortNumber1 + "...");
                // Open on the first port is paired with short on the second, and prompt 5 then
                // swaps them, so each port ends up with both an open and a short measured.
                vna.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                ReportActivity("Performing SHORT Calibration on Port " + sPortNumber2 + "...");
                vna.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(sPortNumber2));

                ProgressBar = ProgressBar + 5;

                if (ShowTestPrompt(5, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }

                ReportActivity("Performing SHORT Calibration on Port " + sPortNumber1 + "...");
                vna.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                ReportActivity("Performing OPEN Calibration on Port " + sPortNumber2 + "...");
                vna.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(sPortNumber2));

                ProgressBar = ProgressBar + 5;

                if (ShowTestPrompt(6, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }

                ReportActivity("Performing LOAD Calibration on Port " + sPortNumber1 + "...");
                // Loads on both ports complete the SOLT reflection set before isolation is
                // measured.
                vna.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                ReportActivity("Performing LOAD Calibration on Port " + sPortNumber2 + "...");
                vna.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(sPortNumber2));
                ProgressBar = ProgressBar + 5;


                ReportActivity("Performing Isolation calibration for PORT " + pname + ". Please Wait...");
                // The isolation measurement runs last, just before the coefficients are
                // calculated.
                vna.PerformPortIsolationCalibration(1, pname);
                ProgressBar = ProgressBar + 5;

                //Calculate calibration and apply calibration to VNA
                ReportActivity("Calculating and Saving Calibration Coefficients...");
                // Coefficients are computed only after all standards, including isolation, have
                // been measured.
                vna.CalculateAndSaveCalibrationCoefficients(1);

                //Create folder for cal file.
                ReportActivity("Creating Directory for Cal File Storage...");
                // The directory call gets the full file name. The loop below then rebuilds the
                // folder part so its existence can be checked.
                vna.MakeDirectory(saveToFileFileName, true);
                string[] subfolders = Strings.Split(saveToFileFileName, "\\", -1, CompareMethod.Binary);
                // The path is split on backslashes and the last element, the file name, is
                // dropped. For example, "C:\Cal\Run1\cal.dat" gives "C:\", then "C:\Cal", then
                // "C:\Cal\Run1". A name with no backslash gives just that name followed by "\".
                string folderpath = subfolders[0] + "\\";
                for (int i = 1; i < subfolders.Length - 1; i++)//build up the folder(directory) path. Start at 1 since we used element 0 as the inital path
                {
                    folderpath = Path.Combine(folderpath, subfolders[i]);
                }
                // A missing folder stops the run before the save is attempted.
                if (DirectoryExists(vna, folderpath) == false)
                {
                    throw new OperationCanceledException("Failed to create directory path (" + folderpath + ") on the device. Exit test...");
                }

                //Save calibration on VNA
                ReportActivity("Saving Calibration data to file on internal disk. Location and file name = " + saveToFileFileName);
                // Unlike the other two methods, this one saves the file before the calibration
                // state is checked, so a file is written even when the state later reads OFF.
                vna.SaveCalibrationFile(saveToFileFileName);

                ReportActivity("Checking Calibration Status...");
                // Only this readback decides pass or fail; nothing else measured in this method
                // counts.
                InstrumentObject.State enable = vna.GetCorrectionsCalibrationState(1);
                ProgressBar = 90;
                // The first character of the enum name is removed before it is logged.
                ReportActivity("Returned Calibration Status = " + enable.ToString().Remove(0, 1));

                // Prompt 8 comes after the save. Cancel here still ends as TestFailed, even though
                // the calibration has already been stored on the instrument.
                if (ShowTestPrompt(8, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get Test prompt' from Database");
                }


                string message = string.Empty;
                // ON gives TestPassed; any other state gives Ready with the message "Fail" rather
                // than TestFailed.
                if (enable == InstrumentObject.State.ON)
                {
                    rc = GenericTestClass.ReturnCode.TestPassed;
                    message = "Pass";
                }
                else
                {
                    rc = GenericTestClass.ReturnCode.Ready;
                    message = "Fail";
                }
                ProgressBar = 95;

                //Extract results and save data to database
                DataTable measurements = null;
                // The return code goes in both as the pass flag and as the numeric result, with no
                // measurement table attached.
                SaveResultsIntoDatabase(Convert.ToBoolean(rc), Convert.ToDouble(rc), message, 0.0, "", "", ref measurements);

                // Returning here still runs the finally block, so the session is closed and the
                // progress bar set to 100.
                return (int)rc;

            }
            catch (ThreadAbortException)
            {
                // A thread abort is not reported as an error, only marked UserCancelled.
                rc = GenericTestClass.ReturnCode.UserCancelled;
            }
            catch (Exception ex)
            {
                // Each failure above, including a Cancel at a prompt and a parse error, ends here
                // with its message reported.
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.TestFailed;
            }
            finally
            {
                // Called even when vna is null, because the failure may come before it is created.
                TurnOffVnaAndClose(ref vna);
                ProgressBar = 100;
            }

            return (int)rc;
        }


        /// <summary>
        /// One-port reflection-only SOLT calibration (open, short, load) on the port named in the
        /// stimulus. The frequency list comes from the database test points, and the calibration
        /// file is saved only when the instrument reports calibration ON.
        /// </summary>
        public int ReflectionOnlyCalibration1Port()
        {

            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.UserCancelled;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                //Get Specifications from Database (Test Table and DUT Table)
                DataRow dutSpecsRow = default(DataRow);

                dutSpecsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (dutSpecsRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Parse Stimulas
                string[] parameters = Strings.Split(dutSpecsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Stimulus fields by position: 0 point count (overwritten later), 1 power, 2
                // minimum IF bandwidth, 3 port, 4 connector type, 6 kit label for the operator
                // messages, 7 prompt flag, 8 and 9 folder and file name, 10 and 11 start and stop.
                // Field 5 is not read. At least twelve fields are needed.
                int numberOfPoints = Convert.ToInt32(parameters[0].Trim());
                float powerLevelToSetBeforeCal = Convert.ToSingle(parameters[1].Trim());
                long minIFBW = Convert.ToInt64(parameters[2].Trim());
                int portToCalibrate = Convert.ToInt32(parameters[3].Trim());
                string portPrimaryConnectorType = Convert.ToString(parameters[4].Trim());
                string calKitConn = Convert.ToString(parameters[6].Trim());
                string userPrompt = Convert.ToString(parameters[7].Trim());
                string calFileLocation = Convert.ToString(parameters[8].Trim());
                string calFileName = Convert.ToString(parameters[9].Trim());
                string sParameter = dutSpecsRow["SParameter"].ToString();

                // The combined path is used for the delete and the save, but the delete check
                // below searches the error text for the bare file name.
                string pathAndFileName = Path.Combine(calFileLocation, calFileName);

                // Prompt 1 is always shown here. Cancel throws OperationCanceledException, which
                // the general catch reports as TestFailed.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }
                ProgressBar = ProgressBar + 5;

                VectorNetworkAnalyzerFactory.ModelNumber x = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // The model number without its revision has to be known to the factory, which
                // fills x when it is. The result is cast to the concrete driver type, so the
                // factory returning any other type would throw InvalidCastException.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(this.devInfo.ModelNumber), ref x))
                {
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(
                              x,
                              (InstrumentObject.HWInterfaceType)this.devInfo.InterfaceType,
                              this.devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + this.devInfo.ModelNumber);
                }

                ReportActivity("Opening DUT session...");
                // 60000 is passed as the session timeout argument, half the figure used in the
                // two-port routines.
                vna.OpenSession(60000);
                ProgressBar = ProgressBar + 5;

                // Fields 10 and 11 are not trimmed, unlike the others, and must parse as unsigned
                // integers. A negative or decimal value throws and fails the test.
                ulong startFreq = System.Convert.ToUInt64(parameters[10]);
                ulong stopFreq = System.Convert.ToUInt64(parameters[11]);

                // The preset helper receives the start and stop values read from the stimulus.
                PerformPresetWithCond(vna, startFreq, stopFreq);

                ReportActivity("Turning off High Isolation Mode...");
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                //Delete calibrationfile if it exists
                ReportActivity("Deleting existing calibration file: " + pathAndFileName + " if present...");
                vna.ClearError();
                vna.DeleteFile(pathAndFileName);
                string dutError = vna.GetSystemError();
                // Only errors that mention calFileName count as a failed delete. The error queue
                // was cleared just before the delete.
                if (dutError.Contains(calFileName))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + pathAndFileName + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                SetDUTSngTraceLayoutFormatSParamResponse(vna, sParameter, Rendalor_MS46000x.DisplayType.SINGLE, "Log-Mag");
                // The reference position is set on the single trace just configured.
                vna.SetTraceReferencePosition(1, 1, 10);

                // set the value of the IFBW usage uses internal limits to set a specific bandwidth. Do not use CALCulate%:DATA TRIG[IMM]
                SetDUTIFBW(vna, minIFBW);

                ReportActivity("Waiting for DUT to finish recalculating sweep table...");
                // A fixed 22-second block while the instrument recalculates after the IF bandwidth
                // change. Shortening it changes the timing of everything that follows.
                System.Threading.Thread.Sleep(22000);
                ProgressBar = ProgressBar + 5;

                // Any case of "yes" matches because of ToUpper. The && skips prompt 2 entirely for
                // any other value.
                if (userPrompt.ToUpper(locale) == "YES" && ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                //Get Test Points from the Database and Calculate Minimum Frequency
                DataTable testPointsTable = new DataTable();
                // The test points come from the same adapter as the spec row.
                GetSpecDataTable(adapter, ref testPointsTable);

                // The count from field 0 is discarded. The helper recounts it from the test point
                // table and also returns the stop frequency and fills the start frequency.
                numberOfPoints = 0;
                decimal startFreqTP = new decimal(0);
                //NOTE: Start/Stop frequency must be the same as discrete frequency table, or you get an error and a hang
                decimal stopFreqTP = GetTestPointsCountStartAndStopFrequency(vna, testPointsTable, ref numberOfPoints, ref startFreqTP);

                // Start and stop are divided by 1,000,000 to pass megahertz. The existing note
                // applies: these must match the instrument's start and stop.
                SetDUTDiscreteFrequencyListFilterLow(vna, dutSpecsRow, testPointsTable, startFreqTP / 1000000, stopFreqTP / 1000000,
                    1, numberOfPoints, "Parameter1");

                ReportActivity("Waiting for DUT to finish setting discrete frequency list...");
                // A fixed 2-second wait after the list is loaded, before power and calibration are
                // set up.
                System.Threading.Thread.Sleep(2000);

                ProgressBar = ProgressBar + 5;

                ReportActivity("powerLevel = " + powerLevelToSetBeforeCal);
                // -999 is a sentinel meaning keep the default power. The cast truncates, so -999.5
                // also counts, while -10 sets -10 dBm on the segmented table for the calibrated
                // port.
                if ((int)powerLevelToSetBeforeCal != -999)
                {
                    ReportActivity("Setting discrete frequency table PORT-" + portToCalibrate + " power level to " + powerLevelToSetBeforeCal + " dBm...");
                    vna.SetPowerLevelFSEGM(1, portToCalibrate, powerLevelToSetBeforeCal);
                }
                else
                {
                    ReportActivity("Calibration will be performed at default power level...");
                }

                //Setup calibration

                ReportActivity("Setting calibration type to FULL1 = 'Reflection only' on PORT- " + portToCalibrate + "...");
                // The calibration type is given the port number as a string, for example "2".
                vna.SetCorrectionPortCalibrationType(1, portToCalibrate.ToString(), Rendalor_MS46000x.PortCalibrationType.FULL1);

                ReportActivity("Setting Cal Method to SOLT...");
                vna.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
                ReportActivity("Setting Line Type to Coax...");
                vna.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                ReportActivity("Setting Load type to Fixed...");
                vna.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                ReportActivity("Set PORT-" + portToCalibrate + " Connector Type = " + portPrimaryConnectorType + "...");
                // The connector name from field 4 must match an enum member name exactly, or
                // Enum.Parse throws.
                vna.SetCorrectionPortConnectorType(1, portToCalibrate,
                    (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), portPrimaryConnectorType));


                // These message boxes only have OK, so the operator can't cancel at this point;
                // each one blocks until it is dismissed.
                Interaction.MsgBox("Connect: " + calKitConn + " OPEN reflection standard to PORT-" + portToCalibrate + " of DUT");

                ReportActivity("Measuring OPEN standard at PORT-" + portToCalibrate + "...");
                vna.PerformMeasureOPENCalibrationStandard(1, portToCalibrate);
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 20;

                Interaction.MsgBox("Connect: " + calKitConn + " SHORT reflection standard to PORT-" + portToCalibrate + " of DUT");

                ReportActivity("Measuring SHORT standard at PORT-" + portToCalibrate + "...");
                vna.PerformMeasureSHORTCalibrationStandard(1, portToCalibrate);
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 20;

                Interaction.MsgBox("Connect: " + calKitConn + " LOAD reflection standard to PORT-" + portToCalibrate + " of DUT");

                ReportActivity("Measuring LOAD standard at PORT-" + portToCalibrate + "...");
                vna.PerformMeasureLOADCalibrationStandard(1, portToCalibrate);
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 20;

                ReportActivity("Calculating and Applying Calibration Coefficients...");
                // Coefficients are computed from the three reflection standards only; no thru or
                // isolation step is taken here.
                vna.CalculateAndSaveCalibrationCoefficients(1);

                //get the last calibration status, make sure that it says 1
                ReportActivity("Checking Calibration Status...");
                // The readback both gates the save and decides the result.
                InstrumentObject.State enableFull2PortCal = vna.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + enableFull2PortCal.ToString().Remove(0, 1) + "...");

                //should be '1' this is the only step that should change the calibration settings. only turn it off for the next test and follow on tests
                if (enableFull2PortCal == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving DUT state with calibration applied to file on internal disk. Path and file name = " + pathAndFileName + "...");
                    // The file is written only in the ON case; otherwise the run is logged and
                    // marked Fail with no new file.
                    vna.SaveCalibrationFile(pathAndFileName);
                }
                else
                {
                    ReportActivity("Calibration is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");
                }

                ProgressBar = 90;


                //Return measurements and transfer them to the Database
                string message;
                // ON gives TestPassed; any other state gives Ready with the message "Fail".
                if (enableFull2PortCal == InstrumentObject.State.ON)
                {
                    rc = GenericTestClass.ReturnCode.TestPassed;
                    message = "Pass";
                }
                else
                {
                    rc = GenericTestClass.ReturnCode.Ready;
                    message = "Fail";
                }
                ProgressBar = 95;

                //Extract results and save data to database
                DataTable measurements = null;
                // The return code goes in both as the pass flag and as the numeric result, with no
                // measurement table attached.
                SaveResultsIntoDatabase(Convert.ToBoolean(rc), Convert.ToDouble(rc), message, 0.0, "", "", ref measurements);

                return (int)rc;

            }
            catch (ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.UserCancelled;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.TestFailed;
            }
            finally
            {
                // This teardown differs from the one used by the manual two-port method. It also
                // receives a null vna when the failure happens before the factory call.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);

                ProgressBar = 100;
            }

            return (int)rc;
        }

        /// <summary>
        /// Full two-port SOLT calibration that can use either a discrete list from the database or
        /// a linear sweep, depending on stimulus field 1. The order is open/short, short/open,
        /// load, then thru, with no isolation step.
        /// </summary>
        public int Full2PortCalibration()
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.UserCancelled;
            Rendalor_MS46000x vna = null;
            try
            {
                ProgressBar = 1;

                //Get Specifications from Database (Test Table and DUT Table)
                DataRow dutSpecsRow = default(DataRow);
                dutSpecsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (dutSpecsRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                //Parse Stimulas
                string[] parameters = Strings.Split(dutSpecsRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                // Fields 0 to 14 by position: points, discrete-list flag, IF bandwidth value,
                // sweep power, port pair, two connector names, kit label, thru length in mm, thru
                // loss in dB/mm, thru frequency in GHz, setup-only flag, prompt flag, folder and
                // file name. All fifteen fields are needed.
                int expectedNumberOfPoints = Convert.ToInt32(parameters[0].Trim());
                bool useDiscreteFrequencyList = Convert.ToBoolean(parameters[1].Trim());
                long powerLevel = Convert.ToInt64(parameters[2].Trim());
                float sweepPower = Convert.ToSingle(parameters[3].Trim());
                string pname = Convert.ToString(parameters[4].Trim());
                string Port1Conn = Convert.ToString(parameters[5].Trim());
                string Port2Conn = Convert.ToString(parameters[6].Trim());
                string calKitConn = Convert.ToString(parameters[7].Trim());
                double thruLengthMM = Convert.ToDouble(parameters[8].Trim());
                double thruLossDBPerMM = Convert.ToDouble(parameters[9].Trim());
                decimal busRFFreq = Convert.ToDecimal(parameters[10].Trim());
                bool setupOnly = Convert.ToBoolean(parameters[11].Trim());
                bool userPrompt = Convert.ToBoolean(parameters[12].Trim());
                string saveToFilePathLocation = Convert.ToString(parameters[13].Trim());
                string saveToFileFileName = Convert.ToString(parameters[14].Trim());
                ProgressBar = ProgressBar + 3;

                //Get Start and stop frequecies from datatable
                decimal stopFreq = new decimal(0);
                decimal stopFreqHz = GetFrequencyInHertz(ref stopFreq, dutSpecsRow, "StopFreq");
                decimal startFreq = new decimal(0);
                decimal startFreqHz = GetFrequencyInHertz(ref startFreq, dutSpecsRow, "StartFreq");
                // Converted from GHz, so a field value of 40 becomes 40,000,000,000 Hz.
                decimal busRFFreqInHertz = InstrumentObject.ConvertToHertz(busRFFreq, InstrumentObject.FrequencyUnit.GHz);

                string sPortNumber1 = pname.Substring(0, 1);
                string sPortNumber2 = pname.Substring(1, 1);
                ProgressBar = ProgressBar + 5;

                // Prompt 1 appears only when the flag is true. Cancel throws, and the run is
                // reported as TestFailed.
                if (userPrompt)
                {
                    if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException();
                    }
                }
                ProgressBar = ProgressBar + 3;

                VectorNetworkAnalyzerFactory.ModelNumber x = default(VectorNetworkAnalyzerFactory.ModelNumber);
                // The model number without its revision must be known to the factory; otherwise
                // the run fails before any session is opened.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(this.devInfo.ModelNumber), ref x))
                {
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(
                              x,
                              (InstrumentObject.HWInterfaceType)this.devInfo.InterfaceType,
                              this.devInfo.InterfaceAddress);
                }
                else
                {
                    throw new Exception("Model Number is not valid: " + this.devInfo.ModelNumber);
                }

                ReportActivity("Opening DUT session...");
                vna.OpenSession(120000);
                ProgressBar = ProgressBar + 3;

                ReportActivity("Resetting DUT to default setup...");
                vna.Preset(false);

                ReportActivity("Turning off High Isolation Mode...");
                // High isolation mode is switched off right after the preset, before any other
                // setup.
                vna.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                string pathAndFileName = Path.Combine(saveToFilePathLocation, saveToFileFileName);
                ReportActivity("Deleting existing calibration file: " + pathAndFileName + " if present...");
                vna.ClearError();
                vna.DeleteFile(pathAndFileName);
                string dutError = vna.GetSystemError();
                // Only errors that mention the bare file name count as a failed delete.
                if (dutError.Contains(saveToFileFileName))
                {
                    throw new OperationCanceledException("Previous RF Calibration file could not be deleted please check: " + pathAndFileName + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }
                ProgressBar = ProgressBar + 3;

                ReportActivity("Setting Start frequency to " + startFreq + " " + dutSpecsRow["StartFreqUnits"].ToString() + " and Stop Frequency to " + stopFreq + " " + dutSpecsRow["StopFreqUnits"].ToString() + "...");
                // Start and stop come from the spec row and are set before either sweep branch
                // runs.
                if (!SetShocklineStartStopFrequencies(vna, 1, startFreqHz, stopFreqHz))
                  throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");

                // Selects the whole setup branch. The same flag is passed to SetDUTPower below as
                // its segmented-sweep flag.
                if (useDiscreteFrequencyList == true)
                {
                    //Get Test Points from the Database and Calculate Minimum Frequency
                    DataTable testPointsTable = new DataTable();
                    GetSpecDataTable(adapter, ref testPointsTable);

                    expectedNumberOfPoints = 0;//initial value does not matter since it's calculated
                    // Both startFreq and stopFreq are overwritten with values derived from the
                    // test points. From here on they no longer hold the spec-row figures that were
                    // logged above.
                    stopFreq = GetTestPointsCountStartAndStopFrequency(vna, testPointsTable, ref expectedNumberOfPoints, ref startFreq);

                    // The list is loaded in megahertz, with the recounted number of points.
                    SetDUTDiscreteFrequencyListFilterLow(vna, dutSpecsRow, testPointsTable, startFreq / 1000000, stopFreq / 1000000,
                        1, expectedNumberOfPoints, "Parameter1");

                    ReportActivity("Setting DUT Trace averaging to OFF...");
                    // The segmented path sets the average count to 1 and uses the IF bandwidth
                    // call that takes an extra index.
                    vna.SetAverageCountFSEGM(1, 1);

                    ReportActivity("Setting DUT IF Bandwidth to " + powerLevel.ToString(locale) + " Hz...");
                    vna.SetIFBW(1, 1, powerLevel);
                }
                else
                {
                    ReportActivity("Test will be run using Linar sweep with " + expectedNumberOfPoints + " Sweep Points...");
                    ReportActivity("Setting Sweep Points on VNA...");
                    // The linear path uses the point count straight from field 0.
                    vna.SetSweepPoint(expectedNumberOfPoints);
                    System.Threading.Thread.Sleep(1000);//wait for DUT to process new point update dont remove.
                    ReportActivity("Setting DUT Trace averaging to OFF...");
                    vna.SetAverageState(1, InstrumentObject.State.OFF);

                    ReportActivity("Setting DUT IF Bandwidth to " + powerLevel.ToString(locale) + " Hz...");
                    vna.SetIFBW(1, powerLevel);

                }
                ProgressBar = ProgressBar + 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                vna.SetSmoothingState(1, InstrumentObject.State.OFF);


                // Both ports get the same sweep power. The flag picks the segmented power command
                // when the discrete list is in use.
                SetDUTPower(vna, 1, Convert.ToInt32(sPortNumber1), sweepPower, useDiscreteFrequencyList);
                SetDUTPower(vna, 1, Convert.ToInt32(sPortNumber2), sweepPower, useDiscreteFrequencyList);

                ReportActivity("Setting DUT Trace count to 4...");
                vna.SetTraceCount(1, 4);
                ProgressBar = ProgressBar + 3;

                //And then set tr1= S11, tr2=S12, tr3=S21, and tr4=S22.
                ReportActivity("Setting trace 1 Parameter type to S" + sPortNumber1 + sPortNumber1 + "...");
                // Parameter names are built from the port pair and parsed as enum names. "12"
                // gives S11, S12, S21 and S22; an unknown name throws.
                vna.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber1 + sPortNumber1));
                ReportActivity("Setting trace 2 Parameter type to S" + sPortNumber1 + sPortNumber2 + "...");
                vna.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber1 + sPortNumber2));
                ReportActivity("Setting trace 3 Parameter type to S" + sPortNumber2 + sPortNumber1 + "...");
                vna.SetMeasurementParameter(1, 3, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber2 + sPortNumber1));
                ReportActivity("Setting trace 4 Parameter type to S" + sPortNumber2 + sPortNumber2 + "...");
                vna.SetMeasurementParameter(1, 4, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + sPortNumber2 + sPortNumber2));

                ReportActivity("Setting up DUT for a FULL 2 Port RF Calibration...");
                // Calibration type, thru length, loss and frequency all use the same port-pair
                // string.
                vna.SetCorrectionPortCalibrationType(1, pname, Rendalor_MS46000x.PortCalibrationType.FULL2);
                ProgressBar = ProgressBar + 5;

                ReportActivity("Setting RF Calibration Method to SOLT...");
                vna.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
                ReportActivity("Setting RF Calibration Line Type to Coax...");
                vna.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                ReportActivity("Setting RF Calibration Load type to Fixed...");
                vna.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);
                ReportActivity("Turn RF Calibration Isolation correction coeff to OFF...");
                // Isolation correction is switched off, and this method has no isolation step
                // later.
                vna.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);
                ProgressBar = ProgressBar + 5;

                ReportActivity("Set Port-" + sPortNumber1 + " Connector Type = " + Port1Conn + ", and Port-" + sPortNumber2 + " Connector Type = " + Port2Conn + "...");
                vna.SetCorrectionPortConnectorType(1, Convert.ToInt32(sPortNumber1), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), Port1Conn));
                vna.SetCorrectionPortConnectorType(1, Convert.ToInt32(sPortNumber2), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), Port2Conn));


                ReportActivity("Set RF Calibration Thru Length to: " + thruLengthMM + ", mm...");
                // The length is divided by 1000 before it is sent, so a field value of 25 is
                // passed as 0.025.
                vna.SetCorrectionPortCalibrationThruLength(1, pname, thruLengthMM / 1000);
                ReportActivity("Set RF Calibration Thru Line Loss to: " + thruLossDBPerMM + ", dB/mm...");
                vna.SetCorrectionPortCalibrationThruLoss(1, pname, thruLossDBPerMM);
                ReportActivity("Set RF Calibration Thru Loss Frequency to: " + busRFFreq + "GHz...");
                // The thru loss frequency comes from field 10 after conversion.
                vna.SetCorrectionPortCalibrationThruFrequencyHz(1, pname, busRFFreqInHertz);
                ProgressBar = ProgressBar + 5;

                // Prompt 2 is always shown, before the first standard. Cancel ends the run as
                // TestFailed.
                if (ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }
                ProgressBar = ProgressBar + 10;

                // One OK-only message covers both ports, and dismissing it starts both
                // measurements.
                Interaction.MsgBox("Connect: " + calKitConn + " OPEN reflection standard to PORT-" + sPortNumber1 + " of DUT" + Environment.NewLine +
                       "Connect: " + calKitConn + " SHORT reflection standard to PORT-" + sPortNumber2 + " of DUT" + Environment.NewLine);

                ReportActivity("Measuring OPEN standard at PORT-" + sPortNumber1 + ", and SHORT standard at PORT-" + sPortNumber2 + "...");
                // Open on the first port is paired with short on the second, and then swapped
                // below, so each port ends up with both an open and a short.
                vna.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                vna.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(sPortNumber2));
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 5;

                Interaction.MsgBox("Connect: " + calKitConn + " SHORT reflection standard to PORT-" + sPortNumber1 + " of DUT" + Environment.NewLine +
                       "Connect: " + calKitConn + " OPEN reflection standard to PORT-" + sPortNumber2 + " of DUT" + Environment.NewLine);


                ReportActivity("Measuring SHORT standard at PORT-" + sPortNumber1 + ", and OPEN standard at PORT-" + sPortNumber2 + "...");
                vna.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                vna.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(sPortNumber2));
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 5;

                Interaction.MsgBox("Connect: " + calKitConn + " LOAD reflection standard to PORT-" + sPortNumber1 + " of DUT" + Environment.NewLine +
                       "Connect: " + calKitConn + " LOAD reflection standard to PORT-" + sPortNumber2 + " of DUT" + Environment.NewLine);


                ReportActivity("Measuring LOAD standard at PORT-" + sPortNumber1 + ", and LOAD standard at PORT-" + sPortNumber2 + "...");
                // Loads on both ports complete the reflection standards before the thru.
                vna.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(sPortNumber1));
                vna.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(sPortNumber2));
                ReportActivity("Measurement completed...");
                ProgressBar = ProgressBar + 5;


                // Changing to perform Thru(HRT) instead of Isolation. HRT works fine but Fails for isolation (all ms46131a projects) because
                // isolation isnt supported yet by the MS46131A.



                if (setupOnly)
                {
                    // When setup-only is true, this informational message is shown first; after
                    // that, both branches run the same prompt 3 and thru measurement.
                    Interaction.MsgBox(@"Test Operator & Test engineer please note:" + Environment.NewLine +
                        @"The RF Calibration method is set to perform the thru" + Environment.NewLine +
                        @"using 'Hybrid-Recirocal-Thru'(HRT), via stimulus field flag 11" + Environment.NewLine + Environment.NewLine +
                        @"HRT is not yet supported by MS46131A models." + Environment.NewLine + Environment.NewLine +
                        @"Please follow the Thru connection instructions at the next prompt");

                    if (ShowTestPrompt(3, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                    }
                    ReportActivity("Performing THRU Calibration on Ports " + pname + "...");
                    vna.PerformPortThruCalibration(1, pname);
                }
                else
                {
                    // Same as the setup-only branch without the extra message. Cancel at prompt 3
                    // ends the run as TestFailed.
                    if (ShowTestPrompt(3, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                    }
                    ReportActivity("Performing THRU Calibration on Ports " + pname + "...");
                    vna.PerformPortThruCalibration(1, pname);
                }

                ProgressBar = ProgressBar + 5;

                ReportActivity("Calculating and Saving RF Calibration Coefficients...");
                // Coefficients are computed from the reflection standards and the thru, with
                // isolation correction left off.
                vna.CalculateAndSaveCalibrationCoefficients(1);

                //get the last calibration status, make sure that it says 1
                ReportActivity("Checking RF Calibration Status...");
                // The readback both gates the save and decides the result.
                InstrumentObject.State enableFull2PortCal = vna.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned RF Calibration Status = " + enableFull2PortCal.ToString().Remove(0, 1) + "...");

                //should be '1' this is the only step that should change the calibration settings. only turn it off for the next test and follow on tests
                if (enableFull2PortCal == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving VNA state with calibration applied to file on internal disk. Path and file name = " + pathAndFileName + "...");
                    // The file is saved only in the ON case, at the same combined path that was
                    // deleted earlier.
                    vna.SaveCalibrationFile(pathAndFileName);
                }
                else
                {
                    ReportActivity("VNA RF Calibration state is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");
                }

                ProgressBar = 90;

                ReportActivity("Returned RF Calibration Status = " + enableFull2PortCal.ToString().Remove(0, 1));
                string message = string.Empty;
                // ON gives TestPassed; any other state gives Ready with the message "Fail".
                if (enableFull2PortCal == InstrumentObject.State.ON)
                {
                    rc = GenericTestClass.ReturnCode.TestPassed;
                    message = "Pass";
                }
                else
                {
                    rc = GenericTestClass.ReturnCode.Ready;
                    message = "Fail";
                }

                ProgressBar = 95;

                //Extract results and save data to database
                DataTable measurements = null;
                // The return code goes in both as the pass flag and as the numeric result, with no
                // measurement table attached.
                SaveResultsIntoDatabase(Convert.ToBoolean(rc), Convert.ToDouble(rc), message, 0.0, "", "", ref measurements);

                return (int)rc;

            }
            catch (ThreadAbortException)
            {
                rc = GenericTestClass.ReturnCode.UserCancelled;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                rc = GenericTestClass.ReturnCode.TestFailed;
            }
            finally
            {
                // Also receives a null vna when validation or parsing fails before the factory
                // call.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vna);
                ProgressBar = 100;
            }

            return (int)rc;
        }

    }
}
