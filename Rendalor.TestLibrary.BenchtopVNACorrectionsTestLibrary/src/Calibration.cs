using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Numerics;
using System.Threading;
using System.Windows.Forms;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
using Microsoft.VisualBasic;
using Rendalor.DatabaseLibrary;
namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
    /// <summary>
    /// Holds one public entry point per calibration procedure. The methods do not call each other
    /// and share only the constants below and members used without declaration here, such as
    /// devInfo, adapter, assets, locale and ProgressBar. Each method builds and releases its own
    /// instrument object, so the methods can run in any order.
    /// </summary>
    internal class Calibration : Common
    {
        #region Class fields

        /// <summary>
        /// Copies of the constructor arguments. The same three values are also passed to the base
        /// constructor, which runs before these assignments.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        // Result text saved with the pass/fail of a calibration, as the other calibration jobs write it.
        private const string PassResultText = "Pass";
        private const string FailResultText = "Fail";
        // The instrument library's default session timeout (ms) and the VNA's settling delay (ms).
        private const int DefaultSessionTimeout = 60000;
        /// <summary>
        /// Used as a settle wait with Thread.Sleep: once after the sweep point count is set in
        /// Full2PortCalibration, and doubled after the IF bandwidth change in
        /// ReflectionOnlyCalibration1Port.
        /// </summary>
        private const int DefaultSetTime = VectorNetworkAnalyzer_Base.EMPIRICAL_DELAY;

        #endregion

        #region Class constructor

        /// <summary>
        /// Constructor for a Calibration class object.
        /// </summary>
        /// <param name="selectedTestID">IN -  The list of selected Test identifications to perform in this group session.
        /// Used to setup default failure result data for the database.</param>
        /// <param name="databaseAdapter">IN - The database adapter to use for reading/writing test configuration/results.</param>
        /// <param name="pipeName">IN - A uniquely generated name for the Common.Agent used to communicate sent/received messages.
        /// Used in conjunction with the PipeName object to build the correct existing named pipe.</param>

        public Calibration(long[] selectedTestID, Adapter databaseAdapter, string pipeName) : base(selectedTestID, databaseAdapter, pipeName)
        {
            // These assignments run after the base constructor has already received the same
            // arguments, so the base sees the values before these fields are set.
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        #endregion

        #region Class methods

        //ref : https://msdn.microsoft.com/library/ms244737.aspx
        protected override void Dispose(bool isDisposing)
        {
            //Call base class disposal method
            base.Dispose(isDisposing);
        }

        /// <summary>
        /// Multiport thru and isolation calibration for Benchtop VNA's Transmission corrections test.
        /// </summary>
        /// <returns></returns>

        public int TransmissionCalibration()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;

            // Declared outside the try so the finally block can pass it by ref to the shutdown
            // helper. If the run fails before the object is created, the helper receives null.
            Rendalor_MS46000x currentDut = null;

            // From here on, a failed parse, a Stimulas field that does not exist
            // (IndexOutOfRangeException), a cancelled prompt or an instrument error all land in
            // the generic catch and return HardFail. Only a ThreadAbortException maps to
            // TestAborted.
            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                // GetSpecsRow is asked only for the listed columns. A null row stops the run
                // before any prompt or session, and the catch below reports the exception message
                // and returns HardFail.
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                //0. NumPoints, 1. IFBW, 2. Power,3. MultiportIsolationPower,4. Length, 5. Loss, 6. Freq, 7. TIFBW, 8. CalFileName.
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                //Parse each array element into correct data type for use in MS46XXXX library.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                // Each field is trimmed before parsing, so spaces after the commas are accepted.
                // Convert uses the current culture, and a non-numeric field throws. Field 0 is
                // parsed here but pts is reset to 0 later and filled from the frequency table, so
                // the stimulus point count does not reach the instrument in this method.
                double ifbw = Convert.ToDouble(Stimulas[1].Trim());
                float power = Convert.ToSingle(Stimulas[2].Trim());
                double multi_power = Convert.ToDouble(Stimulas[3].Trim());
                double length = Convert.ToDouble(Stimulas[4].Trim());
                double loss = Convert.ToDouble(Stimulas[5].Trim());
                // freq stays in GHz as typed and appears only in log text. FreqConvFactor,
                // computed from it below, is the value sent to the instrument as the thru loss
                // frequency.
                decimal freq = Convert.ToDecimal(Stimulas[6].Trim());
                double multi_ifbw = Convert.ToDouble(Stimulas[7].Trim());
                // Field 8 is used unchanged as the full path for SaveCalibrationFile. In this
                // method no folder is combined with it and no earlier file is deleted before the
                // save.
                string pathFileName = Convert.ToString(Stimulas[8].Trim());


                //Increment progress bar
                ProgressBar += 3;

                //get frequency conversion factor
                decimal FreqConvFactor = InstrumentObject.ConvertToHertz(freq,InstrumentObject.FrequencyUnit.GHz);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    // A Cancel on the first prompt throws before any instrument object exists, so
                    // the finally block receives a null currentDut and no instrument command has
                    // been sent.
                    throw new OperationCanceledException();
                }

                //Increment progress bar
                ProgressBar += 5;

                //open a session to the 'device under test'.
                currentDut = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                // The session opens with a 900000 ms timeout, which is 15 times the 60000 ms
                // DefaultSessionTimeout used by the reflection methods.
                ReportActivity("Opening DUT session...");
                //Open a session to the 'device under test'.
                currentDut.OpenSession(900000, false, true, true);

                //Increment progress bar
                ProgressBar += 3;

                //preset the DUT to a known value
                ReportActivity("Resetting DUT to default setup...");
                // Preset runs before any configuration, so each later setting is applied on top of
                // the instrument default rather than whatever state a previous test left.
                currentDut.Preset(false);
                ProgressBar += 3;

                ReportActivity("Setting DUT Sweep type to Linear ...");
                currentDut.SetSweepType(1, Rendalor_MS46000x.SweepType.LinearFrequency);

                ReportActivity("Clearing Service Log...");
                currentDut.ClearServiceLog();

                ReportActivity("Clear All existing Thru Calibrations...");
                // Existing thru calibrations on channel 1 are cleared before the pair loop below
                // adds its pairs, so this call cannot remove the pairs configured in this run.
                currentDut.ClearCorrectionThruCalibrations(1);

                ReportActivity("Setting DUT Trace count to 16...");
                // Sixteen traces equal 4 × 4, the same four ports whose segment powers are set
                // further down.
                currentDut.SetTraceCount(1,16);

                //required for this correction
                ReportActivity("Setting Cal Method to SOLT...");
                currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);

                ReportActivity("Setting Line Type to Coax...");
                currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);

                ReportActivity("Setting Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

               ReportActivity("Turn Off Isolation correction coeff during Thru Cal...");
               // The isolation coefficients are turned off before the thru measurements. The
               // isolation measurements themselves come later in this method, after prompt 4.
               currentDut.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);
                ProgressBar += 10;

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                // Fills specDataTable through the ref argument using the adapter. This table is
                // the only source of the point count and the frequency limits used in the next two
                // calls.
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

               //Build swept table: get the test point count and the start and stop frequency in Hz
               pts = 0;
               decimal startFreq = new decimal(0);
                // pts is reset to 0 and passed by ref so the helper writes the point count into
                // it. startFreq is written the same way. The stop frequency comes back as the
                // return value.
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                // The start and stop frequency are converted from Hz to MHz for the helper.
                // For example 500,000 Hz is passed as 0.5.
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                currentDut.SetSmoothingState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT Trace averaging to OFF...");
                currentDut.SetAverageState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                // Casting the double to the IFBandwidth enum truncates toward zero, so 1000.9
                // becomes 1000. An enum cast does not check that the result is a defined member.
                currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)ifbw);

                ReportActivity("Setting Segment port powers to " + power + " dBm...");
                // The same float power from field 2 is written to the segment power of each of
                // ports 1 to 4, one call per port.
                currentDut.SetPowerLevelFSEGM(1,1, power);
                currentDut.SetPowerLevelFSEGM(1, 2, power);
                currentDut.SetPowerLevelFSEGM(1, 3, power);
                currentDut.SetPowerLevelFSEGM(1, 4, power);

                ProgressBar += 5;

                // The six pairs are handled in this fixed order. The measuring loop pauses before
                // index 2 and before index 4, so the operator makes three cable setups: 14 with
                // 23, then 13 with 24, then 12 with 34.
                string[] ports = new string[] { "14", "23", "13", "24", "12", "34" };

                // This first pass only configures each pair as a TFRB thru with the same length,
                // loss and frequency. Nothing is measured until the second loop, so a failure here
                // leaves no thru measured.
                for (int i=0; i<ports.Length;i++)
                {
                    ReportActivity("Adding Thru Port Cal, PORT" + ports[i] + "...");
                    currentDut.SetCorrectionPortCalibrationType(1, ports[i], Rendalor_MS46000x.PortCalibrationType.TFRB);

                    ReportActivity("Set Thru Length to " + length + " mm...");
                    currentDut.SetCorrectionPortCalibrationThruLength(1, ports[i], length);

                    ReportActivity("Set Thru Line Loss to " + loss + " dB/mm...");
                    currentDut.SetCorrectionPortCalibrationThruLoss(1, ports[i], loss);

                    ReportActivity("Set Thru Frequency to " + freq + " GHz...");
                    // The instrument receives the converted value from ConvertToHertz. The log
                    // line above shows the unconverted GHz figure from the stimulus field.
                    currentDut.SetCorrectionPortCalibrationThruFrequencyHz(1, ports[i], FreqConvFactor);
                }

                ProgressBar += 5;

                // The second pass measures the thru for each pair, in the same order as the
                // configuration loop above.
                for (int i = 0; i < ports.Length; i++)
                {
                    // Prompts 2 and 3 appear before the third and fifth pairs are measured. Cancel
                    // at either one throws after some pairs are already measured, but before
                    // coefficients are calculated or any file is saved.
                    if (i == 2)
                    {
                        //pause and ask user to switch cables and change frequency bands
                        if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                        {
                            throw new OperationCanceledException();
                        }
                    }
                    else if (i == 4)
                    {
                        //pause and ask user to switch cables and change frequency bands
                        if (ShowTestPrompt(3u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                        {
                            throw new OperationCanceledException();
                        }
                    }

                    ReportActivity("Performing Thru Port calibration for PORT" + ports[i] + " . This may take a while.Please Wait...");
                    currentDut.PerformPortThruCalibration(1, ports[i]);
                }
                 ProgressBar += 15;

                // Prompt 4 separates the thru measurements from the isolation measurements. The IF
                // bandwidth and port powers change only after the operator confirms.
                if (ShowTestPrompt(4u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ReportActivity("Setting DUT IF Bandwidth for ISOL Cal to " + multi_ifbw.ToString(locale) + " Hz...");
                // The isolation step uses field 7 for the IF bandwidth and field 3 for the power,
                // replacing the thru values. This cast to IFBandwidth truncates in the same way as
                // the earlier one.
                currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)multi_ifbw);

                ReportActivity("Setting Port powers for Isolation Cal to " + multi_power + " dBm...");

                // Isolation power is set with SetPortPower and the double from field 3, one call
                // per port. The thru step used SetPowerLevelFSEGM with a float instead.
                currentDut.SetPortPower(1, 1, multi_power);
                currentDut.SetPortPower(1, 2, multi_power);
                currentDut.SetPortPower(1, 3, multi_power);
                currentDut.SetPortPower(1, 4, multi_power);

                // Isolation is measured for all six pairs in the same order, with no prompt
                // between pairs.
                for (int i = 0; i < ports.Length; i++)
                {
                    ReportActivity("Performing Isolation calibration for PORT" + ports[i] + " .Please Wait...");
                    currentDut.PerformPortIsolationCalibration(1, ports[i]);
                }
                ProgressBar += 15;

                ReportActivity("Calculating and Saving Calibration Coefficients...");
                // Coefficients are calculated only after every thru and isolation measurement. The
                // result is then saved to the path taken from field 8.
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Saving Calibration data to file on internal disk. Location and file name = " + pathFileName);
                currentDut.SaveCalibrationFile(pathFileName);

                ReportActivity("Checking Calibration Status...");
                // The state is read after the file has been saved. ON gives TestPass; any other
                // state gives TestFail, and the file is saved either way.
                InstrumentObject.State actualCorrectionCalibrationState = currentDut.GetCorrectionsCalibrationState(1);
                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                ReportActivity("Returned Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1));

                //Check test result
                string testResult = string.Empty;
                if (actualCorrectionCalibrationState == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                // measRow starts as null and is passed by ref. The first two arguments are the
                // ReturnCode converted to bool and to double, and the third is the Pass or Fail
                // text chosen above.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);

            }
            catch (ThreadAbortException)
            {
                // A thread abort keeps the TestAborted code. The finally block still runs and
                // closes the instrument.
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                // Every other exception ends here, including OperationCanceledException from a
                // cancelled prompt, so a cancel is returned as HardFail rather than TestAborted.
                // SaveResultsIntoDatabase is the last step in the try, so an earlier exception
                // skips it.
                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                TurnOffVnaAndClose(ref currentDut, 1);
                // Runs after the shutdown helper, so the bar reaches 100 once the instrument has
                // been handed off, whatever the outcome was.
                ProgressBar = 100;
            }
            // Returns whichever ReturnCode the try or a catch assigned last, cast to int for the
            // caller.
            return (int)returnValue;
        }

        /// <summary>
        /// Runs a two-port version of the thru and isolation calibration. It deletes any earlier
        /// file at field 8 combined with field 9, shows S12 and S21, chooses a waveguide or coax
        /// setup, measures one thru and one isolation on pair 12, and saves to the same path.
        /// </summary>
        public int TransmissionCalibration_2Port()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;
            Rendalor_MS46000x currentDut = null;

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                //0. NumPoints, 1. IFBW, 2. Power,3. MultiportIsolationPower,4. Length, 5. Loss, 6. Freq, 7. TIFBW, 8. FilePath, 9. CalFileName, 10. WaveguideKit.
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                //Parse each array element into correct data type for use in MS46XXXX library.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                double ifbw = Convert.ToDouble(Stimulas[1].Trim());
                float power = Convert.ToSingle(Stimulas[2].Trim());
               // multi_power is a float here, so the isolation power can use SetPowerLevelFSEGM
               // just like the thru power.
               float multi_power = Convert.ToSingle(Stimulas[3].Trim());
                double length = Convert.ToDouble(Stimulas[4].Trim());
                double loss = Convert.ToDouble(Stimulas[5].Trim());
                decimal freq = Convert.ToDecimal(Stimulas[6].Trim());
                double multi_ifbw = Convert.ToDouble(Stimulas[7].Trim());
                // Fields 8 and 9 are combined into the path that is deleted near the start and
                // written at the end. If field 9 is itself a rooted path, Path.Combine returns
                // field 9 alone.
                string filePath = Convert.ToString(Stimulas[8].Trim());
                string calFile = Convert.ToString(Stimulas[9].Trim());
                // GetUpperBound(0) is Length minus 1, so UpperBound > 9 holds only when there are
                // at least 11 fields. With exactly 10 fields the kit stays "SOLT". With 11 fields
                // the upper bound is 10, and field 10 becomes the kit name.
                int UpperBound = Stimulas.GetUpperBound(0);
                string waveguide_kit = "SOLT";
               if (UpperBound > 9)
                {
                    waveguide_kit = Convert.ToString(Stimulas[10].Trim());
                }

                //Increment progress bar
                ProgressBar += 3;

                //get frequency conversion factor
                decimal FreqConvFactor = InstrumentObject.ConvertToHertz(freq, InstrumentObject.FrequencyUnit.GHz);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                //Increment progress bar
                ProgressBar += 5;

                //open a session to the 'device under test'.
                currentDut = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                //Open a session to the 'device under test'.
                currentDut.OpenSession(900000, false, true, true);

                //Increment progress bar
                ProgressBar += 3;

                //preset the DUT to a known value
                ReportActivity("Resetting DUT to default setup...");
                currentDut.Preset(false);
                ProgressBar += 3;

                //Delete any existing calibration file and confirm it was deleted
                string path = System.IO.Path.Combine(filePath, calFile);
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                // ClearError runs first so the error text read after DeleteFile comes from this
                // delete. Only error text that contains calFile stops the run; any other text,
                // including empty text, lets it continue.
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFile) )
                {
                    // Although this is an OperationCanceledException, the generic catch still
                    // turns it into HardFail and passes this message to ReportError.
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                ReportActivity("Setting DUT Sweep type to Linear ...");
                currentDut.SetSweepType(1, Rendalor_MS46000x.SweepType.LinearFrequency);

                ReportActivity("Clearing Service Log...");
               currentDut.ClearServiceLog();

               ReportActivity("Setting DUT Trace Display format to 2 rows and 1 columnm...");
                // Two traces in a two-row, one-column layout. They are assigned S12 and S21 just
                // below.
                currentDut.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                ReportActivity("Setting DUT Trace count to 2...");
                currentDut.SetTraceCount(1, 2);

                ReportActivity("Setting Trace 1 = S12, trace 2 = 21...");
                // Enum.Parse takes the parameter name as a string. A name that
                // MeasurementParameter does not define throws ArgumentException, which ends the
                // run as HardFail.
                currentDut.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S12"));
                currentDut.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S21"));

                ReportActivity("Clear All existing Thru Calibrations...");
                currentDut.ClearCorrectionThruCalibrations(1);

                // Any kit name that contains "WR" selects the waveguide setup. String.Contains is
                // ordinal and case-sensitive, so "wr" does not match. The default "SOLT", and any
                // other name, selects the coax setup.
                if (waveguide_kit.Contains("WR"))
                {
                    ReportActivity("Setting cal method to SSST...");
                    currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SSLT);
                    ReportActivity("Setting line type to Waveguide...");
                    currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.WAVEGUIDE);

                    ReportActivity("Select Waveguide kit = " + waveguide_kit + "...");
                    currentDut.SetCorrectionWaveGuideKitType(1, waveguide_kit);

                    ReportActivity("Verify correct Kit is selected = " + waveguide_kit + "...");
                    // The kit is read back and compared as an exact, case-sensitive string. Any
                    // difference throws before any measurement is taken.
                    string get_waveguide_kit = currentDut.GetCorrectionWaveGuideKitType(1);

                    if (waveguide_kit != get_waveguide_kit)
                    {
                       throw new OperationCanceledException("The DUT returned incorrect waveguide kit type. Expected: " + waveguide_kit + ", DUT returned: " + get_waveguide_kit);
                    }
                }
               else
               {
                    //required for this xml correction type
                    ReportActivity("Setting Cal Method to SOLT...");
                    currentDut.SetCorrectionCalibrationMethod(1,Rendalor_MS46000x.CalibrationMethod.SOLT);
                    ReportActivity("Setting Line Type to Coax...");
                    currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                }

                // Load type and the isolation coefficient state are set the same way after either
                // branch, so both the waveguide and the coax setups end with FIXED loads and
                // isolation coefficients off.
                ReportActivity("Setting Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                ReportActivity("Turn Off Isolation correction coeff during Thru Cal...");
                currentDut.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);
                ProgressBar += 10;

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

                //Build swept table: get the test point count and the start and stop frequency in Hz
                pts = 0;
                decimal startFreq = new decimal(0);
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                // This is the same frequency-table setup as the four-port method. The point count
                // parsed from field 0 is replaced by the count the helper writes into pts.
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                currentDut.SetSmoothingState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT Trace averaging to OFF...");
                currentDut.SetAverageState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)ifbw);

                // The (int) cast truncates toward zero, so any power from -999.99 to -999.0 skips
                // the segment power calls and the instrument keeps its default ALC setting. A
                // value of -998.5 truncates to -998 and is applied.
                if ((int)power != -999)
                {

                    //thru-cal
                    ReportActivity("Thru-Cal setting Segment port powers to " + power + " dBm...");
                    currentDut.SetPowerLevelFSEGM(1, 1, power);
                    currentDut.SetPowerLevelFSEGM(1, 2, power);

                    ProgressBar += 5; //progress bar stays the same if not needed to be run
                }
                else
                    ReportActivity("Thru-Cal will be run at default ALC setting...");

                ReportActivity("Adding Thru Port Cal, PORT12 ...");
                // Only pair 12 is configured and measured. It uses the same TFRB type and the same
                // length, loss and frequency handling as the loop in the four-port method.
                currentDut.SetCorrectionPortCalibrationType(1, "12", Rendalor_MS46000x.PortCalibrationType.TFRB);

                ReportActivity("Set Thru Length to " + length + " mm...");
                currentDut.SetCorrectionPortCalibrationThruLength(1, "12", length);

                ReportActivity("Set Thru Line Loss to " + loss + " dB/mm...");
                currentDut.SetCorrectionPortCalibrationThruLoss(1, "12", loss);

                ReportActivity("Set Thru Frequency to " + freq + " GHz...");
                currentDut.SetCorrectionPortCalibrationThruFrequencyHz(1, "12", FreqConvFactor);

                ProgressBar += 5;

                ReportActivity("Performing Thru calibration for PORT12 pair please wait...");
                currentDut.PerformPortThruCalibration(1, "12");
                ProgressBar += 15;

                // Prompt 2 comes between the thru and the isolation measurement. Cancel throws
                // after the thru has been measured but before coefficients are calculated or the
                // file is saved.
                if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ReportActivity("Setting DUT IF Bandwidth for ISOL Cal to " + multi_ifbw.ToString(locale) + " Hz...");
                currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)multi_ifbw);

                // The same -999 truncation rule applies to the isolation power from field 3. When
                // it matches, the thru segment powers stay in place for the isolation measurement.
                if ((int)multi_power != -999)
                {
                    ReportActivity("Setting Port powers for Isolation Cal to " + multi_power + " dBm...");

                    //isol cal
                    currentDut.SetPowerLevelFSEGM(1, 1, multi_power);
                    currentDut.SetPowerLevelFSEGM(1, 2, multi_power);

                }
                else
                    ReportActivity("Isolation-Cal will be run at default ALC setting...");

                ReportActivity("Performing isolation calibration for PORT12 pair please Wait...");
                // One isolation measurement on pair 12, using the IF bandwidth from field 7 and
                // the power chosen just above.
                currentDut.PerformPortIsolationCalibration(1, "12");
                ProgressBar += 15;

                ReportActivity("Calculating and Saving Calibration Coefficients...");

                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + path);
                // The file goes to the same path that was deleted at the start, so a run that gets
                // this far replaces the earlier calibration file.
                currentDut.SaveCalibrationFile(path);

                ReportActivity("Checking Calibration Status...");
                // Pass or fail comes only from this state. ON gives TestPass, any other value
                // gives TestFail, and the file has already been saved in both cases.
                InstrumentObject.State actualCorrectionCalibrationState = currentDut.GetCorrectionsCalibrationState(1);
                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                ReportActivity("Returned Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1));

                //Check test result
                string testResult = string.Empty;
                if (actualCorrectionCalibrationState == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);

            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        /// <summary>
        /// Method to perform a transmission calibration on the currently connected DUT(e.g. MS46xxx NDA),
        /// and save that calibration to a file. 
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>

        public int FrequencyResponseTransmissionCalibration_2Port()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;
            // Declared before the try so the finally block can close whichever object the factory
            // produced, or receive null if the failure came earlier.
            Rendalor_MS46000x currentDut = null;
            // IsModelNumberValid fills vnaModel through ref. The factory then builds the object
            // for that model. If the factory returns another type, the cast to Rendalor_MS46000x
            // throws InvalidCastException and the run ends as HardFail.
            VectorNetworkAnalyzerFactory.ModelNumber vnaModel = default(VectorNetworkAnalyzerFactory.ModelNumber);

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array fields
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                // This variant needs at least sixteen fields (indexes 0 to 15), all parsed before
                // the first prompt. A seventeenth field is optional and is checked later. Field 8
                // must read True or False in any letter case, or Convert.ToBoolean throws.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                double ifbw = Convert.ToDouble(Stimulas[1].Trim());
                float power = Convert.ToSingle(Stimulas[2].Trim());
                float multi_power = Convert.ToSingle(Stimulas[3].Trim());
                double length = Convert.ToDouble(Stimulas[4].Trim());
                double loss = Convert.ToDouble(Stimulas[5].Trim());
                decimal freq = Convert.ToDecimal(Stimulas[6].Trim());
                double multi_ifbw = Convert.ToDouble(Stimulas[7].Trim());
                bool enable_multiport = Convert.ToBoolean(Stimulas[8].Trim());
                
                // portPair and reversePortPair are digit strings. Each is prefixed with "S" to
                // name a trace, so "12" and "21" give S12 and S21. portPair alone names the pair
                // that is calibrated.
                string portPair = Convert.ToString(Stimulas[9].Trim());
                string reversePortPair = Convert.ToString(Stimulas[10].Trim());
                string calKit = Convert.ToString(Stimulas[11].Trim());
                string filePath = Convert.ToString(Stimulas[12].Trim());
                string calFile = Convert.ToString(Stimulas[13].Trim());
                // Both preset values are unsigned 32-bit. A negative or non-numeric entry throws
                // while parsing, before the first prompt is shown.
                uint save_recall = Convert.ToUInt32(Stimulas[14].Trim());
                uint save_recall_lf = Convert.ToUInt32(Stimulas[15].Trim());

                // Unlike the other variants, this holds Length rather than the upper bound.
                // UpperBound > 16 therefore means at least 17 fields, so index 16 exists when it
                // is read.
                int UpperBound = Stimulas.Length;

                ProgressBar += 3;

                //get frequency conversion factor
                decimal FreqConvFactor = InstrumentObject.ConvertToHertz(freq, InstrumentObject.FrequencyUnit.GHz);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 5;

                //open a session to the 'device under test'.
                if(VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref vnaModel))
                    currentDut = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(vnaModel, (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                else
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);
                
                // The model number goes through ModelNumberWithoutRev before validation. A number
                // that does not validate throws a plain Exception whose message contains the
                // unmodified devInfo.ModelNumber.
                ReportActivity("Opening DUT session...");
                //Open a session to the 'device under test'.
                currentDut.OpenSession(900000, false, true, true);

                //Increment progress bar
                ProgressBar += 3;

                // Instead of a plain Preset, fields 14 and 15 are passed to PerformPresetWithCond,
                // which runs before any other instrument setting.
                PerformPresetWithCond(currentDut, save_recall, save_recall_lf);

                //High Isolation mode should only be enabled for CalKits(10,11) which have valid correction data
                if (UpperBound > 16)
                {
                    // With 17 or more fields, high isolation is turned ON only when field 16 is
                    // exactly "HS" after trimming. Any other value there leaves the state as it
                    // was after the preset. With fewer fields, high isolation is turned OFF
                    // explicitly.
                    if (Stimulas[16].Trim() == "HS")
                    {
                        ReportActivity("Set DUT High Isolation mode ON...");
                        currentDut.SetHighIsolationState(InstrumentObject.State.ON, 1);
                    }
                 }
                else
                {
                        ReportActivity("Set DUT High Isolation mode OFF...");
                        currentDut.SetHighIsolationState(InstrumentObject.State.OFF, 1);
                }
                
                ReportActivity("Turning off Phase Compensation...");
                // Phase compensation is turned off on channel 1 before the old file is deleted and
                // the sweep is set up.
                currentDut.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                ProgressBar += 3;

                //This will confirm that all existing calibrations were deleted
                string path = System.IO.Path.Combine(filePath, calFile);
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                // The same delete-and-check sequence as the other methods. Only error text that
                // contains calFile stops the run.
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFile))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                ReportActivity("Setting DUT Sweep type to Linear ...");
                currentDut.SetSweepType(1, Rendalor_MS46000x.SweepType.LinearFrequency);

                ReportActivity("Clearing Service Log...");
                currentDut.ClearServiceLog();

                ReportActivity("Setting DUT Trace Display format to 2 rows and 1 column...");
                currentDut.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                ReportActivity("Setting DUT Trace count to 2...");
                currentDut.SetTraceCount(1, 2);

                ReportActivity("Setting Trace 1 = S" + portPair + ", trace 2 = " + reversePortPair + "...");
                // The trace names are "S" plus the pair digits. A pair that does not form a
                // defined MeasurementParameter name throws ArgumentException, which ends as
                // HardFail.
                currentDut.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + portPair));
                currentDut.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + reversePortPair));

                //adjust ref level and scale so the noise floor is visible
                ReportActivity("Setting Trace reference position to 10 so when cal is completed operator can see noise floor on VNA screen...");
                // Reference position 10 and 12 dB per division are applied to both traces. These
                // are fixed values, not taken from the stimulus.
                currentDut.SetTraceReferencePosition(1, 1, 10);
                currentDut.SetTraceReferencePosition(1, 2, 10);
                ReportActivity("Setting Trace scale to 12 dB so when cal is completed operator can see noise floor on VNA screen...");
                currentDut.SetTracePerDivScale(1, 1, 12);
                currentDut.SetTracePerDivScale(1, 2, 12);

                ReportActivity("Clear All existing Thru Calibrations...");
                currentDut.ClearCorrectionThruCalibrations(1);

                // calKit from field 11 chooses the setup with the same case-sensitive "WR"
                // substring rule as the other two-port method.
                if (calKit.Contains("WR"))
                {
                     ReportActivity("Setting cal method to SSLT...");
                     currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SSLT);
                     ReportActivity("Setting line type to Waveguide...");
                     currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.WAVEGUIDE);

                    ReportActivity("Select Waveguide kit = " + calKit + "...");
                    currentDut.SetCorrectionWaveGuideKitType(1, calKit);
                    ReportActivity("Verify correct Kit is selected = " + calKit + "...");
                    string cwgt = currentDut.GetCorrectionWaveGuideKitType(1);
                    // The read-back kit name must equal field 11 exactly; otherwise the run stops
                    // before the frequency table is built.
                    if ( calKit != cwgt)
                    {
                        throw new OperationCanceledException("The DUT returned incorrect waveguide kit type. Expected: " + calKit + ", DUT returned: " + cwgt);
                    }
                }
                 else
                 {
                    //required for this xml correction type
                    ReportActivity("Setting Cal Method to SOLT...");
                    currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
                    ReportActivity("Setting Line Type to Coax...");
                    currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
                 }
                ReportActivity("Setting Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

               ReportActivity("Turn Off Isolation correction coeff during Thru Cal...");
               currentDut.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);
               ProgressBar += 10;

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

                //Build swept table: get the test point count and the start and stop frequency in Hz
                pts = 0;
                decimal startFreq = new decimal(0);
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                // The frequency table supplies the point count and limits. The value from field 0
                // is overwritten through pts.
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                currentDut.SetSmoothingState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT Trace averaging to OFF...");
                currentDut.SetAverageState(1, InstrumentObject.State.OFF);

                ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)ifbw);

                //set powers on ports 3 and 4 too when the DUT has more than 2 ports
  
                int number_of_ports_r = currentDut.GetPortCount();

                // The instrument reports its port count just above. Any count above 2 makes both
                // ports 3 and 4 get the power: a four-port instrument gets all four ports, and a
                // two-port instrument gets only ports 1 and 2.
                ReportActivity("Thru-Cal setting Segment port powers");
                // The thru power from field 2 is applied port by port through SetDUTPower. The
                // last argument is true here and in the isolation power step below.
                SetDUTPower(currentDut,1, 1, power, true);
                SetDUTPower(currentDut,1, 2, power, true);

                if (number_of_ports_r > 2)
                {
                    SetDUTPower(currentDut,1, 3, power, true);
                    SetDUTPower(currentDut, 1, 4, power, true);
                }

                ReportActivity("Adding Thru PORT" + portPair + " pair...");
                currentDut.SetCorrectionPortCalibrationType(1, portPair, Rendalor_MS46000x.PortCalibrationType.TFRB);

                ReportActivity("Set Thru Length to " + length + " mm...");
                currentDut.SetCorrectionPortCalibrationThruLength(1, portPair, length);

                ReportActivity("Set Thru Line Loss to " + loss + " dB/mm...");
                currentDut.SetCorrectionPortCalibrationThruLoss(1, portPair, loss);

                ReportActivity("Set Thru Frequency to " + freq + " GHz...");
                currentDut.SetCorrectionPortCalibrationThruFrequencyHz(1, portPair, FreqConvFactor);

                ProgressBar += 5;

                ReportActivity("Performing Thru calibration for PORT"+ portPair +", pair please wait...");
                currentDut.PerformPortThruCalibration(1, portPair);
                ProgressBar += 15;

                // Isolation is measured only when field 8 is True. When it is False, the method
                // goes straight to the coefficient calculation with only the thru measured, and
                // prompt 2 is never shown.
                if (enable_multiport)
                {
                    if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException();
                    }

                     ReportActivity("Setting DUT IF Bandwidth for ISOL Cal to " + multi_ifbw.ToString(locale) + " Hz...");
                    currentDut.SetIFBW(1, (Rendalor_MS46000x.IFBandwidth)multi_ifbw);

                    // This is an exact float comparison. When field 3 equals field 2, the segment
                    // powers from the thru step are reused and no power call is made. For example,
                    // -10 and -10 skip the calls, while -10 and -10.5 rewrite every power.
                    if (power == multi_power)
                    {
                        ReportActivity("Isolation Cal will be run at same power level as thru cal = " + multi_power + " dBm...");
                    }
                    else
                    {
                        ReportActivity("Isolation Cal setting Segment port powers");
                        SetDUTPower(currentDut,1, 1, multi_power, true);
                        SetDUTPower(currentDut,1, 2, multi_power, true);

                        if (number_of_ports_r > 2)
                        {
                            SetDUTPower(currentDut,1, 3, multi_power, true);
                            SetDUTPower(currentDut, 1, 4, multi_power, true);
                        }
                    }
                    ReportActivity("Performing isolation calibration for PORT" + portPair + " pair please Wait...");
                    currentDut.PerformPortIsolationCalibration(1, portPair);

                } else
                ReportActivity("Isolation cal is set to OFF. Isolation measurement will not be peformed...");

                // Adds 15 whether or not isolation ran, so the bar reaches the same point on both
                // paths.
                ProgressBar += 15;

                ReportActivity("Calculating and Saving Calibration Coefficients...");
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + path);
                // Saves to the path deleted at the start. The correction state is checked after
                // the save, so the file is written even on a fail.
                currentDut.SaveCalibrationFile(path);

                ReportActivity("Checking Calibration Status...");
                InstrumentObject.State actualCorrectionCalibrationState = currentDut.GetCorrectionsCalibrationState(1);
                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                ReportActivity("Returned Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1));
                string testResult = string.Empty;
                // ON gives TestPass. Any other reported state gives TestFail, with the Fail text
                // for the database row.
                if (actualCorrectionCalibrationState == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);

            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        /// <summary>
        /// Calibrates the scalar thru across the two channels that GetDisplayCount reports; the log
        /// text calls them USB one-port devices. It requires exactly two, checks each for option
        /// "021", switches both to the external reference, sets the frequencies, IF bandwidth and
        /// traces per channel, measures a thru on pair 12 of each channel, and saves one file. The
        /// result is Pass unless a channel reports OFF.
        /// </summary>
        public int ScalarTransmissionCalibration_1Port()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;

            Rendalor_MS46000x currentDut = null;

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                //Parse each array element into correct data type for use in MS46XXXX library.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                // Fields 1 and 2 are two IF bandwidth candidates parsed as whole numbers. The
                // firmware version of each channel, read further down, decides which one is
                // applied.
                long ifbw_ibb1 = Convert.ToInt64(Stimulas[1].Trim());
                long ifbw_ibb = Convert.ToInt64(Stimulas[2].Trim());
                // Field 3 is used as the whole path. Path.Combine with a single argument returns
                // it unchanged.
                string calFileName = Convert.ToString(Stimulas[3].Trim());

                // SParameter is used only to pick the trace number that is activated first. param
                // is overwritten later when each channel's measurement parameter is set.
                string param = specsRow["SParameter"].ToString();

                //Increment progress bar
                ProgressBar += 3;

                //Read start/stop frequency from the specs
                decimal startFreq = new decimal();
                decimal stopFreq = new decimal();
                // GetFrequencyInHertz writes the start and stop values through ref. They are used
                // only when no channel reports option "004", and they are multiplied by 1,000,000
                // before being sent.
                GetFrequencyInHertz(ref startFreq, specsRow, "StartFreq");
                GetFrequencyInHertz(ref stopFreq, specsRow, "StopFreq");

                ProgressBar += 3;

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 3;

                //open a session to the 'device under test'.
                currentDut = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                //Open a session to the 'device under test'.
                ReportActivity("Opening DUT session...");
                currentDut.OpenSession(900000, false, true, true);

                //Increment progress bar
                ProgressBar += 3;

                //preset the DUT to a known value
                ReportActivity("Resetting DUT to default setup...");
                currentDut.Preset(false);

                string path = System.IO.Path.Combine(calFileName);
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFileName))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                int countValue = 0;
                ReportActivity("Checking for two USB 1 port devices...");

                // The count must be exactly 2. The title array and every later loop rely on there
                // being two entries.
                countValue = currentDut.GetDisplayCount();

                if (countValue != 2)
                {
                    throw new OperationCanceledException("The required number of channels/usb devices are not present to perform the scalar transmission cal." + Environment.NewLine + "expected number of usb devices = " + countValue);
                }
                
                ProgressBar += 3;

                string channelsOrDisplaysSerialNumber = "";
                // channelArray holds one user title per channel. Its size of two matches the count
                // check above.
                string[] channelArray = { "", "" };
                string errorMessage = "";
                int deviceNumberAdjusted = 0;
                bool ms46524_exists = false;

                this.ReportActivity("Checking if option 21 is enabled on both the two USB 1 port devices ...");
                // For each channel, numbered from 1, the loop reads and stores the user title,
                // makes the channel active and searches its option text. One channel with "004" is
                // enough to set the flag. A channel without "021" stops the loop with an error
                // that names its title.
                for (int deviceNumber = 0; deviceNumber < countValue; deviceNumber++)
                {
                   deviceNumberAdjusted = deviceNumber+1;
                   channelArray[deviceNumber] = currentDut.GetUserTitle(deviceNumberAdjusted);
                   ReportActivity("Activate channel on DUT with serial number : " + channelArray[deviceNumber]);
                   currentDut.SetActiveChannel(deviceNumberAdjusted);
                   channelsOrDisplaysSerialNumber = currentDut.GetOptions();

                 //Check which model is in GUI and be ready to take advantage of higher freq range
                 if (channelsOrDisplaysSerialNumber.Contains("004"))
                 {
                      this.ReportActivity("DUT " + channelArray[deviceNumber] + " Reports frequency option 004 installed");
                      ms46524_exists= true;
                 } 
                 
                 if (!channelsOrDisplaysSerialNumber.Contains("021"))
                 {
                     // Clearing the option text marks the failure for the check after the loop,
                     // which throws with errorMessage.
                     channelsOrDisplaysSerialNumber = "";
                     errorMessage = "The required option 021 has not been enabled to perform the scalar transmission cal on the DUT with serial number : " + channelArray[deviceNumber];
                     break;
                 } 

             }
            
             // The text is empty only after a break. If every channel has "021", the text holds
             // the last channel's options and the run continues.
             if (channelsOrDisplaysSerialNumber == "")
             {
                throw new OperationCanceledException(errorMessage);
             }

                ProgressBar += 3;

                // Each channel is made active in turn and switched to the external reference, with
                // up to three tries per channel.
                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                {
                    this.ReportActivity("Activate channel on DUT with serial number : " + channelArray[loopCounter]);
                    deviceNumberAdjusted = loopCounter + 1;
                    currentDut.SetActiveChannel(deviceNumberAdjusted);

                    //External reference must be set to first channel on each each sampler/detector. Otherwise, the cal does not happen.
                    for (int loopCounterInner = 0; loopCounterInner < 3; loopCounterInner++)
                    {
                        this.ReportActivity("Setting DUT to External Reference...");
                        currentDut.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.External);

                        //We need to wait for the PLL to lock.
                        Thread.Sleep(3000);
                        this.ReportActivity("Please wait for two sweeps to complete...");
                        currentDut.TriggerSweep();
                        ProgressBar += 5;
                        currentDut.TriggerSweep();
                        ProgressBar += 5;
                        this.ReportActivity("Sweeps completed...");

                        //Check the external reference config.
                        Rendalor_MS46000x.ReferenceSource extRef = currentDut.GetReferenceSource();
                        // Tries 0 and 1 that still read Internal just repeat. On try 2, an
                        // Internal reading shows prompt 2: Cancel throws, and OK lets the loop end
                        // without another try. Reading External ends the tries early. Each try
                        // sleeps 3000 ms and triggers two sweeps, adding 10 to the bar.
                        if (extRef == Rendalor_MS46000x.ReferenceSource.Internal && loopCounterInner >= 2)
                        {
                            if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                            {
                                throw new OperationCanceledException();
                            }
                        }
                        else if (extRef == Rendalor_MS46000x.ReferenceSource.External)
                        {
                            break;
                        }
                    }
                }

                //Check external reference in case the user did not have a proper cable for external reference.
                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                 {
                    // Makes one reference read per channel index. A read of Internal stops the run
                    // with the title stored at that index; getting through the loop means no read
                    // reported Internal.
                    this.ReportActivity("check if External Reference is set on DUT with serial number : " + channelArray[loopCounter]);
                    Rendalor_MS46000x.ReferenceSource extRef = currentDut.GetReferenceSource();
                    if (extRef == Rendalor_MS46000x.ReferenceSource.Internal)
                    {
                        throw new OperationCanceledException("The external reference is not detected on DUT with serial number : " + channelArray[loopCounter]);
                    }
                 }

                ProgressBar += 7;

                int userTrace = 0;

                decimal CW_Freq = 0;
                decimal Stop_Freq = 0;

                    // If any channel reported "004", the limits are 40 and 4000, which become
                    // 40,000,000 and 4,000,000,000 after the multiplication by 1,000,000 below.
                    // Otherwise the spec start and stop are scaled by the same factor.
                    if (ms46524_exists == true)
                    {
                        CW_Freq = 40;
                        Stop_Freq = 4000;
                    }
                    else
                    {
                        CW_Freq = startFreq;
                        Stop_Freq = stopFreq;
                    }

                this.ReportActivity("Set DUT(s) Start & Stop frequencies...");

                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                {
                    this.ReportActivity("Activate channel on DUT with serial number : " + channelArray[loopCounter]);
                    deviceNumberAdjusted = loopCounter+1;
                    currentDut.SetActiveChannel(deviceNumberAdjusted);

                    this.ReportActivity("Set active trace on active channel.");
                    // The second-to-last character of the SParameter text is taken as the trace
                    // number. "S21" has length 3, Substring(1, 1) is "2", so trace 2 is activated.
                    // Text shorter than two characters, or a non-digit in that position, throws.
                    userTrace = Convert.ToInt32(param.Substring(param.Length - 2, 1));
                    currentDut.SetActiveTrace(deviceNumberAdjusted, userTrace);

                    this.ReportActivity("Setting Start frequency to " + CW_Freq + " " + specsRow["StartFreqUnits"].ToString() + " and Stop Frequency to " + Stop_Freq + " " + specsRow["StopFreqUnits"].ToString() + "...");
                    // The helper reports failure by returning false. That becomes an
                    // ArgumentException, which the generic catch turns into HardFail.
                    if (!SetShocklineStartStopFrequencies(currentDut, deviceNumberAdjusted, CW_Freq * 1000000, Stop_Freq * 1000000))
                    {
                        throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                    }

                    this.ReportActivity("Setting active DUT Trace count to 2...");
                    ((Rendalor_MS46000x)currentDut).SetTraceCount(deviceNumberAdjusted,2);

                    // This method sends the point count from field 0 as parsed. It does not use
                    // the frequency table.
                    currentDut.SetSweepPoint(deviceNumberAdjusted, pts);

                    //The IF bandwidth depends on the firmware version.
                    this.ReportActivity("Reading firmware version from active DUT...");
                    // The firmware version text is split on dots, and only the second part is
                    // examined below.
                    string[] firmwareSplit = Strings.Split(currentDut.GetFirmwareVersion().ToString(), ".");

                    long ifbw = 0;
                    // Only the second part is tested, and only for a "2" anywhere in it. "3.2.1"
                    // and "3.12" select field 2, while "3.1.0" selects field 1. A version with no
                    // dot has no second part, and the index throws.
                    if (firmwareSplit[1].Contains("2"))
                    {
                        ifbw = ifbw_ibb;
                    }
                    else
                    {
                        ifbw = ifbw_ibb1;
                    }

                    this.ReportActivity("Setting active DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                    currentDut.SetIFBW(deviceNumberAdjusted, (Rendalor_MS46000x.IFBandwidth)ifbw);
                }
                ProgressBar += 5;

                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                {
                    this.ReportActivity("Activate channel on DUT with serial number : " + channelArray[loopCounter]);
                    deviceNumberAdjusted = loopCounter + 1;
                    currentDut.SetActiveChannel(deviceNumberAdjusted);
                    // Trace 2 of channel 1 gets S21 and trace 2 of channel 2 gets S12. Any channel
                    // number other than 1 would get S12.
                    userTrace = 2;

                    if (deviceNumberAdjusted == 1)
                    {
                        param = "S21";
                        this.ReportActivity("Setting channel 1 = S21...");
                    }
                    else
                    {
                        param = "S12";
                        this.ReportActivity("Setting channel 2 = S12...");
                    }

                    currentDut.SetMeasurementParameter(deviceNumberAdjusted, userTrace, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), param));
                }
                ProgressBar += 5;

                // param now holds the port pair text "12", which both the thru setup and the
                // measurement on each channel use.
                param = "12";

                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                {
                    this.ReportActivity("Activate channel on DUT with serial number : " + channelArray[loopCounter]);
                    deviceNumberAdjusted = loopCounter + 1;
                    currentDut.SetActiveChannel(deviceNumberAdjusted);

                    this.ReportActivity("Please wait for two sweeps to complete...");
                    // Two sweeps are triggered on each channel before its thru is configured and
                    // measured. Coefficients are calculated per channel inside this loop, before
                    // the next channel is activated.
                    currentDut.TriggerSweep();
                    ProgressBar += 5;
                    currentDut.TriggerSweep();
                    ProgressBar += 5;
                    this.ReportActivity("Sweeps completed...");


                    this.ReportActivity("setting scalar Thru Port Cal, PORT12 ...");
                    currentDut.SetCorrectionPortCalibrationType(deviceNumberAdjusted, param, Rendalor_MS46000x.PortCalibrationType.TFRB);

                    this.ReportActivity("Performing Thru calibration for PORT12 pair please wait...");
                    currentDut.PerformPortThruCalibration(deviceNumberAdjusted, param);

                    this.ReportActivity("Calculating and Saving Calibration Coefficients...");
                    currentDut.CalculateAndSaveCalibrationCoefficients(deviceNumberAdjusted);
                    ProgressBar += 5;
                }

                this.ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + path);
                // The file is saved once, after both channels are calibrated, while the last
                // channel from the loop is still active.
                currentDut.SaveCalibrationFile(path);

                // Pass is set first and changed to Fail if any channel reads OFF. Unlike the other
                // methods, which require ON, a state that is neither ON nor OFF does not fail this
                // run.
                returnValue = ReturnCode.TestPass;
                string testResult = PassResultText;

                for (int loopCounter = 0; loopCounter < countValue; loopCounter++)
                {
                    this.ReportActivity("Activate channel on DUT with serial number : " + channelArray[loopCounter]);
                    deviceNumberAdjusted = loopCounter + 1;
                    currentDut.SetActiveChannel(deviceNumberAdjusted);

                    this.ReportActivity("Checking Calibration Status on channel #" + deviceNumberAdjusted + "...");
                    // Each channel is activated before its state is read, so the two reads come
                    // from the two channels in turn.
                    InstrumentObject.State actualCorrectionCalibrationState = currentDut.GetCorrectionsCalibrationState(deviceNumberAdjusted);
                    ProgressBar += 5;

                    //state should be 'on' for user to see corrections applied
                    this.ReportActivity("Returned Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1));

                    //Check the calibration state is in.
                    if (actualCorrectionCalibrationState == InstrumentObject.State.OFF)
                    {
                        returnValue = ReturnCode.TestFail;
                        testResult = FailResultText;
                    }
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                TurnOffVnaAndClose(ref currentDut, 1);
                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        #region Reflection Only

        /// <summary>
        /// This test will perform a reflection only calibration.
        /// measurement on the current DUT.
        /// </summary>
        /// <returns></returns>
        public int ReflectionOnlyCalibration2Port()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;
            // Performs the two-port reflection-only calibration. OPEN, SHORT and LOAD are measured
            // on both ports of the pair while the operator moves the standards between three
            // message boxes. The file is saved only when the correction state reads ON.
            Rendalor_MS46000x currentDut = null;

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // Fields 0 to 9 are parsed before the first prompt, in mixed order. Fields 10 and
                // 11 are parsed only after the session is open, so a bad value there fails after
                // the instrument is connected and the finally block closes it.
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                int pts = Convert.ToInt32(Stimulas[0].Trim());
                float power = Convert.ToSingle(Stimulas[1].Trim());
                // The IF bandwidth is parsed as a whole number. Text with a decimal point, such as
                // "1000.5", makes Convert.ToInt64 throw a FormatException.
                long ifbw = Convert.ToInt64(Stimulas[2].Trim());

                string portPair = Convert.ToString(Stimulas[3].Trim());
                string filePath = Convert.ToString(Stimulas[8].Trim());
                string calFile = Convert.ToString(Stimulas[9].Trim());
                string connector1 = Convert.ToString(Stimulas[4].Trim());
                string connector2 = Convert.ToString(Stimulas[5].Trim());
                string windowsCalKitDefinition = Convert.ToString(Stimulas[6].Trim());
                // Field 7 enables prompt 2 when it reads "YES" in any letter case. Any other text
                // skips that prompt.
                string testOperatorNotification = Convert.ToString(Stimulas[7].Trim());

                string path = System.IO.Path.Combine(filePath, calFile);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 5;

                currentDut = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                // The session opens with DefaultSessionTimeout, 60000 ms, instead of the 900000 ms
                // used by the transmission methods.
                currentDut.OpenSession(DefaultSessionTimeout, false, true, true);

                ProgressBar += 5;

                // Convert.ToUInt32 accepts leading and trailing spaces, so these untrimmed fields
                // still parse. The uint result widens to ulong for the preset helper.
                ulong save_recall = Convert.ToUInt32(Stimulas[10]);
                ulong save_recall_lf = Convert.ToUInt32(Stimulas[11]);
                PerformPresetWithCond(currentDut, save_recall, save_recall_lf); 

                //This will confirm that all existing calibrations were deleted
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFile))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                //NDA unibody only supports up to 4 traces per channel/id.
                currentDut.SetTraceCount(2);
                currentDut.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R2C1);

                int testPort1 = 1;
                int testPort2 = 2;

                // Only the exact text "34" selects ports 3 and 4 with S33 and S44. Any other pair
                // text falls back to ports 1 and 2 with S11 and S22, while the calibration type
                // call below still receives the pair text unchanged.
                if (portPair == "34")
                {
                    ReportActivity("Set Trace-1 = S33 and Trace-2 = S44...");
                    currentDut.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S33"));
                    currentDut.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S44"));

                    testPort1 = 3;
                    testPort2 = 4;
                }
                else
                {
                    ReportActivity("Set Trace-1 = S11 and Trace-2 = S22...");
                    currentDut.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S11"));
                    currentDut.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S22"));
                }
                ProgressBar += 5;

                //get test operators attention to warm up testing then start test
                if ((testOperatorNotification.ToUpper(locale) == "YES") && (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel))
                {
                    throw new OperationCanceledException();
                }

                ReportActivity("Setting DUT IF Bandwidth to " + ifbw + " Hz...");
                // The single-argument SetIFBW overload receives the long value directly, without
                // the IFBandwidth enum cast used in the transmission methods.
                currentDut.SetIFBW(ifbw);
                ProgressBar += 10;

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

                //Build swept table: get the test point count and the start and stop frequency in Hz
                pts = 0;
                decimal startFreq = new decimal(0);
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                // The same -999 truncation rule as the transmission methods. When it applies, both
                // test ports keep their default power. Otherwise each gets the value from field 1.
                if ((int)power != -999)
                {
                    ReportActivity("Setting discrete frequency table Port-" + testPort1 + " and Port-" + testPort2 + " power level to " + power + " dBm..." );
                    currentDut.SetPowerLevelFSEGM(1, testPort1, power) ;
                    currentDut.SetPowerLevelFSEGM(1, testPort2, power);
                }
                else
                    ReportActivity("Calibration will be performed at default power level...");

                ReportActivity("Setting calibration type to FULL1 = 'Reflection only' on port pair: " + portPair + "...");
                // The log text calls FULL1 reflection only. Matching that, only OPEN, SHORT and
                // LOAD are measured below, and no thru.
                currentDut.SetCorrectionPortCalibrationType(1, portPair, Rendalor_MS46000x.PortCalibrationType.FULL1);

                ReportActivity("Setting Cal Method to SOLT...");
                currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);

                ReportActivity("Setting Line Type to Coax...");
                currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);

                ReportActivity("Setting Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                // Connector types are set only when both fields 4 and 5 are non-empty; if either
                // is empty, neither port is changed. Each name must parse as a
                // CalibrationConnectorType, or Enum.Parse throws.
                if (connector1 != "" && connector2 != "")
                {
                    ReportActivity("Set Port-" + testPort1 + " Connector Type = " + connector1 + ", and Port-" + testPort2 + " Connector Type = " + connector2 + "...");
                    currentDut.SetCorrectionPortConnectorType(1, testPort1, (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), connector1));
                    currentDut.SetCorrectionPortConnectorType(1, testPort2, (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), connector2));
                }

                // The standards are swapped between the ports so that each port sees OPEN, SHORT
                // and LOAD over three rounds: OPEN/SHORT, SHORT/OPEN, then LOAD/LOAD. MsgBox
                // defaults to an OK-only box, so the operator cannot cancel at these steps.
                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " OPEN reflection standard to PORT-" + testPort1 + " of DUT" + Environment.NewLine + "Connect: "
                                 + windowsCalKitDefinition + " SHORT reflection standard to PORT-" + testPort2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring OPEN standard at PORT-" + testPort1 + ", and SHORT standard at PORT-" + testPort2 + "...");
                currentDut.PerformMeasureOPENCalibrationStandard(1, testPort1);
                currentDut.PerformMeasureSHORTCalibrationStandard(1, testPort2);
                ReportActivity("Measurement completed...");
                ProgressBar += 20;

                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " SHORT reflection standard to PORT-" + testPort1 + " of DUT" + Environment.NewLine + "Connect: "
                    + windowsCalKitDefinition + " OPEN reflection standard to PORT-" + testPort2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring SHORT standard at PORT-" + testPort1 + ", and OPEN standard at PORT-" + testPort2 + "...");
                currentDut.PerformMeasureSHORTCalibrationStandard(1, testPort1);
                currentDut.PerformMeasureOPENCalibrationStandard(1, testPort2);
                ReportActivity("Measurement completed...");
                ProgressBar += 20;


                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " LOAD reflection standard to PORT-" + testPort1 + " of DUT" + Environment.NewLine + "Connect: "
                + windowsCalKitDefinition + " LOAD reflection standard to PORT-" + testPort2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring LOAD standard at PORT-" + testPort1 + ", and LOAD standard at PORT-" + testPort2 + "...");
                currentDut.PerformMeasureLOADCalibrationStandard(1, testPort1);
                currentDut.PerformMeasureLOADCalibrationStandard(1, testPort2);
                ReportActivity("Measurement completed...");
                ProgressBar += 20;

                ReportActivity("Calculating and Applying Calibration Coefficients...");
                // Coefficients are calculated from the six standard measurements. The state read
                // next decides both whether the file is saved and the test result.
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Checking Calibration Status...");

                InstrumentObject.State correction_cal_state = currentDut.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + correction_cal_state.ToString().Remove(0, 1) + "...");

                // The file is saved only when the state is ON, so a failed calibration leaves no
                // file at the path that was just deleted.
                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving DUT state with calibration applied to file on internal disk. Path and file name = " + path + "...");
                    currentDut.SaveCalibrationFile(path);
                }
                else
                    ReportActivity("Calibration is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");

                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                string testResult = string.Empty;
                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        /// <summary>
        /// Performs the one-port reflection-only calibration on the port given in field 3. The
        /// instrument comes from the model-number factory and is set up for a single Log-Mag trace.
        /// OPEN, SHORT and LOAD are measured one after another, each preceded by an OK-only message
        /// box, and the file is saved only when the correction state reads ON.
        /// </summary>
        public int ReflectionOnlyCalibration1Port()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;
            Rendalor_MS46000x currentDut = null;
            VectorNetworkAnalyzerFactory.ModelNumber vnaModel = default(VectorNetworkAnalyzerFactory.ModelNumber);
            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                //Parse each array element into correct data type for use in MS46XXXX library.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                float power = Convert.ToSingle(Stimulas[1].Trim());
                long ifbw = Convert.ToInt64(Stimulas[2].Trim());
                // The port is parsed as an integer. For the calibration type call it is converted
                // back to text, so 2 becomes "2".
                int port = Convert.ToInt32(Stimulas[3].Trim());
                string connector = Convert.ToString(Stimulas[4].Trim());
                // The cal kit name shown in the message boxes comes from field 6. Field 5 is not
                // read by this method.
                string windowsCalKitDefinition = Convert.ToString(Stimulas[6].Trim());
                string testOperatorNotification = Convert.ToString(Stimulas[7].Trim());
                string filePath = Convert.ToString(Stimulas[8].Trim());
                string calFile = Convert.ToString(Stimulas[9].Trim());
                // SParameter is passed to the single-trace setup helper together with the Log-Mag
                // display type.
                string paramiter = specsRow["SParameter"].ToString();

                string path = System.IO.Path.Combine(filePath, calFile);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 5;

                // An invalid model number throws a plain Exception after the first prompt, before
                // any session is opened.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref vnaModel))
                    currentDut = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(vnaModel, (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                else
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);

                ReportActivity("Opening DUT session...");
                currentDut.OpenSession(DefaultSessionTimeout, false, true, true);

                ProgressBar += 5;

                ulong save_recall = Convert.ToUInt32(Stimulas[10]);
                ulong save_recall_lf = Convert.ToUInt32(Stimulas[11]);
                PerformPresetWithCond(currentDut, save_recall, save_recall_lf);

                ReportActivity("Turning off High Isolation Mode...");
                // High isolation and phase compensation are forced off after the conditional
                // preset and before the old file is deleted.
                currentDut.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity("Turning off Phase Compensation...");
                currentDut.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                //Clear any existiong calibrations from channel
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFile))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                //Set up DUT for single trace/channel and verify S11 parameter

                SetDUTSngTraceLayoutFormatSParamResponse(currentDut, paramiter, VectorNetworkAnalyzer_Base.DisplayType.LogMag, "Log-Mag");
                // Reference position 10 is applied to trace 1 of channel 1 after the single-trace
                // setup.
                currentDut.SetTraceReferencePosition(1, 1, 10);

                SetDUTIFBW(currentDut, (long)ifbw);
                // Waits twice DefaultSetTime after the IF bandwidth change before the bar advances
                // and the optional prompt appears.
                Thread.Sleep(DefaultSetTime * 2);

                ProgressBar += 5;

                if (testOperatorNotification.ToUpper(locale) == "YES")
                {
                    if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException();
                    }
                }

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

                //Build swept table: get the test point count and the start and stop frequency in Hz
                pts = 0;
                decimal startFreq = new decimal(0);
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                if ((int)power != -999)
                {
                    ReportActivity("Setting discrete frequency table PORT-" + port + " power level to " + power + " dBm...");
                    // Only the chosen port gets a segment power. The -999 truncation rule used
                    // elsewhere applies here too.
                    currentDut.SetPowerLevelFSEGM(1, port, power);
                }
                else
                    ReportActivity("Calibration will be performed at default power level...");

                ReportActivity("Setting calibration type to FULL1 = 'Reflection only' on PORT- " + port + "...");
                // The port is passed as text here, while the connector and measurement calls below
                // take it as an integer.
                currentDut.SetCorrectionPortCalibrationType(1, port.ToString(), Rendalor_MS46000x.PortCalibrationType.FULL1);

                ReportActivity("Setting Cal Method to SOLT...");
                currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);

                ReportActivity("Setting Line Type to Coax...");
                currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);

                ReportActivity("Setting Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                ReportActivity("Set PORT-" + port + " Connector Type = " + connector + "...");
                // The connector name must parse as a CalibrationConnectorType. Unlike the two-port
                // method, it is set with no empty-field check, so an empty field throws.
                currentDut.SetCorrectionPortConnectorType(1, port, (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), connector));

                // Each standard is preceded by an OK-only box, so the operator confirms the
                // connection but cannot cancel at these steps.
                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " OPEN reflection standard to PORT-" + port + " of DUT", MsgBoxStyle.OkOnly);

                ReportActivity("Measuring OPEN standard at PORT-" + port + "...");
                currentDut.PerformMeasureOPENCalibrationStandard(1, port);
                ReportActivity("Measurement completed...");

                ProgressBar += 20;

                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " SHORT reflection standard to PORT-" + port + " of DUT", MsgBoxStyle.OkOnly);

                ReportActivity("Measuring SHORT standard at PORT-" + port + "...");
                currentDut.PerformMeasureSHORTCalibrationStandard(1, port);
                ReportActivity("Measurement completed...");

                ProgressBar += 20;


                Interaction.MsgBox("Connect: " + windowsCalKitDefinition + " LOAD reflection standard to PORT-" + port + " of DUT", MsgBoxStyle.OkOnly);

                ReportActivity("Measuring LOAD standard at PORT-" + port + "...");
                currentDut.PerformMeasureLOADCalibrationStandard(1, port);
                ReportActivity("Measurement completed...");

                ProgressBar += 20;

                ReportActivity("Calculating and Applying Calibration Coefficients...");
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Checking Calibration Status...");

                InstrumentObject.State correction_cal_state = currentDut.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + correction_cal_state.ToString().Remove(0, 1) + "...");

                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving DUT state with calibration applied to file on internal disk. Path and file name = " + path + "...");
                    // The save happens only on the ON path. The result below uses the same state,
                    // so a saved file and a pass always go together.
                    currentDut.SaveCalibrationFile(path);
                }
                else
                    ReportActivity("Calibration is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");

                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                string testResult = string.Empty;
                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }


        /// <summary>
        /// Performs the one-port waveguide reflection calibration with three offset shorts. It
        /// writes the kit, label, cutoff frequency, dielectric constant and three offset lengths to
        /// channel 1, reads each one back and stops on any mismatch, then measures the three shorts
        /// and saves the file when the correction state reads ON.
        /// </summary>
        public int ReflectionOnlyCalibration1PortWGSSST()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;

            Rendalor_MS46000x currentDut = null;

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");

                //Parse each array element into correct data type for use in MS46XXXX library.
                int pts = Convert.ToInt32(Stimulas[0].Trim());
                float power = Convert.ToSingle(Stimulas[1].Trim());
                long ifbw = Convert.ToInt64(Stimulas[2].Trim());
                // The port is used as an integer for the power and measurement calls and as text
                // for the calibration type.
                int port = Convert.ToInt32(Stimulas[3].Trim());

                string waveguideKit = Convert.ToString(Stimulas[4].Trim());
                string waveguideLabel = Convert.ToString(Stimulas[5].Trim());

                // The cutoff is entered in GHz and the offset lengths in mm. Each is scaled to Hz
                // or metres when written, and the read-back is scaled back before the comparison.
                double cutOffFrequency = Convert.ToDouble(Stimulas[6].Trim());
                double dielectricConstant = Convert.ToDouble(Stimulas[7].Trim());

                double offsetShortLength_1 = Convert.ToDouble(Stimulas[8].Trim());
                double offsetShortLength_2 = Convert.ToDouble(Stimulas[9].Trim());
                double offsetShortLength_3 = Convert.ToDouble(Stimulas[10].Trim());

                string testOperatorNotification = Convert.ToString(Stimulas[11].Trim());

                string filePath = Convert.ToString(Stimulas[12].Trim());
                string calFile = Convert.ToString(Stimulas[13].Trim());

                //if we need to accept more parameters in future and old calibration scripts still should work, we need to get
                //total length of stimulus field.
                bool setCalibrationTypeAsOneTime = false;
                // With 17 or more fields, index 16 exists and is read as the flag. With 16 or
                // fewer, the flag stays false and the instrument is built from devInfo as in the
                // other methods.
                if (Stimulas.Length >= 17 )
                {
                    setCalibrationTypeAsOneTime = Convert.ToBoolean(Stimulas[16].Trim());
                }

                string paramiter = specsRow["SParameter"].ToString();

                string path = System.IO.Path.Combine(filePath, calFile);

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 5;
               
                //Get the VNA object for the instrument from the test socket assets.
                if (setCalibrationTypeAsOneTime)
                {
                    // When the flag is set, the first analyzer that GetVectorNetworkAnalyzers
                    // returns for the test assets is used instead. If assets is not a
                    // List<List<object>>, or the entry is not a Rendalor_MS46000x, the cast throws
                    // and the run ends as HardFail.
                    currentDut = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers((List<List<object>>)assets, 1)[0];
                }
                else
                    currentDut = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                
                ReportActivity("Opening DUT session...");
                currentDut.OpenSession(DefaultSessionTimeout, false, true, true);

                ProgressBar += 5;

                // Fields 14 and 15 are parsed untrimmed, which Convert.ToUInt32 accepts, and are
                // parsed only after the session is open.
                ulong save_recall = Convert.ToUInt32(Stimulas[14]);
                ulong save_recall_lf = Convert.ToUInt32(Stimulas[15]);
                PerformPresetWithCond(currentDut, save_recall, save_recall_lf);

                //This will confirm that all existing calibrations were deleted
                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError = currentDut.GetSystemError();
                if (lastReturnedError.Contains(calFile))
                {
                    throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                //Set up DUT for single trace/channel and verify S11 parameter
                SetDUTSngTraceLayoutFormatSParamResponse(currentDut, paramiter, VectorNetworkAnalyzer_Base.DisplayType.SMITH, "Smith");

                //Set IFBW
                SetDUTIFBW(currentDut, (long)ifbw);
               
                ProgressBar += 5;

                if (testOperatorNotification.ToUpper(locale) == "YES")
                {
                    if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException();
                    }
                }

                //Get the frequency specifications table
                DataTable specDataTable = new DataTable();
                GetSpecDataTable((Adapter)adapter, ref specDataTable);

                //Build swept table: get the test point count and the start and stop frequency in Hz
                pts = 0;
                decimal startFreq = new decimal(0);
                decimal stopFreq = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref pts, ref startFreq);
                SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, startFreq / new decimal(1000000), stopFreq / new decimal(1000000), 1, pts, "Parameter1");
                ProgressBar += 5;

                if ((int)power != -999)
                {
                    ReportActivity("Setting discrete frequency table PORT-" + port + " power level to " + power + " dBm...");
                    currentDut.SetPowerLevelFSEGM(1, port, power);
                }
                else
                    ReportActivity("Calibration will be performed at default power level...");

                ReportActivity("Setting calibration type to FULL1 = 'Reflection only' on PORT- " + port + "...");
                currentDut.SetCorrectionPortCalibrationType(1, port.ToString(), Rendalor_MS46000x.PortCalibrationType.FULL1);

                ReportActivity("Setting cal method to SSST...");
                // The SSST method is selected on channel 1 before the line type and kit. The later
                // read-back checks cover the kit, label, cutoff, dielectric constant and offsets,
                // but not this setting.
                currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SSST);

                ReportActivity("Setting line type to Waveguide...");
                currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.WAVEGUIDE);

                ReportActivity("Select Waveguide kit = " + waveguideKit + "...");
                currentDut.SetCorrectionWaveGuideKitType(1, waveguideKit);

                ReportActivity("Verify correct Kit is selected = " + waveguideKit + "...");
                string get_waveguide_kit = currentDut.GetCorrectionWaveGuideKitType(1);

                if (waveguideKit != get_waveguide_kit)
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide kit type. Expected: " + waveguideKit + ", DUT returned: " + get_waveguide_kit);
                }

                ReportActivity("Setting Waveguide kit label = " + waveguideKit + waveguideLabel + "...");
                // The label written is the kit and label joined with no separator, so kit "A" and
                // label "B" give "AB". The read-back must equal that exactly.
                currentDut.SetCorrectionWaveGuideLabel(1, waveguideKit + waveguideLabel);
                string get_waveguide_label = currentDut.GetCorrectionWaveGuideLabel(1);
                if ((waveguideKit + waveguideLabel) != get_waveguide_label)
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide kit label. Expected: " + waveguideKit + waveguideLabel + ", DUT returned: " + get_waveguide_label);
                }


                ReportActivity("Setting Waveguide cutoff frequency to: " + cutOffFrequency + " GHz");
                // The cutoff in GHz is multiplied by 10^9 and sent in Hz, so 6.5 becomes
                // 6,500,000,000. The read-back is divided by 10^9, and both sides are cast to
                // decimal, which keeps at most 15 significant digits, before an exact comparison.
                currentDut.SetCorrectionWaveGuideCutoffFrequency(1, cutOffFrequency * Math.Pow(10, 9));
                double get_waveguide_cutoff = currentDut.GetCorrectionWaveGuideCutoffFrequency(1);
                if ((decimal)cutOffFrequency != (decimal)(get_waveguide_cutoff / Math.Pow(10, 9)))
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide kit lower cutoff frequency. Expected: " + (decimal)cutOffFrequency + " GHz, DUT returned: " + (decimal)(get_waveguide_cutoff / Math.Pow(10, 9)) + " GHz");
                }

                ReportActivity("Setting Waveguide dielectric constant to: " + dielectricConstant);
                // The dielectric constant is sent unscaled and compared after the same decimal
                // cast of both values.
                currentDut.SetCorrectionWaveGuideDielectricConstant(1,dielectricConstant);
                double get_waveguide_dialectric = currentDut.GetCorrectionWaveGuideDielectricConstant(1);
                if ((decimal)dielectricConstant != (decimal)get_waveguide_dialectric)
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide dielectric constant. Expected: " + (decimal)dielectricConstant + ", DUT returned: " + (decimal)get_waveguide_dialectric);
                }

                ReportActivity("Setting Waveguide Offset-1 length to: " + offsetShortLength_1 + " mm");
                // Offset lengths are converted from mm to metres by dividing by 1000, so 3.5 mm is
                // written as 0.0035. The read-back is multiplied by 1000 before the decimal
                // comparison. The second argument selects offset 1, 2 or 3.
                currentDut.SetCorrectionWaveGuideShortOffsetLength(1, 1, offsetShortLength_1/1000);
                double offset_Short_Offset_Len_1 = currentDut.GetCorrectionWaveGuideShortOffsetLength(1, 1);

                if ((decimal)offsetShortLength_1 != (decimal)(offset_Short_Offset_Len_1 * 1000))
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide length for offset short-1. Expected: " + (decimal)offsetShortLength_1 + " mm, DUT returned: " + (decimal)(offset_Short_Offset_Len_1 * 1000) + " mm");
                }

                ReportActivity("Setting Waveguide Offset-2 length to: " + offsetShortLength_2 + " mm");
                currentDut.SetCorrectionWaveGuideShortOffsetLength(1, 2, offsetShortLength_2/1000);
                double offset_Short_Offset_Len_2 = currentDut.GetCorrectionWaveGuideShortOffsetLength(1, 2);
                if ((decimal)offsetShortLength_2 != (decimal)(offset_Short_Offset_Len_2 * 1000))
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide length for offset short-2. Expected: " + (decimal)offsetShortLength_2 + " mm, DUT returned: " + (decimal)(offset_Short_Offset_Len_2 * 1000) + " mm");
                }

                ReportActivity("Setting Waveguide Offset-3 length to: " + offsetShortLength_3 + " mm");
                currentDut.SetCorrectionWaveGuideShortOffsetLength(1, 3, offsetShortLength_3 / 1000);
                double offset_Short_Offset_Len_3 = currentDut.GetCorrectionWaveGuideShortOffsetLength(1, 3);
                if ((decimal)offsetShortLength_3 != (decimal)(offset_Short_Offset_Len_3 * 1000))
                {
                    throw new OperationCanceledException("The DUT returned incorrect waveguide length for offset short-3. Expected: " + (decimal)offsetShortLength_3 + " mm, DUT returned: " + (decimal)(offset_Short_Offset_Len_3 * 1000) + " mm");
                }

                Interaction.MsgBox("Connect: " + offsetShortLength_1 + " mm waveguide offset to PORT-" + port + " of DUT." + Environment.NewLine + Environment.NewLine + "Ensure offset aperture is properly aligned with DUT waveguide aperture" + Environment.NewLine + Environment.NewLine + "Place flush short on end of offset and secure using standard fasteners");

                ReportActivity("Measuring " + offsetShortLength_1 + " mm waveguide offset standard at PORT-" + port + "...");
                // Each offset is measured as a SHORT standard. The third argument is its offset
                // index, taken in the order 1, 2, 3, and each measurement follows an OK-only
                // message box.
                currentDut.PerformMeasureSHORTCalibrationStandard(1, port, 1);
                ReportActivity("Measurement completed...");

                ProgressBar += 20;

                Interaction.MsgBox("Connect: " + offsetShortLength_2 + " mm waveguide offset to PORT-" + port + " of DUT." + Environment.NewLine + Environment.NewLine + "Ensure offset aperture is properly aligned with DUT waveguide aperture" + Environment.NewLine + Environment.NewLine + "Place flush short on end of offset and secure using standard fasteners");

                ReportActivity("Measuring " + offsetShortLength_2 + " mm waveguide offset standard at PORT-" + port + "...");
                currentDut.PerformMeasureSHORTCalibrationStandard(1, port, 2);
                ReportActivity("Measurement completed...");

                ProgressBar += 20;


                Interaction.MsgBox("Connect: " + offsetShortLength_3 + " mm waveguide offset to PORT-" + port + " of DUT." + Environment.NewLine + Environment.NewLine + "Ensure offset aperture is properly aligned with DUT waveguide aperture" + Environment.NewLine + Environment.NewLine + "Place flush short on end of offset and secure using standard fasteners");

                ReportActivity("Measuring " + offsetShortLength_3 + " mm waveguide offset standard at PORT-" + port + "...");
                currentDut.PerformMeasureSHORTCalibrationStandard(1, port, 3);
                ReportActivity("Measurement completed...");
                ProgressBar += 20;


                ReportActivity("Calculating and Applying Calibration Coefficients...");
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                // Waits one second after the coefficients are calculated, before the correction
                // state is read.
                System.Threading.Thread.Sleep(1000);

                ReportActivity("Checking Calibration Status...");

                InstrumentObject.State correction_cal_state = currentDut.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned Calibration Status = " + correction_cal_state.ToString().Remove(0, 1) + "...");

                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving DUT state with calibration applied to file on internal disk. Path and file name = " + path + "...");
                    currentDut.SaveCalibrationFile(path);
                    // Waits two seconds after the save. This happens only on the ON path.
                    System.Threading.Thread.Sleep(2000);
                }
                else
                    ReportActivity("Calibration is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");

                ProgressBar = 90;

                //state should be 'on' for user to see corrections applied
                string testResult = string.Empty;
                if (correction_cal_state == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                ////Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        #endregion

        #region Factory Calibration

        /// <summary>
        /// Prepares the instrument for factory calibration, returns it to local control and
        /// records the operator's pass/fail answer.
        /// </summary>
        /// <returns></returns>
        public int FactoryCalibration()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;

            // Creates the object with the factory and opens a 100000 ms session. It resets the
            // instrument, switches off high isolation and phase compensation, sets a linear sweep,
            // then hands the instrument back to local control before any prompt.
            Rendalor_MS46000x currentDut = null;
            VectorNetworkAnalyzerFactory.ModelNumber vnaModel = default(VectorNetworkAnalyzerFactory.ModelNumber);

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;
                
                // This method reads no specs row or Stimulas field. The model number check is the
                // first step that can fail.
                if (VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref vnaModel))
                    currentDut = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(vnaModel, (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                else
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);

                ReportActivity("Opening DUT session...");
                //Open a session to the 'device under test'.
                currentDut.OpenSession(100000, false, true, true);

                //Increment progress bar
                ProgressBar += 3;

                //preset the DUT to a known value
                ReportActivity("Resetting DUT to default setup...");
                currentDut.Preset(false);

                ReportActivity("Turning off High Isolation Mode...");
                currentDut.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity("Turning off Phase Compensation...");
                currentDut.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                //Increment progress bar
                ProgressBar += 10;

                ReportActivity("Setting DUT Sweep type to Linear ...");
                currentDut.SetSweepType(1, Rendalor_MS46000x.SweepType.LinearFrequency);

                ReportActivity("Clearing Service Log...");
                currentDut.ClearServiceLog();

                ReportActivity("Returning DUT to Local Control...");
                // ReturnToLocalControl runs before both prompts. After it, the instrument gets no
                // further command until the finally block.
                currentDut.ReturnToLocalControl();
                
                //Update the progress bar
                ProgressBar += 5;

                //get test operators attention to warm up testing then start test
                if (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException();
                }

                // Prompt 2 is YesNoCancel. Yes gives Pass, Cancel throws and ends as HardFail, and
                // No or any other answer gives Fail.
                var result = ShowTestPrompt(2u, MsgBoxStyle.YesNoCancel);

                //Update the progress bar
                ProgressBar = 80;

                string testResult = string.Empty;

                if (result == MsgBoxResult.Yes)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else if (result == MsgBoxResult.Cancel)
                {
                    throw new OperationCanceledException("Test is cancelled.");
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                // Apart from the extra true argument, this is the same call the other methods use
                // to save their result.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow, true);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                TurnOffVnaAndClose(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }
        #endregion



        #region RF Calibration

        /// <summary>
        /// This performs and RF calibration on the currently connected BenchTop VNA
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        public int Full2PortCalibration()
        {
            //preset return value to something other than 'pass' or 'fail' to catch potential 'hard' errors
            var returnValue = ReturnCode.TestAborted;
            // Performs a full two-port SOLT calibration on the pair given in field 4. It sets
            // connector types and the thru length, loss and frequency, measures OPEN, SHORT and
            // LOAD on both ports over three rounds, and then measures the thru. The file is saved,
            // and the run passes, only when the correction state reads ON.
            Rendalor_MS46000x currentDut = null;
            VectorNetworkAnalyzerFactory.ModelNumber vnaModel = default(VectorNetworkAnalyzerFactory.ModelNumber);

            try
            {
                //report progress to beginning of function
                ProgressBar = 1;

                //Get information describing the test from the database specifications table.
                DataRow specsRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
                if (specsRow == null)
                {
                    //Can't run tests without reading in from Database throw a NullReferenceException
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                //Split the Stimulas field into the array 
                string[] Stimulas = Strings.Split(specsRow["Stimulas"].ToString(), ",");
                // Fields 0 to 14 are all parsed before the first prompt. Fields 1, 11 and 12 must
                // read True or False, or Convert.ToBoolean throws.
                int testPoints = Convert.ToInt32(Stimulas[0].Trim());
                bool lowFreqCal = Convert.ToBoolean(Stimulas[1].Trim());
                long ifbw = Convert.ToInt64(Stimulas[2].Trim());
                float power = Convert.ToSingle(Stimulas[3].Trim());
                string portPair = Convert.ToString(Stimulas[4].Trim());
                string port1UserConnectorType = Convert.ToString(Stimulas[5].Trim());
                string port2UserConnectorType = Convert.ToString(Stimulas[6].Trim());
                string connectionInstruction_1 = Convert.ToString(Stimulas[7].Trim());
                double length = Convert.ToDouble(Stimulas[8].Trim());
                double loss = Convert.ToDouble(Stimulas[9].Trim());
                decimal freq = Convert.ToDecimal(Stimulas[10].Trim());
                bool enableMultiport = Convert.ToBoolean(Stimulas[11].Trim());
                // Here the operator notification flag is a boolean, unlike the "YES" text the
                // reflection methods use. When it is false, prompt 1 is skipped entirely.
                bool testOperatorNotification = Convert.ToBoolean(Stimulas[12].Trim());
                string filePath = Convert.ToString(Stimulas[13].Trim());
                string calFile = Convert.ToString(Stimulas[14].Trim());

                ProgressBar += 3;

                decimal freqStop = new decimal(0);
                // The return values reach the instrument, not the ref arguments. The StartFreq
                // result becomes the start and the StopFreq result becomes the stop. freqStart and
                // freqStop appear only in the log line until the frequency-table branch overwrites
                // them.
                decimal CW_Freq = GetFrequencyInHertz(ref freqStop, specsRow, "StopFreq");
                decimal freqStart = new decimal(0);
                decimal freqStop_Freq = GetFrequencyInHertz(ref freqStart, specsRow, "StartFreq");

                decimal FreqConvFactor = InstrumentObject.ConvertToHertz(freq, InstrumentObject.FrequencyUnit.GHz);

                // The pair text is split into its first two characters, so "12" gives ports 1 and
                // 2. A pair text of one character makes Substring(1, 1) throw.
                string portPair1 = portPair.Substring(0, 1); 
                string portPair2 = portPair.Substring(1, 1); 

                ProgressBar += 5;

                //get test operators attention to warm up testing then start test
                if (testOperatorNotification && (ShowTestPrompt(1u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel))
                {
                    throw new OperationCanceledException();
                }

                ProgressBar += 3;

                if(VectorNetworkAnalyzerFactory.IsModelNumberValid(GenericTestClass.ModelNumberWithoutRev(devInfo.ModelNumber), ref vnaModel))
                    currentDut = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.Create(vnaModel, (InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                else
                    throw new Exception("Model Number is not valid: " + devInfo.ModelNumber);

                ReportActivity("Opening DUT session...");
                // The session timeout is three times DefaultSessionTimeout, which is 180000 ms.
                currentDut.OpenSession(DefaultSessionTimeout * 3, false, true, true);

                ProgressBar += 3;

                ReportActivity("Resetting DUT to default setup...");
                currentDut.Preset(false);

                ReportActivity("Turning off High Isolation Mode...");
                currentDut.SetHighIsolationState(InstrumentObject.State.OFF, 1);

                ReportActivity("Turning off Phase Compensation...");
                currentDut.SetPhaseCompensationState(1, InstrumentObject.State.OFF);

                string path = System.IO.Path.Combine(filePath, calFile);

                ReportActivity("Deleting existing calibration file: " + path + " if present...");
                currentDut.ClearError();
                currentDut.DeleteFile(path);
                string lastReturnedError1 = currentDut.GetSystemError();
                if (lastReturnedError1.Contains(calFile))
                {
                    throw new OperationCanceledException("Previous RF Calibration file could not be deleted please check: " + path + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
                }

                ProgressBar += 3;

                ReportActivity("Setting Start frequency to " + freqStart + " " + specsRow["StartFreqUnits"].ToString() + " and Stop Frequency to " + freqStop + " " + specsRow["StopFreqUnits"].ToString() + "...");
                // Start and stop are set on channel 1 before either sweep branch. A false return
                // from the helper throws and ends the run as HardFail.
                if (!SetShocklineStartStopFrequencies(currentDut, 1, freqStop_Freq, CW_Freq))
                {
                    throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
                }

                // When field 1 is True, the sweep comes from the frequency table, followed by
                // SetAverageCountFSEGM(1, 1) and the three-argument SetIFBW. Otherwise the
                // stimulus point count drives a linear sweep with averaging off.
                if (lowFreqCal)
                {
                    //Get the frequency specifications table
                    DataTable specDataTable = new DataTable();
                    GetSpecDataTable((Adapter)adapter, ref specDataTable);

                    //Build swept table from the specifications
                    testPoints = 0;
                    // From here on, freqStart holds the start frequency in Hz written by the helper
                    // and freqStop the stop frequency in Hz it returns. The next call divides both
                    // by 1,000,000, so a start frequency of 2,000,000 Hz is passed as 2.
                    freqStop = GetTestPointsCountStartAndStopFrequency(currentDut, specDataTable, ref testPoints, ref freqStart);
                    SetDUTDiscreteFrequencyListFilterLow(currentDut, specsRow, specDataTable, freqStart / new decimal(1000000), freqStop / new decimal(1000000), 1, testPoints, "Parameter1");

                    ReportActivity("Setting DUT Trace averaging to OFF...");
                    currentDut.SetAverageCountFSEGM(1, 1);

                    ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                    currentDut.SetIFBW(1, 1, ifbw);
                }
                else
                {
                    ReportActivity("Test will be run using Linar sweep with " + testPoints + " Sweep Points...");
                    ReportActivity("Setting Sweep Points on VNA...");
                    // Field 0's point count is used only on this branch. The other branch
                    // overwrites testPoints from the frequency table.
                    currentDut.SetSweepPoint((long)testPoints);
                    Thread.Sleep(DefaultSetTime);

                    ReportActivity("Setting DUT Trace averaging to OFF...");
                    currentDut.SetAverageState(1, InstrumentObject.State.OFF);

                    ReportActivity("Setting DUT IF Bandwidth to " + ifbw.ToString(locale) + " Hz...");
                    currentDut.SetIFBW(1, ifbw);
                }

                ProgressBar += 5;

                ReportActivity("Setting DUT Trace Smoothing to OFF...");
                currentDut.SetSmoothingState(1, InstrumentObject.State.OFF);

                // Both ports of the pair get the power from field 3. The port text must parse as
                // an integer, and lowFreqCal is passed as the last argument.
                SetDUTPower(currentDut, 1, System.Convert.ToInt32(portPair1), power, lowFreqCal);
                SetDUTPower(currentDut, 1, System.Convert.ToInt32(portPair2), power, lowFreqCal);

                ReportActivity("Setting DUT Trace count to 4...");
                // Four traces cover every combination of the pair's two ports. With "12" they
                // become S11, S12, S21 and S22 on traces 1 to 4.
                currentDut.SetTraceCount(1, 4);

                ProgressBar += 3;

                ReportActivity("Setting trace 1 Parameter type to S" + portPair1 + portPair1 + "...");
                currentDut.SetMeasurementParameter(1, 1, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + portPair1 + portPair1));

                ReportActivity("Setting trace 2 Parameter type to S" + portPair1 + portPair2 + "...");
                currentDut.SetMeasurementParameter(1, 2, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + portPair1 + portPair2));

                ReportActivity("Setting trace 3 Parameter type to S" + portPair2 + portPair1 + "...");
                currentDut.SetMeasurementParameter(1, 3, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + portPair2 + portPair1));

                ReportActivity("Setting trace 4 Parameter type to S" + portPair2 + portPair2 + "...");
                currentDut.SetMeasurementParameter(1, 4, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S" + portPair2 + portPair2));

                ReportActivity("Setting up DUT for a FULL 2 Port RF Calibration...");
                // FULL2 sets up a full two-port calibration on the pair. The OPEN, SHORT and
                // LOAD measurements below and the thru then fill in every term it needs before the
                // coefficients are calculated.
                currentDut.SetCorrectionPortCalibrationType(1, portPair, Rendalor_MS46000x.PortCalibrationType.FULL2);

                ProgressBar += 5;

                ReportActivity("Setting RF Calibration Method to SOLT...");
                currentDut.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);

                ReportActivity("Setting RF Calibration Line Type to Coax...");
                currentDut.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);

                ReportActivity("Setting RF Calibration Load type to Fixed...");
                currentDut.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

                ReportActivity("Turn RF Calibration Isolation correction coeff to OFF...");
                currentDut.SetCorrectionIsolationCoeffUseState(1, InstrumentObject.State.OFF);

                ProgressBar += 5;

                ReportActivity("Set Port-" + portPair1 + " Connector Type = " + port1UserConnectorType + ", and Port-" + portPair2 + " Connector Type = " + port2UserConnectorType + "...");
                currentDut.SetCorrectionPortConnectorType(1, Convert.ToInt32(portPair1), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), port1UserConnectorType));
                currentDut.SetCorrectionPortConnectorType(1, Convert.ToInt32(portPair2), (Rendalor_MS46000x.CalibrationConnectorType)Enum.Parse(typeof(Rendalor_MS46000x.CalibrationConnectorType), port2UserConnectorType));

                ReportActivity("Set RF Calibration Thru Length to: " + length + ", mm...");
                // The length is divided by 1000 before it is sent, so 10 mm is written as 0.01.
                // The other thru setups in this class send the field unscaled.
                currentDut.SetCorrectionPortCalibrationThruLength(1, portPair, length / 1000);

                ReportActivity("Set RF Calibration Thru Line Loss to: " + loss + ", dB/mm...");
                currentDut.SetCorrectionPortCalibrationThruLoss(1, portPair, loss);

                ReportActivity("Set RF Calibration Thru Loss Frequency to: " + freq + "GHz...");
                currentDut.SetCorrectionPortCalibrationThruFrequencyHz(1, portPair, FreqConvFactor);

                ProgressBar += 5;

                //Let the operator know what to expect during test.
                if (ShowTestPrompt(2u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                {
                    throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                }

                ProgressBar += 10;

                // The three rounds match the two-port reflection method: OPEN/SHORT, SHORT/OPEN,
                // then LOAD/LOAD, each after an OK-only box. The thru is measured after them.
                Interaction.MsgBox("Connect: " + connectionInstruction_1 + " OPEN reflection standard to PORT-" + portPair1 + " of DUT" + Environment.NewLine + "Connect: " + connectionInstruction_1 + " SHORT reflection standard to PORT-" + portPair2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring OPEN standard at PORT-" + portPair1 + ", and SHORT standard at PORT-" + portPair2 + "...");
                currentDut.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(portPair1));
                currentDut.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(portPair2));
                ReportActivity("Measurement completed...");
                ProgressBar += 5;

                Interaction.MsgBox("Connect: " + connectionInstruction_1 + " SHORT reflection standard to PORT-" + portPair1 + " of DUT" + Environment.NewLine + "Connect: " + connectionInstruction_1 + " OPEN reflection standard to PORT-" + portPair2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring SHORT standard at PORT-" + portPair1 + ", and OPEN standard at PORT-" + portPair2 + "...");
                currentDut.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(portPair1));
                currentDut.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(portPair2));
                ReportActivity("Measurement completed...");
                ProgressBar += 5;

                Interaction.MsgBox("Connect: " + connectionInstruction_1 + " LOAD reflection standard to PORT-" + portPair1 + " of DUT" + Environment.NewLine + "Connect: " + connectionInstruction_1 + " LOAD reflection standard to PORT-" + portPair2 + " of DUT" + Environment.NewLine);
                ReportActivity("Measuring LOAD standard at PORT-" + portPair1 + ", and LOAD standard at PORT-" + portPair2 + "...");
                currentDut.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(portPair1));
                currentDut.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(portPair2));
                ReportActivity("Measurement completed...");
                ProgressBar += 5;

                // Both branches measure the same thru after prompt 3. The True branch only shows
                // an extra notice box first.
                if (enableMultiport)
                {
                    Interaction.MsgBox("Test Operator & Test engineer please note:" + Environment.NewLine + "The RF Calibration method is set to perform the thru" + Environment.NewLine + "using 'Hybrid-Recirocal-Thru'(HRT), via stimulus field flag 11" + Environment.NewLine + Environment.NewLine + "HRT is not yet supported by MS46131A models." + Environment.NewLine + Environment.NewLine + "Please follow the Thru connection instructions at the next prompt");

                    if (ShowTestPrompt(3u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                    }

                    ReportActivity("Performing THRU Calibration on Ports " + portPair + "...");
                    currentDut.PerformPortThruCalibration(1, portPair);
                }
                else
                {
                    if (ShowTestPrompt(3u, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new NullReferenceException("Failed to get test prompt setup instructions from Database");
                    }

                    ReportActivity("Performing THRU Calibration on Ports " + portPair + "...");
                    currentDut.PerformPortThruCalibration(1, portPair);
                }

                ProgressBar += 5;

                ReportActivity("Calculating and Saving RF Calibration Coefficients...");
                // Coefficients are calculated only after all six reflection measurements and the
                // thru on the pair.
                currentDut.CalculateAndSaveCalibrationCoefficients(1);

                ReportActivity("Checking RF Calibration Status...");
                InstrumentObject.State actualCorrectionCalibrationState = currentDut.GetCorrectionsCalibrationState(1);
                ReportActivity("Returned RF Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1) + "...");

                // The file is saved only when the state is ON, so a failed run leaves nothing at
                // the path deleted earlier.
                if (actualCorrectionCalibrationState == InstrumentObject.State.ON)
                {
                    ReportActivity("Saving VNA state with calibration applied to file on internal disk. Path and file name = " + path + "...");
                    currentDut.SaveCalibrationFile(path);
                }
                else
                    ReportActivity("VNA RF Calibration state is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");

                ProgressBar = 90;

                ReportActivity("Returned RF Calibration Status = " + actualCorrectionCalibrationState.ToString().Remove(0, 1));

                //Check test result
                string testResult = string.Empty;
                if (actualCorrectionCalibrationState == InstrumentObject.State.ON)
                {
                    returnValue = ReturnCode.TestPass;
                    testResult = PassResultText;
                }
                else
                {
                    returnValue = ReturnCode.TestFail;
                    testResult = FailResultText;
                }

                //Update the progress bar
                ProgressBar = 95;
                DataTable measRow = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnValue), Convert.ToDouble(returnValue), testResult, 0, "", "", ref measRow);
            }
            catch (ThreadAbortException)
            {
                returnValue = ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);

                returnValue = ReturnCode.HardFail;
            }
            finally
            {
                //Turn off DUT and release it on any failure to allow for planText code to close.
                ReturnVNAToContinuousSweepCloseDUTSession(ref currentDut, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        #endregion
        #endregion
    }

}
