/*
 * Copies a hardware calibration file from the analyzer's internal disk to a folder on the PC. It
 * can also parse that file into x/y series for reporting, and it records the outcome in the
 * database. SaveTetheredHWCalFiles reads a comma-separated spec, opens the instrument session and,
 * for ALC files, has the instrument write the file first. It then checks that the file exists,
 * transfers it, and hands the copy to LoadCSVFile when evaluation is requested. Every exit path
 * closes the session in the finally block and sets progress to 100 before the return code is given
 * back as an int.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using Rendalor.DatabaseLibrary;
using static Rendalor.Instrument.InstrumentObject;
using Rendalor.Instrument.SignalGenerator;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
using MatrixLibrary;
using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// Test step class built on the shared Common base, which supplies progress, reporting, spec
    /// lookup and result storage.
    /// </summary>
    internal class Verification : Common
    {
        #region Private members

        /// <summary>
        /// Keeps the constructor arguments, which are also handed to the base constructor.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        #endregion

        #region Constructors

        public Verification(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        #endregion

        #region Dispose

        /// <summary>
        /// Adds no cleanup of its own and defers entirely to the base class.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        #endregion

        #region Verification

        /// <summary>
        /// Returns a GenericTestClass.ReturnCode cast to int. It starts as TestAborted and becomes
        /// NotStarted only once the spec has been parsed, and any exception is reported and turned
        /// into FailedWithException.
        /// </summary>
        public int SaveTetheredHWCalFiles()
        {
            GenericTestClass.ReturnCode rc = GenericTestClass.ReturnCode.TestAborted;
            Rendalor_MS46000x vna = null;

            const string PASS = "Pass";
            const string FAIL = "Fail";

            try
            {                
                // Test Progress : 5%
                ProgressBar = 5;

                #region Get Specs

                // Get test specifications from the database
                DataRow testSpec = GetSpecsRow("Stimulas");

                if (testSpec == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // The spec holds internal folder, file name, external folder and an optional
                // evaluate flag. For example, "Cal,ALCCal.alc,Out,true" gives folder Cal, file
                // ALCCal.alc, target Out and evaluation on. Fewer than three fields throws on
                // indexing, and a fourth field that is not true or false makes Convert.ToBoolean
                // throw; the catch below handles both.
                string[] specs = testSpec["Stimulas"].ToString().Split(',');

                string internalFolder = specs[0].Trim();
                string internalCalFile = specs[1].Trim();
                string externalFolder = specs[2].Trim();

                string internalFilePath = Path.Combine(internalFolder, internalCalFile);

                bool evaluateResults = false;
                if (specs.Length >= 4)
                {
                    evaluateResults = Convert.ToBoolean(specs[3].Trim());
                }
                
                #endregion

                #region Set VNA, Get VNA state info

                rc = GenericTestClass.ReturnCode.NotStarted;

                // Test Progress : 20%
                ProgressBar += 15;

                // Connection to DUT.
                if (evaluateResults)
                {
                    // With evaluation on, the analyzer comes from the factory using the assets
                    // list, and the cast throws if the first entry is not this model. Otherwise it
                    // is built directly from devInfo's interface type and address.
                    vna = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];
                }
                else
                {
                    vna = new Rendalor_MS46000x(
                        (HWInterfaceType) devInfo.InterfaceType,
                        devInfo.InterfaceAddress);                    
                }

                ReportActivity("Opening DUT session...");

                vna.OpenSession(60000, false, true, true);

                // Test Progress : 25%
                ProgressBar += 5;

                #endregion

                #region *** Save HW cal file on internal disk

                // Only names containing "ALCCal.alc" are generated on the instrument here. Any
                // other file must already be on its disk from an earlier calibration.
                if (internalCalFile.Contains("ALCCal.alc"))
                {
                    ReportActivity("Saving ALC Cal file. Location and file name = " + internalFilePath);
                    vna.SaveALCCal(internalFilePath);
                }

                ReportActivity("Checking if file exists on internal disk of the DUT. Location and file name = " + internalFilePath);
                // A missing file aborts the step through the generic catch, with a message
                // reminding the operator to run calibrations first.
                if (!FileExists(vna, internalFolder, internalCalFile))
                {
                    throw new Exception(@"File not found! (" + internalFilePath + ")" +
                        Environment.NewLine + @"Note : Make sure all of the calibrations are run prior to saving the HW cal file(s)");
                }

                ReportActivity(@"File found...(" + internalFilePath + ")");


                // Test Progress : 10%
                ProgressBar = 10;
#endregion

                #region *** Transfer saved HW file to external disk

                // Define PC location to save the HW cal file.
                string externalFilePath = Path.Combine(externalFolder, internalCalFile);

                //create the directory if it does not exist
                if (!Directory.Exists(externalFolder))
                {
                    ReportActivity(externalFolder + " Directory not found..." + Environment.NewLine + @"Creating " + externalFolder + " Directory...");
                    Directory.CreateDirectory(externalFolder);
                }
                else
                {
                    // An existing PC copy with the same name is deleted before the transfer, so
                    // the transferred file takes its place. The file name is used as a GetFiles
                    // search pattern.
                    DirectoryInfo d = new DirectoryInfo(externalFolder);
                    if (d.GetFiles(internalCalFile).Length > 0)
                    {
                        File.Delete(externalFilePath);
                    }
                }

                ReportActivity(@"Transfering " + internalFilePath + @" file from VNA to PC...");
                // Copies the internal file to externalFilePath, and that path is what gets
                // evaluated and stored below.
                vna.GetFileTransfer(vna, internalFilePath, externalFilePath, true);

                // test progress: 20%
                ProgressBar = 20;

                #endregion

                #region Measurement file

                ReportActivity("Deleting any existing measurement file...");

                // Removes the previous measurement file before new results are saved.
                if (File.Exists(measurementFileName))
                {
                    File.Delete(measurementFileName);
                }

                rc = GenericTestClass.ReturnCode.PassResultError;
                // Test Progress : 90%
                ProgressBar = 90;
                string overallStatus = string.Empty;
                switch (rc)
                {
                    case GenericTestClass.ReturnCode.PassResultError :
                    rc = GenericTestClass.ReturnCode.PassResultError;
                    overallStatus = PASS;
                    break;
                    default :
                    rc = GenericTestClass.ReturnCode.NotStarted;
                    overallStatus = FAIL;
                    break;
                }

                // Test Progress : 95%
                ProgressBar = 95;

                #region **Evaluate Data?
                DataTable limitsDatatable = null;

                if (evaluateResults)
                {
                    bool doPowerControlCal = true;
                    string xTitle = string.Empty;
                    List<double> xValues = new List<double>();
                    List<double> yValues = new List<double>();

                    // The ordinal, case-sensitive test for "LO" picks the parser mode. Names
                    // containing it are read as comma-separated with header rows, and all others
                    // as tab-separated.
                    if (internalCalFile.Contains("LO"))
                    {
                        doPowerControlCal = true; 
                    }
                    else
                    {
                        doPowerControlCal = false;
                    }

                    // Fills xValues and yValues, which are then reported as a plot with the title
                    // taken from the file or the fixed "Max Power" label.
                    string[,] csvFilesValues = LoadCSVFile(externalFilePath, doPowerControlCal, ref xTitle, ref xValues, ref yValues);
                    ReportData(xTitle, xValues, yValues, null, null, "", "");
                }
                #endregion

                ReportActivity("Save " + externalFilePath + " data to measurement file...");
                // The status string and the external file path go to the base class, with a null
                // limits table passed by reference.
                SaveResultsIntoDatabase(Convert.ToBoolean(rc), Convert.ToDouble(rc), overallStatus, 0, "", externalFilePath, ref limitsDatatable, false);
                ReportActivity("Successfully saved " + externalFilePath + " measurement file...");

                #endregion
            }
            catch (ThreadAbortException)
            {
                // The runtime rethrows ThreadAbortException at the end of this catch, so only the
                // finally block still runs after it.
                rc = GenericTestClass.ReturnCode.TestAborted;
            }
            catch (Exception exc)
            {
                ReportError(exc.Message);
                rc = GenericTestClass.ReturnCode.FailedWithException;
            }
            finally
            {
                // Disconnect device
                if (vna != null)
                {
                    // Closes the instrument session whether the step succeeded, failed or was
                    // aborted.
                    vna.CloseSession();
                    vna = null;
                }

                // Test Activity ended.

                // Test Progress : 100%
                ProgressBar = 100;
            }
            
            return (int)rc;
        }

        /// <summary>
        /// Splits the file into rows and cells, and appends one x and one y value per data row to
        /// the caller's lists. It returns the raw cell grid.
        /// </summary>
        public string[,] LoadCSVFile(string fileName, bool skipLines, ref string xtitle, ref List<double> xValues, ref List<double> yValues)
        {
            string strFileContents = File.ReadAllText(fileName);
            // Replacing '\n' with '\r' lets CRLF and LF files split the same way.
            // RemoveEmptyEntries then drops the empty pieces and any blank lines.
            strFileContents = strFileContents.Replace('\n', '\r');

            string lineSep = "\r";
            string[] sLines = strFileContents.Split(lineSep.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

            int num_Lines = sLines.Length;
            int num_Values = 0;

            int Start_X_Index = 0;
            int Start_Y_Index = 3;
            if (skipLines)
            {
                Start_X_Index = 0;
                Start_Y_Index = 3;
                // The column count is taken from the sixth non-empty line, so a file with fewer
                // than six lines throws here. Cells past that count on other lines are ignored.
                num_Values = sLines[5].Split(','.ToString().ToCharArray()).Length;
                // In comma mode the x title is the third line with "//" removed. Only rows after
                // index 3, that is from the fifth line onward, are parsed, with column 0 as x and
                // column 1 as y.
                xtitle = sLines[2].Replace("//", ""); //for wedged flatness x title

            }
            else
            {
                num_Values = sLines[5].Split('\t'.ToString().ToCharArray()).Length;
                Start_X_Index = 1;
                // In tab mode Start_Y_Index of -1 lets every row be parsed, header lines included.
                // Column 1 is x and column 2 is y, so the row "a\t1.5\t-3" adds x 1.5 and y -3.
                Start_Y_Index = -1;
                xtitle = "Max Power";//for preflatness X title;
            }

            string[,] sArray = new string[num_Lines, num_Values];

            double tmpDouble = 0;
            //Load CSV File data into 2d dimensional array.
            for (int i = 0; i < num_Lines; i++)
            {
                string[] datalines = null;
                if (skipLines)
                {
                    datalines = sLines[i].Split(','.ToString().ToCharArray());
                }
                else
                {
                    datalines = sLines[i].Split('\t'.ToString().ToCharArray());
                }

                for (int j = 0; j < num_Values; j++)
                {
                    // Rows shorter than num_Values leave their remaining cells null.
                    if (j <= datalines.Length - 1)
                    {
                        sArray[i, j] = datalines[j];
                    }

                    if (i > Start_Y_Index)
                    {
                        // A failed parse, including of a null cell, sets tmpDouble to 0, so header
                        // text or missing cells add zeros rather than skipping the row.
                        Double.TryParse(sArray[i, j], out tmpDouble);
                        if (j == Start_X_Index)
                        {
                            xValues.Add(tmpDouble);
                        }
                        else if (j == Start_X_Index + 1)
                        {
                            yValues.Add(tmpDouble);
                        }
                    }
                }
            }
            return sArray;
        }
        #endregion

    }
}
