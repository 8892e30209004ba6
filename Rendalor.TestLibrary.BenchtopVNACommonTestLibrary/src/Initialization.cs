using System;
using Microsoft.VisualBasic;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using static Rendalor.TestLibrary.Common.GenericTestClass;
using System.Threading;
using System.Windows.Forms;
using System.Linq;
using System.Collections.Generic;
using System.Text;
using System.Reflection;
using System.Xml.XPath;
using System.Data;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    internal class Initialization : Common
    {
        //Current element of selected tests 
        private readonly long[] m_selectedTestID;

        //The database layer
        private readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;

        /// <summary>
        /// The pipe name is passed on to the base class and also kept here.
        /// </summary>
        private readonly string m_pipeName;

        // Progress bar percentages of the quick jobs: the first value, each step, and the value before 100.
        private const int QUICK_TASK_STARTING_PROGRESS = 5;
        private const int QUICK_STEP_PROGRESS = 3;
        private const int QUICK_TASK_ENDING_PROGRESS = 95;

        /// <summary>
        /// All three arguments go to the base class. This class keeps its own copies as well.
        /// </summary>
        public Initialization(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Releases unmanaged resources and performs other cleanup operations before the object
        /// is reclaimed by garbage collection.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            // There are no resources of its own to release, so cleanup is left to the base class.
            base.Dispose(isDisposing);
        }

        /// <summary>
        /// This method enables users to deactivate and lock a model frequency option on the VNA instrument
        /// </summary>
        public int SetFreqOption()
        {
            // The result starts as a general error. It only changes once a path finishes, and a
            // path that ends early keeps the error.
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            // The instrument is created inside the try block, so every exit path, including a
            // cancel, reaches the finally block that closes the session.
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_TASK_STARTING_PROGRESS;

                // Retrieve the test specification
                DataRow specRow = GetSpecsRow("Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                // The allowed options come from the comma-separated spec field and are only
                // offered to the operator in the dialog.
                string[] dbOptions = Strings.Split(specRow["Stimulas"].ToString(), ",", -1, CompareMethod.Binary);
                List<string> dbOptionList = dbOptions.ToList<string>();

                ProgressBar += QUICK_STEP_PROGRESS;
                // The instrument is addressed directly through the interface type and address of
                // the device under test.
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                ProgressBar += QUICK_STEP_PROGRESS;
                ReportActivity("Reading Freq Options from DUT...");
                string[] vnaOptions = Strings.Split(vnaInstrument.GetModelFreqOption(), "-");
                // The reply is expected in "model-option" form, and index 1 is the option part. A
                // reply without a hyphen throws here and is reported as a communication error.
                string freqOption = vnaOptions[1].Trim();
                ReportActivity("Installed Model and frequency option = " + freqOption);

                //uses currently installed freq options for the display.
                List<string> installedFreqList = new List<string>();
                // The dialog is given only the option installed now, so it can show it next to the
                // database choices.
                installedFreqList.Add(freqOption);

                ReturnCode valResult = ReturnCode.GeneralEventError;
                DataTable adapterSaveResult = null;

                ReportActivity("Waiting for user to select options...");
                frmSetOptions optionSelect = new frmSetOptions(devInfo.ModelNumber, dbOptionList, installedFreqList);
                // Closing or cancelling the dialog ends the test before anything is written to the
                // instrument.
                if (optionSelect.ShowDialog() == DialogResult.Cancel)
                {
                    throw new OperationCanceledException("Test is canceled.");
                }
                // Whatever the form returns is trimmed, because the comparison against the
                // instrument reply is exact and case-sensitive.
                string selectedOption = optionSelect.GetOptionNumbers().Trim();
                ReportActivity("Selected Option(s): " + selectedOption);

                // The option is rewritten when the operator picks a different one, and always on
                // models whose number contains "121", even if the installed option already
                // matches.
                if ((freqOption != selectedOption) || vnaInstrument.ModelNumber.ToUpper(locale).Contains("121"))
                {
                    ReportActivity("Unlocking Model & Freq Option...");
                    vnaInstrument.UnlockFreqOption();

                    ReportActivity("Setting DUT to Freq Option: " + selectedOption + "...");
                    // A few selections are sent to the instrument under a different code. The
                    // read-back check further down still compares against the selection itself,
                    // not this code.
                    if (selectedOption.Equals("082"))
                    {
                        vnaInstrument.SetFreqOption("90");
                    }
                    else if (selectedOption.Equals("083"))
                    {
                        vnaInstrument.SetFreqOption("5MSTD");
                    }
                    else if (selectedOption.Equals("SM7012"))                
                    {
                        vnaInstrument.SetFreqOption("11");
                    }
                    else
                    {
                        // Any other option is written with its leading zeros removed, so a
                        // selection of "040" goes to the instrument as "40".
                        vnaInstrument.SetFreqOption(selectedOption.TrimStart('0'));
                    }
                    // The instrument gets this pause after the write and before the session is
                    // closed and the operator restarts the front panel.
                    Thread.Sleep(KHZ);

                    //Reset the DUT instrument session
                    vnaInstrument.CloseSession();

                    // The operator has to restart the front panel before the session is reopened.
                    // Both prompts throw on Cancel, and the finally block then closes the session.
                    if (ShowExecMessage("1. Shut down the DUT Soft Front Panel. " + Environment.NewLine + "2. Relaunch the Soft Front Panel." + Environment.NewLine, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException("Test is canceled.");
                    }

                    if (ShowExecMessage("Please click 'OK' after the DUT rebooted.", MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException("Test is canceled.");
                    }

                    ReportActivity("Opening DUT session...");
                    //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                    vnaInstrument.OpenSession(60000, false, true, true);

                    // The option is read again after the reboot because only the value the
                    // instrument reports now shows whether the write took effect.
                    vnaOptions = Strings.Split(vnaInstrument.GetModelFreqOption(), "-");
                    freqOption = vnaOptions[1].Trim();
                    ReportActivity("Installed frequency option = " + freqOption);

                    // Perform valication check
                    if (freqOption != selectedOption)
                    {
                        ReportActivity(" The Option " + selectedOption + " did NOT set properly. Test Failed... ");
                        valResult = ReturnCode.MeasurementFailError;
                    }
                    else
                    {
                        // Update the DUT option in the database
                        ReportActivity("Updating DUT Options in the database...");
                        long productId = 0;

                        // Products are looked up by serial number, model number and status. A
                        // product with no record yet stops here, which is why the message asks for
                        // another test to be run first.
                        if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                            throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                        // An ID of zero means no matching record and gets its own message. Any
                        // other value below one is rejected as invalid.
                        if (productId == 0)
                            throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                        else if (productId < 1)
                            throw new DataException("Invalid Product ID " + productId);

                        // Update the DUT option in the database
                        if (adapter.SetProductsField(productId, "Options", selectedOption) == false)
                            throw new DataException("Failed to set Options for Product ID " + productId);

                        //************************************************************
                        //NOTE:
                        //ONLY set the RESULT if the valication PASSED.
                        //This makes the 'Skip if Failed' feature work properly
                        //************************************************************
                        valResult = ReturnCode.TestPass;

                        // The progress bar is set to an absolute value here, not advanced, so it
                        // does not depend on how far earlier steps moved it.
                        ProgressBar = QUICK_STEP_PROGRESS * 30;
                        // The test list is reloaded after the options field changes. It happens
                        // only after the database write, so on a failed write the list stays as it
                        // was.
                        ReloadTestList();
                    }
                }
                else
                {
                    // Since the option is already set... No need to set option
                    // Update the DUT option in the database
                    ReportActivity("Updating DUT Options in the database...");
                    long productId = 0;

                    if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                        throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                    if (productId == 0)
                        throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                    else if (productId < 1)
                        throw new DataException("Invalid Product ID " + productId);

                    // Update the DUT option in the database
                    if (adapter.SetProductsField(productId, "Options", selectedOption) == false)
                        throw new DataException("Failed to set Options for Product ID " + productId);

                    ReloadTestList();

                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    valResult = ReturnCode.TestPass;
                    ProgressBar = QUICK_STEP_PROGRESS * 30;
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;

                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), "Frequency option Set = " + freqOption, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                // Any other exception, including operator cancel and database failures, comes back
                // as a communication error after its message is reported.
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;
                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method enables users to deactivate and lock a model frequency option on the VNA instrument
        /// </summary>
        public int SetTetheredFreqOption()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_TASK_STARTING_PROGRESS;

                // Retrieve the test specification
                DataRow specRow = GetSpecsRow("Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                // Grab the option stored in the DB
                string dbOptions = specRow["Stimulas"].ToString();

                ProgressBar += QUICK_STEP_PROGRESS;
                // This test takes the first analyzer the factory finds in the assets, instead of
                // building one from the device address.
                vnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                ProgressBar += QUICK_STEP_PROGRESS;
                ReportActivity("Reading Freq Options from DUT...");
                string[] vnaOptions = Strings.Split(vnaInstrument.GetModelFreqOption(), "-");
                string freqOption = vnaOptions[1].Trim();
                // Both halves of the reply are logged so the operator can see the model together
                // with the option.
                ReportActivity("Installed Model and frequency option = " + vnaOptions[0] + "-" + freqOption);

                ReturnCode valResult = ReturnCode.GeneralEventError;
                DataTable adapterSaveResult = null;

                // The option is written only when it differs from the database value. Unlike the
                // selectable variant, no model number forces a rewrite.
                if (freqOption != dbOptions)
                {
                    ReportActivity("Unlocking Model & Freq Option...");
                    vnaInstrument.UnlockFreqOption();

                    ReportActivity("Setting DUT to Freq Option: " + dbOptions + "...");
                    // Two options are remapped to a different code, and any other option is
                    // written with its leading zeros removed. The read-back below decides pass or
                    // fail for any value.
                    if (dbOptions.Equals("082"))
                    {
                        vnaInstrument.SetFreqOption("90");
                    }
                    else if (dbOptions.Equals("083"))
                    {
                        vnaInstrument.SetFreqOption("5MSTD");
                    }
                    else
                    {
                        vnaInstrument.SetFreqOption(dbOptions.TrimStart('0'));
                    }
                    Thread.Sleep(KHZ);

                    //Reset the DUT instrument session
                    vnaInstrument.CloseSession();

                    if (ShowExecMessage("1. Shut down the DUT Soft Front Panel. " + Environment.NewLine + "2. Relaunch the Soft Front Panel." + Environment.NewLine, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException("Test is canceled.");
                    }

                    if (ShowExecMessage("Please click 'OK' after the DUT rebooted.", MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    {
                        throw new OperationCanceledException("Test is canceled.");
                    }

                    ReportActivity("Opening DUT session...");
                    //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                    vnaInstrument.OpenSession(60000, false, true, true);

                    vnaOptions = Strings.Split(vnaInstrument.GetModelFreqOption(), "-");
                    freqOption = vnaOptions[1].Trim();
                    ReportActivity("Installed frequency option = " + freqOption);

                    // Perform valication check
                    if (freqOption != dbOptions)
                    {
                        ReportActivity(" The Option " + dbOptions + " did NOT set properly. Test Failed... ");
                        valResult = ReturnCode.MeasurementFailError;
                    }
                    else
                    {
                        // Update the DUT option in the database
                        ReportActivity("Updating DUT Options in the database...");
                        long productId = 0;

                        if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                            throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                        if (productId == 0)
                            throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                        else if (productId < 1)
                            throw new DataException("Invalid Product ID " + productId);

                        // Update the DUT option in the database
                        if (adapter.SetProductsField(productId, "Options", dbOptions) == false)
                            throw new DataException("Failed to set Options for Product ID " + productId);

                        //************************************************************
                        //NOTE:
                        //ONLY set the RESULT if the valication PASSED.
                        //This makes the 'Skip if Failed' feature work properly
                        //************************************************************
                        valResult = ReturnCode.TestPass;

                        ProgressBar = QUICK_STEP_PROGRESS * 30;
                        ReloadTestList();
                    }
                }
                else
                {
                    // Since the option is already set... No need to set option
                    // Update the DUT option in the database
                    ReportActivity("Updating DUT Options in the database...");
                    long productId = 0;

                    if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                        throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                    if (productId == 0)
                        throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                    else if (productId < 1)
                        throw new DataException("Invalid Product ID " + productId);

                    // Update the DUT option in the database
                    if (adapter.SetProductsField(productId, "Options", dbOptions) == false)
                        throw new DataException("Failed to set Options for Product ID " + productId);

                    ReloadTestList();

                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    valResult = ReturnCode.TestPass;
                    ProgressBar = QUICK_STEP_PROGRESS * 30;
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;

                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), "Frequency option Set = " + freqOption, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method will prompt the user to verify the settings displayed is true
        /// and matches the factory recomendations and build procedues.....
        /// </summary>
        public int OptionCheck()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                ProgressBar += QUICK_STEP_PROGRESS;
                ReportActivity("Reading options from DUT...");
                // The option query is split on hyphens and only the second part is kept, so later
                // segments are dropped.
                string[] vnaOptions = Strings.Split(vnaInstrument.GetOption(), "-");
                string freqOption = vnaOptions[1].Trim();

                // Sort the options into ascending order and compare it to the database
                String sortedVnaOptions = String.Empty;
                // The options are sorted so the shown and stored string does not depend on the
                // order the instrument reports them in.
                sortedVnaOptions = SortOption(freqOption);
                ReportActivity("Installed options = " + sortedVnaOptions + "...");

                // Yes, No and Cancel are all offered. Only Yes writes the options to the database,
                // and No records a failed measurement.
                MsgBoxResult valResult = ShowExecMessage("The DUT reported the following listed options are installed: " + sortedVnaOptions + Environment.NewLine + Environment.NewLine
                            + "If present do the non frequency related options match the Product Label/tag?" + Environment.NewLine + Environment.NewLine
                            + "And does frequency option match either the Product Label/tag." + Environment.NewLine + Environment.NewLine +
                            "Or the upper frequency version of this model series?", MsgBoxStyle.YesNoCancel);

                ReturnCode LocalValResult = ReturnCode.GeneralEventError;
                if (valResult == MsgBoxResult.Cancel)
                {
                    // Abort Thread.
                    System.Threading.Thread.CurrentThread.Abort();
                }
                else if (valResult == MsgBoxResult.No)
                {
                    LocalValResult = ReturnCode.MeasurementFailError;
                }
                else
                {
                    // Since the DUT options is correct, update the database with DUT option
                    ReportActivity("Updating DUT Options in the database...");

                    long productId = 0;

                    if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false) throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                    if (productId == 0)
                        throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                    else if (productId < 0)
                        throw new DataException("Invalid Product ID " + productId);

                    // Update the DUT option in the database
                    if (adapter.SetProductsField(productId, "Options", sortedVnaOptions) == false)
                        throw new DataException("Failed to set Options for Product ID " + productId);

                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    LocalValResult = ReturnCode.TestPass;

                    ProgressBar = QUICK_STEP_PROGRESS * 30;
                    ReloadTestList();
                }

                DataTable adapterSaveResult = null;

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(LocalValResult), Convert.ToDouble(LocalValResult), "Installed options = " + sortedVnaOptions, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)LocalValResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method will verify the current configuration of the Virtual Network Analyzer
        /// Bechtop (aka. Soft Front Panel - SFP) matches the order/product configuration defined by the operator.
        /// If the DUT configuration is NOT correct, an error message will appear prompting 
        /// the user to address the incorrect configuration. This is a System Requirement.
        /// The DUT hardware configuration shall be verified during production testing and a 
        /// warning message shall be displayed if not properly configured.
        /// </summary>
        public int DUTConfigurationVerif()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;
            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                ProgressBar += QUICK_STEP_PROGRESS;
                ReportActivity("Reading options from DUT...");
                string[] vnaOptions = Strings.Split(vnaInstrument.GetOption(), "-");
                string freqOption = vnaOptions[1].Trim();
                string sortedVnaOptions = string.Empty;
                string sortedDbOptions = string.Empty;

                // Sort the options into ascending order and compare it to the database
                sortedVnaOptions = SortOption(freqOption);
                ReportActivity("Installed options = " + sortedVnaOptions + "...");

                // Start getting the installed part(s) options
                ReportActivity("Reading DUT Options in the database...");
                long productId = 0;
                string dbFreqOptions = string.Empty;
                ReturnCode valResult = ReturnCode.GeneralEventError;
                string valString = string.Empty;

                // A product record must already exist, because this test only reads options and
                // never creates them.
                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false) throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before this test");

                else if (productId < 1)
                    throw new DataException("Invalid Product ID " + productId);

                // Read the options from the database
                if (adapter.GetOptionsFromProdId(ref dbFreqOptions, ref productStatus, Convert.ToString(productId)) == false) throw new DataException("Failed to get options for Product ID " + productId);

                //Sort the options into ascending order and compare it to the database
                sortedDbOptions = SortOption(dbFreqOptions);

                ProgressBar = QUICK_STEP_PROGRESS * 30;
                ReportActivity("Database options = " + sortedDbOptions + "...");

                // The comparison is an exact string match. Any difference in separators, spacing
                // or case fails the test.
                if (sortedVnaOptions != sortedDbOptions)
                {
                    valResult = ReturnCode.MeasurementFailError;
                    valString = "Fail";
                }
                else
                {
                    valResult = ReturnCode.TestPass;
                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    valString = "Pass";
                }

                DataTable adapterSaveResult = null;

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), valString, 0, "", "", ref adapterSaveResult, true);

                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;
                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method enables users to set the Internal Serial Number (aka. VNA Serial Number) of the instrument 
        /// The VNA serial number will be stored in the factory calibration data which is tied to each specific instrument.
        /// Internal S/N is used to identify the Model number of the DUT instrument by the API.
        /// </summary>
        public int SetInternalModuleSN()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;


            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_TASK_STARTING_PROGRESS;

                ReturnCode subTestPassResult = ReturnCode.GeneralEventError;

                DataRow specRow = null;
                specRow = GetSpecsRow("Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                // The spec field holds the number of boards to program and has to be an integer.
                // Anything else throws and is reported as a communication error.
                Int32 numCalBoards = Convert.ToInt32(specRow["Stimulas"].ToString());

                ProgressBar += QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                vnaInstrument.OpenSession(60000, false, true, true);

                //Retrieve unique tracker ID from the databasee
                long productId = 0;

                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                    throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Internal Module SN test");

                else if (productId < 0)
                    throw new DataException("Invalid Product ID " + productId);


                // Create a string builder and DataTable for reporting and database savings purposes
                string internalSerialNumber = string.Empty;
                System.Text.StringBuilder serial = new System.Text.StringBuilder();
                // This counts the boards that failed. Any value other than zero fails the test.
                Int32 serialRegen = new Int32();

                MsgBoxResult msgBoxResult = MsgBoxResult.No;

                // Modules are numbered from 1 to the spec count. The loop body handles only
                // modules 1 and 2 by name.
                for (Int32 Module = 1; Module < numCalBoards + 1; Module++)
                {
                    if (Module == 1)
                    {
                        internalSerialNumber = Interaction.InputBox
                                                ("Enter Internal S/N for the AXIe-VNA board #1 (Master-Controller)."
                                                + Environment.NewLine + Environment.NewLine
                                                + "The serial number must be exactly EIGHT digits. "
                                                + "A typical serial number is '51150003'", "Assign Internal Serial Number AXIe-VNA board #1", "");

                    }
                    else
                    {
                        internalSerialNumber = Interaction.InputBox
                                                ("Enter Internal S/N for the AXIe-VNA board #2 (Auxiliary-Slave)."
                                                + Environment.NewLine + Environment.NewLine
                                                + "The serial number must be exactly EIGHT digits. "
                                                + "A typical serial number is '51150003'", "Assign Internal Serial Number AXIe-VNA board #2", "");
                    }

                    // Only the length is checked, so eight characters of any kind pass. A
                    // cancelled input box returns an empty string and ends the test here.
                    if (internalSerialNumber.Length != 8)
                    {
                        throw new OperationCanceledException("Invalid serial number: " + internalSerialNumber + "! Please make sure the internal serial number is 8 digits.");
                    }
                    ReportActivity("Setting Internal Serial Number: " + internalSerialNumber + "for module #" + Module + "...");

                    // Set the internal serial number of vector network analyzer
                    vnaInstrument.SetInternalSN(Module, internalSerialNumber);
                    String returnString = vnaInstrument.GetInternalSN(Module);
                    if (returnString != internalSerialNumber)
                    {
                        // The failure is counted before breaking, so the whole test fails even
                        // though the loop ends early.
                        ReportError("Internal serial number did not set correctly.");  //If return string is empty, there is a problem with the API
                        serialRegen = serialRegen + 1;
                        break;
                    }
                    // Update the database
                    ReportActivity("Updating database with Internal Serial Number...");

                    if (Module == 1)
                    {
                        msgBoxResult = ShowExecMessage(" Internal S/N for the AXIe-VNA board #1 (Master-Controller) is set to " + internalSerialNumber
                            + Environment.NewLine + Environment.NewLine + "Press 'YES' if serial number is correct.", MsgBoxStyle.YesNo);

                        // With a single board, the record text marks board 2 as not installed,
                        // which keeps the "M1 - M2" layout of the saved text.
                        if (numCalBoards > 1)
                        {
                            serial.Append(internalSerialNumber + " - ");
                        }
                        else

                        {
                            serial.Append(internalSerialNumber + " - Not Installed ");
                        }
                    }
                    else
                    {
                        msgBoxResult = ShowExecMessage(" Internal S/N for the AXIe-VNA board #2 (Auxiliary-Slave) is set to " + internalSerialNumber
                            + Environment.NewLine + Environment.NewLine + "Press 'YES' if serial number is correct.", MsgBoxStyle.YesNo);

                        // For board 2 only the number is appended. The text already holds board 1
                        // followed by the separator.
                        serial.Append(internalSerialNumber);
                    }

                    // The database is written only after the operator confirms the read-back
                    // value. No counts as a failure, but the remaining boards are still processed.
                    if (msgBoxResult == MsgBoxResult.Yes)
                    {
                        if (Module == 1)
                        {
                            // Board 1 goes to the CustomSerialNumber field and board 2 to
                            // VNASerialNumber, both on the manufacturing record.
                            if (adapter.SetManufacturingField(productId, "CustomSerialNumber", internalSerialNumber) == false)
                                throw new DataException("Failed to set internal serial number for Product ID " + productId);
                        }
                        else if (Module == 2)
                        {
                            if (adapter.SetManufacturingField(productId, "VNASerialNumber", internalSerialNumber) == false)
                                throw new DataException("Failed to set internal serial number for Product ID " + productId);
                        }
                        else
                        {
                            // Any module number above 2 is reported and counted as a failure
                            // instead of being written.
                            ReportError("Invalid number of modules.");
                            serialRegen = serialRegen + 1;
                        }
                    }
                    else
                    {
                        serialRegen = serialRegen + 1;
                    }
                    // The progress bar moves up 30 points for each board processed.
                    ProgressBar = ProgressBar + 30;
                }

                // The test passes only if no board had a read-back mismatch, a rejected
                // confirmation or an unsupported module number.
                if (serialRegen == 0)
                {
                    subTestPassResult = ReturnCode.TestPass;
                }
                else
                {
                    subTestPassResult = ReturnCode.MeasurementFailError;
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(subTestPassResult), Convert.ToDouble(subTestPassResult), "Internal module serial number(s) M1 - M2 = " + serial + "", 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)subTestPassResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method is assuming the operator verified the external SN read out version the label on 
        /// the DUT instrument...
        /// </summary>
        public int ExternalSNCheck()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                ReturnCode subTestPassResult = ReturnCode.GeneralEventError;

                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true); //Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test

                //Obtain current external module serial number from the instrument to ensure the serial number 
                //charactersitics of a ND Kit have not been compromised.

                String serialNumber = string.Empty;
                //reference Rendalor Programming Manual 11410-00447 Page 111
                //*IDN?
                ReportActivity("Getting Device information...");
                vnaInstrument.IdentityQuery(ref serialNumber);
                // The identity reply is comma-separated with the model first and the serial number
                // third. A reply with fewer fields throws here.
                String[] deviceInfo = Strings.Split(serialNumber, ",");
                
                //  2 = Device serial number, 1 = vnaOptions 0 = Model Number
                serialNumber = deviceInfo[2].Trim();
                string checkNDKitSer = string.Empty;

                // Check to see if the External Serial Number properly set
                if (serialNumber.Length != 7)
                {
                    //until the DB is updated, this check is done on the length and if it is an External Kit.
                    if (!VerifyNDKitSerialNumber(serialNumber))
                    {
                        
                        // Rejecting the exception prompt ends the test through the general
                        // exception path, so no result row is saved.
                        throw new OperationCanceledException("Invalid serial number: " + serialNumber + "!");
                    }
                    else
                    {
                        subTestPassResult = ReturnCode.TestPass;
                        // This prefix marks the saved record text so repair units can be told
                        // apart from standard serial numbers.
                        checkNDKitSer = "ND Kit; ";
                    }

                }
                else if (ShowExecMessage
                        ("External S/N of DUT is set to: " + serialNumber + Environment.NewLine + "Press 'YES' if serial number is correct and matches the Product Label or TAG, "
                        + "otherwise select 'No'.", MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                {
                    ProgressBar += 50;
                    subTestPassResult = ReturnCode.TestPass;
                }
                else
                {
                    subTestPassResult = ReturnCode.MeasurementFailError;
                }
                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(subTestPassResult), Convert.ToDouble(subTestPassResult), checkNDKitSer + "Serial number = " + serialNumber, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)subTestPassResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method will prompt the user to verify the settings displayed is true
        /// and matches the factory recomendations and build procedues.....
        /// </summary>
        public int ModelCheck()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                ProgressBar += QUICK_STEP_PROGRESS;
                ReportActivity("Reading Model Number from DUT...");

                //NOTE: The 'Rendalor_MS46000x' class just doesn't have a method to get
                //the model number. We have to get the model number by getting the options
                //then splitting the result. Model number is the 1st result.
                string[] vnaOptions = Strings.Split(vnaInstrument.GetOption(), "-");
                // The first hyphen-separated part of the option reply is taken as the model
                // number.
                string modelNumberFromDUT = vnaOptions[0].Trim();
                ReportActivity("Installed Model = " + modelNumberFromDUT + "...");

                ReturnCode valResult = ReturnCode.GeneralEventError;


                ProgressBar += 50;
                // The operator compares the model reported by the instrument with the model number
                // the test station uses. No automatic comparison is made.
                if (ShowExecMessage("Installed model number is: " + modelNumberFromDUT + Environment.NewLine +
                            "Please note the model number for AMS testing is: " + devInfo.ModelNumber + Environment.NewLine +
                            "Press 'YES' if model number is correct, "
                            + "otherwise select 'No'.", MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                {
                    valResult = ReturnCode.TestPass;
                }
                else
                {
                    valResult = ReturnCode.MeasurementFailError;
                }


                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), "Model Number = " + modelNumberFromDUT, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        public int ExternalSNCheckAutoBot()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;

            try
            {
                ReturnCode subTestPassResult = ReturnCode.GeneralEventError;

                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;

                // Prompt 1 asks the operator to get ready before the analyzer is opened. Cancel
                // ends the test before any session exists.
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);

                // Start the Open VNA RemoteUI
                ReportActivity("Opening VNA session...");
                // Opening with the AutoBot uses a shorter timeout than opening the front panel
                // directly.
                pVnaInstrument.OpenSession(20000, false, true, true);

                ReportActivity("Getting Device information...");
                string[] deviceInfo = null;
                // Module 1 is queried. In this reply, index 0 holds the model and option and index
                // 1 holds the serial number.
                pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo);

                string serialNumber = deviceInfo[1].Trim();
                // Here a serial number that is not seven characters long fails outright, with no
                // repair-unit exception.
                if (serialNumber.Length != 7)
                {
                    throw new OperationCanceledException("Invalid serial number: " + serialNumber + "! Please make sure the external serial number of DUT is 7 digits.");
                }

                if (ShowExecMessage
                        ("External S/N of DUT is set to: " + serialNumber + Environment.NewLine + "Press 'YES' if serial number is correct and matches the Product Label or TAG, "
                        + "otherwise select 'No'.", MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                {
                    ProgressBar += 50;
                    subTestPassResult = ReturnCode.TestPass;
                }
                else
                {
                    subTestPassResult = ReturnCode.MeasurementFailError;
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(subTestPassResult), Convert.ToDouble(subTestPassResult), "Serial number =" + serialNumber, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)subTestPassResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                pVnaInstrument?.CloseSession();
                pVnaInstrument = null;
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        public int SetExtSerialNumberAutoBot()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;
            try
            {
                ReturnCode subTestPassResult = ReturnCode.GeneralEventError;

                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);

                // Start the Open VNA RemoteUI
                ReportActivity("Opening VNA session...");
                pVnaInstrument.OpenSession(20000, false, true, true);

                //Retrieve unique tracker ID from the databasee
                long productId = 0;

                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                    throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set External SN test");

                else if (productId < 0)
                    throw new DataException("Invalid Product ID " + productId);

                // Read the serial number
                ReportActivity("Getting Device information...");
                string[] deviceInfo = null;
                pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo);
                string serialNumber = deviceInfo[1].Trim();
                if (serialNumber.Length != 7)
                {
                    throw new OperationCanceledException("Invalid serial number: " + serialNumber + "! Please make sure the external serial number is 7 digits.");
                }
                // This is reported before the confirmation prompt, so it shows even when the
                // operator answers No and nothing is written.
                ReportActivity("Updating database with External Serial Number...");

                // Update the databse
                if (ShowExecMessage
                    ("External S/N of DUT is set to: " + serialNumber + Environment.NewLine + "Press 'YES' if serial number is correct and matches the TAG, "
                        + "otherwise select 'No'." + Environment.NewLine + "Please note the Serial Number selected for AMS testing is: " + devInfo.SerialNumber, MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                {

                    // The external serial number is written to the product record only after the
                    // operator confirms it against the tag.
                    if (adapter.SetProductsField(productId, "SerialNumber", serialNumber) == false)
                        throw new DataException("Failed to set external serial number for Product ID " + productId);
                    ProgressBar += 50;
                    subTestPassResult = ReturnCode.TestPass;
                }
                else
                {
                    subTestPassResult = ReturnCode.MeasurementFailError;
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(subTestPassResult), Convert.ToDouble(subTestPassResult), "Serial number =" + serialNumber, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)subTestPassResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                pVnaInstrument?.CloseSession();
                pVnaInstrument = null;

                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        /// <summary>
        /// This asks the operator whether a serial number of non-standard length belongs to an
        /// inter-site repair unit. It returns true only on Yes.
        /// </summary>
        private bool VerifyNDKitSerialNumber(String externalSN)
        {
            //Prompt the user

            string strPrompt = "Alert: The serial number: " + externalSN + " is not valid!" + Environment.NewLine
                        + Environment.NewLine + "The standard serial number should be seven characters long."
                        + Environment.NewLine + Environment.NewLine + "An exception is provided if the device under test is to be utilized as an Rendalor Inter-Site-Repair."
                        + Environment.NewLine + Environment.NewLine + "Select ‘YES’ if the device you are testing is indeed an Rendalor Inter-Site-Repair "
                        + Environment.NewLine + "and the serial number is correct and matches the TAG." + Environment.NewLine 
                        + Environment.NewLine + "Otherwise select ‘NO’";

            // The prompt text is also logged, so the run history shows that the exception was
            // offered.
            ReportActivity(strPrompt);

            if (ShowExecMessage
                        (strPrompt, MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
            {
                return true;
            }

            return false;
        }

        public int SetExtSerialNumber()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x vnaInstrument = null;

            try
            {
                ReturnCode subTestPassResult = ReturnCode.GeneralEventError;

                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;
                vnaInstrument = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                //NOTE: Open may cause error if soft front panel is not pre-rebooted. Re-boot and the restart the test
                vnaInstrument.OpenSession(60000, false, true, true);

                //Retrieve unique tracker ID from the databasee
                long productId = 0;

                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                    throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set External SN test");

                else if (productId < 0)
                    throw new DataException("Invalid Product ID " + productId);

                // Read the serial number
                ReportActivity("Getting Device information...");
                String serialNumber = String.Empty;
                vnaInstrument.IdentityQuery(ref serialNumber);
                String[] deviceInfo = Strings.Split(serialNumber, ",");
                //  2 = Device serial number, 1 = vnaOptions 0 = Model Number
                serialNumber = deviceInfo[2].Trim();

                string checkNDKitSer = string.Empty;
                if (serialNumber.Length != 7)
                {
                    //until the DB is updated, this check is done on the length and if it is an External Kit.
                    if (!VerifyNDKitSerialNumber(serialNumber))
                    {

                        throw new OperationCanceledException("Invalid serial number: " + serialNumber + "!");
                    }
                    // Repair units pass without a database update, so the product record keeps its
                    // existing serial number.
                    checkNDKitSer = "ND Kit; ";
                    subTestPassResult = ReturnCode.TestPass;
                }
                else
                {
                    // Update the databse

                    if (ShowExecMessage
                    ("External S/N of DUT is set to: " + serialNumber + Environment.NewLine + "Press 'YES' if serial number is correct and matches the TAG, "
                        + "otherwise select 'No'." + Environment.NewLine + "Please note the Serial Number selected for AMS testing is: " + devInfo.SerialNumber, MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                    {

                        // The product record's serial number is replaced with the value read from
                        // the instrument. Later lookups by the old serial number will not match.
                        if (adapter.SetProductsField(productId, "SerialNumber", serialNumber) == false)
                            throw new DataException("Failed to set external serial number for Product ID " + productId);
                        ReportActivity("Updating database with External Serial Number...");
                        ProgressBar += 50;
                        subTestPassResult = ReturnCode.TestPass;
                    }
                    else
                    {
                        subTestPassResult = ReturnCode.MeasurementFailError;
                    }
                }

                // Save the results into the databse
                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(subTestPassResult), Convert.ToDouble(subTestPassResult), checkNDKitSer + "Serial number = " + serialNumber, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)subTestPassResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                vnaInstrument?.CloseSession();
                vnaInstrument = null;

                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method records the options reported by the AutoBot module in the database
        /// </summary>
        public int SetAutoBotDBaseOptions()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;
            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_TASK_STARTING_PROGRESS;

                // Retrieve the test specification
                DataRow specRow = GetSpecsRow("Stimulas");
                if (specRow == null) throw new NullReferenceException("Failed to get test specifications from Database");

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);

                // Start the Open VNA RemoteUI
                ReportActivity("Opening VNA session...");
                pVnaInstrument.OpenSession(20000, false, true, true);

                // Read in the AutoBot Whizard Module device specific options
                string[] deviceInfo = null;
                pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo);
                // Everything after the first hyphen is kept as the option string. When there is no
                // hyphen, IndexOf returns -1 and the whole string is kept.
                string optionString = deviceInfo[0].Substring(deviceInfo[0].IndexOf("-") + 1);

                ReturnCode valResult = ReturnCode.GeneralEventError;
                DataTable adapterSaveResult = null;

                //NOTE: Cannot set the VNA frequency options through Autobot. We simple record it to the database.
                string selectedConfig = optionString;
                ReportActivity("Selected Option(s): " + selectedConfig);

                // Update the DUT option in the database
                ReportActivity("Updating DUT Options in the database...");
                long productId = 0;

                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false)
                    throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + ". Please try running another test before the Set Options test");

                else if (productId < 1)
                    throw new DataException("Invalid Product ID " + productId);

                // Update the DUT option in the database
                if (adapter.SetProductsField(productId, "Options", selectedConfig) == false)
                    throw new DataException("Failed to set Options for Product ID " + productId);

                // The test list is reloaded after the options field changes, so tests that depend
                // on the option are picked up.
                ReloadTestList();

                //************************************************************
                //NOTE:
                //ONLY set the RESULT if the valication PASSED.
                //This makes the 'Skip if Failed' feature work properly
                //************************************************************
                valResult = ReturnCode.TestPass;

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), "AutoBot Option Set = " + selectedConfig, 0, "", "", ref adapterSaveResult);
                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                ReturnVNAToContinuousSweepCloseDUTSession(ref pVnaInstrument, 1);
                ProgressBar = 100;
            }
            return (int)returnValue;
        }
        /// <summary>
        /// This method will verify the current configuration of the Virtual Network Analyzer
        /// Bechtop (aka. Soft Front Panel - SFP) matches the order/product configuration defined by the operator.
        /// If the DUT configuration is NOT correct, an error message will appear prompting 
        /// the user to address the incorrect configuration. This is a System Requirement.
        /// The DUT hardware configuration shall be verified during production testing and a 
        /// warning message shall be displayed if not properly configured.
        /// </summary>
        public int DUTConfigurationVerifyAutoBot()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar = QUICK_STEP_PROGRESS;
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);

                ReportActivity("Opening VNA session...");
                pVnaInstrument.OpenSession(50000, false, true, true);

                ProgressBar += 5;
                // Read the VNA options
                ReportActivity("Reading model connector option and serial number from AutoBot...");
                string[] deviceInfo = null;
                // A false return means the AutoBot module did not answer, and the operator is told
                // how to reconnect it.
                if (pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo) == false)
                {
                    throw new OperationCanceledException("No AutoBot instrument detected..." + Environment.NewLine + "1) Check if the device (USB) is connected to VNA." + Environment.NewLine
                                        + "2) Please recheck connections and re-start the VNA application.");
                }

                // The first element has the form "model-options", so index 1 holds the options to
                // compare.
                String[] vnaOptions = Strings.Split(deviceInfo[0].ToString(), "-");
                string freqOption = vnaOptions[1].Trim();
                string sortedVnaOptions = string.Empty;
                string sortedDbOptions = string.Empty;

                // Sort the options into ascending order and compare it to the database
                sortedVnaOptions = SortOption(freqOption);
                ReportActivity("Installed options = " + sortedVnaOptions + "...");

                // Start getting the installed part(s) options
                ReportActivity("Reading DUT Options in the database...");
                long productId = 0;
                string dbFreqOptions = string.Empty;
                ReturnCode valResult = ReturnCode.GeneralEventError;
                string valString = string.Empty;

                if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false) throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                if (productId == 0)
                    throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before this test");

                else if (productId < 1)
                    throw new DataException("Invalid Product ID " + productId);

                // Read the options from the database
                if (adapter.GetOptionsFromProdId(ref dbFreqOptions, ref productStatus, Convert.ToString(productId)) == false) throw new DataException("Failed to get options for Product ID " + productId);

                //Sort the options into ascending order and compare it to the database
                sortedDbOptions = SortOption(dbFreqOptions);

                ProgressBar = QUICK_STEP_PROGRESS * 30;
                ReportActivity("Database options = " + sortedDbOptions + "...");

                if (sortedVnaOptions != sortedDbOptions)
                {
                    valResult = ReturnCode.MeasurementFailError;
                    valString = "Fail";
                }
                else
                {
                    valResult = ReturnCode.TestPass;
                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    valString = "Pass";
                }

                DataTable adapterSaveResult = null;

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), valString, 0, "", "", ref adapterSaveResult, true);

                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                pVnaInstrument?.CloseSession();
                pVnaInstrument = null;
                ProgressBar = 100;
            }

            return (int)returnValue;
        }

        /// <summary>
        /// This method will prompt the user to verify the settings displayed is true
        /// and matches the factory recomendations and build procedues.....
        /// </summary>
        public int ModelCheckAutoBot()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;
            try
            {
                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;

                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);
                ReportActivity("Opening VNA session...");
                pVnaInstrument.OpenSession(50000, false, true, true);

                ProgressBar += 5;
                ReportActivity("Reading model connector option and serial number from AutoBot...");
                string[] deviceInfo = null;
                if (pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo) == false)
                {
                    throw new OperationCanceledException("No AutoBot instrument detected..." + Environment.NewLine + "1) Check if the device (USB) is connected to VNA." + Environment.NewLine
                                        + "2) Please recheck connections and re-start the VNA application.");
                }
                // Get DUT model number
                String[] vnaOptions = Strings.Split(deviceInfo[0].ToString(), "-");
                // The model is the part before the first hyphen in the AutoBot reply.
                string modelNumberFromDUT = vnaOptions[0].Trim();
                ReportActivity("Installed Model = " + modelNumberFromDUT + "...");

                ReturnCode valResult = ReturnCode.GeneralEventError;
                string valString = string.Empty;

                ProgressBar += 50;
                if (ShowExecMessage("Installed model number is: " + modelNumberFromDUT + Environment.NewLine +
                            "Please note the model number for AMS testing is: " + devInfo.ModelNumber + Environment.NewLine +
                            "Press 'YES' if model number is correct, "
                            + "otherwise select 'No'.", MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                {
                    valResult = ReturnCode.TestPass;
                    valString = "Pass";
                }
                else
                {
                    valResult = ReturnCode.MeasurementFailError;
                    valString = "Fail";
                }

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                DataTable adapterSaveResult = null;
                // Only "Pass" or "Fail" is saved here, not the model number read from the module.
                SaveResultsIntoDatabase(Convert.ToBoolean(valResult), Convert.ToDouble(valResult), valString, 0, "", "", ref adapterSaveResult);
                returnValue = (ReturnCode)valResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                pVnaInstrument?.CloseSession();
                pVnaInstrument = null;
                ProgressBar = 100;
            }
            return (int)returnValue;
        }

        public int OptionCheckAutoBot()
        {
            ReturnCode returnValue = ReturnCode.GeneralEventError;
            Rendalor_MS46000x pVnaInstrument = null;

            try
            {
                // Initialize the progress bar
                ProgressBar += QUICK_STEP_PROGRESS;
                if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
                    throw new OperationCanceledException();
                pVnaInstrument = (Rendalor_MS46000x)(VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0]);

                ReportActivity("Opening VNA session...");
                pVnaInstrument.OpenSession(50000, false, true, true);

                ProgressBar += 5;
                ReportActivity("Reading model connector option and serial number from AutoBot...");
                string[] deviceInfo = null;
                if (pVnaInstrument.GetAutobotModelConnectorOptionAndSerialNumber(1, ref deviceInfo) == false)
                {
                    throw new OperationCanceledException("No AutoBot instrument detected..." + Environment.NewLine + "1) Check if the device (USB) is connected to VNA." + Environment.NewLine
                                        + "2) Please recheck connections and re-start the VNA application.");
                }
                String[] vnaOptions = Strings.Split(deviceInfo[0].ToString(), "-");
                string freqOption = vnaOptions[1].Trim();

                // Sort the options into ascending order and compare it to the database
                String sortedVnaOptions = String.Empty;
                sortedVnaOptions = SortOption(freqOption);
                ReportActivity("Installed options = " + sortedVnaOptions + "...");

                // This dialog offers only Yes and No, so the Cancel branch below is not reached
                // from it.
                MsgBoxResult valResult = ShowExecMessage("The installed options reported on the AutoBot are : " + sortedVnaOptions + Environment.NewLine
                                + Environment.NewLine + "Press 'YES' if option is correct, " + "otherwise select 'No'.", MsgBoxStyle.YesNo);

                ReturnCode LocalValResult = ReturnCode.GeneralEventError;
                if (valResult == MsgBoxResult.Cancel)
                {
                    // Abort Thread.
                    System.Threading.Thread.CurrentThread.Abort();
                }
                else if (valResult == MsgBoxResult.No)
                {
                    LocalValResult = ReturnCode.MeasurementFailError;
                }
                else
                {
                    // Since the DUT options is correct, update the database with DUT option
                    ReportActivity("Updating DUT Options in the database...");

                    long productId = 0;

                    if (adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus) == false) throw new DataException("Failed to get " + productStatus + " Product ID for " + devInfo.ModelNumber + "(" + devInfo.SerialNumber + ")");

                    if (productId == 0)
                        throw new DataException("Could not find " + productStatus + " 'Products' record for " + devInfo.ModelNumber + ": " + devInfo.SerialNumber + "Try running another test before the Set Options test");

                    else if (productId < 0)
                        throw new DataException("Invalid Product ID " + productId);

                    // Update the DUT option in the database
                    if (adapter.SetProductsField(productId, "Options", sortedVnaOptions) == false)
                        throw new DataException("Failed to set Options for Product ID " + productId);

                    //************************************************************
                    //NOTE:
                    //ONLY set the RESULT if the valication PASSED.
                    //This makes the 'Skip if Failed' feature work properly
                    //************************************************************
                    LocalValResult = ReturnCode.TestPass;

                    ProgressBar = QUICK_STEP_PROGRESS * 30;
                    ReloadTestList();
                }

                DataTable adapterSaveResult = null;

                ProgressBar = QUICK_TASK_ENDING_PROGRESS;
                // Save the measured results into the database
                SaveResultsIntoDatabase(Convert.ToBoolean(LocalValResult), Convert.ToDouble(LocalValResult), "Installed options = " + sortedVnaOptions, 0, "", "", ref adapterSaveResult);

                returnValue = (ReturnCode)LocalValResult;
            }
            catch (ThreadAbortException)
            {
                //Stop/Cancel/Abort was clicked
                returnValue = ReturnCode.GeneralEventError;
            }
            catch (Exception ex)
            {
                //A general exception or error has occured
                ReportError(ex.Message);
                returnValue = ReturnCode.CommunicationError;
            }
            finally
            {
                //Properly de-initializes and cleanup
                pVnaInstrument?.CloseSession();
                pVnaInstrument = null;
                ProgressBar = 100;
            }
            return (int)returnValue;
        }
    }
}
