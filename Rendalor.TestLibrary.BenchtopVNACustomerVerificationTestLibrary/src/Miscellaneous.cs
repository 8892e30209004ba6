/*
 * Runs the "load verification kit" test, which copies characterization data from a verification
 * kit into a measurement file and saves it with its results. LoadVerificationKit passes this
 * object and its own method name to the base MultipleMeasurements. The Initialize, Iterate and
 * Terminate methods share one args list: Initialize asks the user for the VerKitInfo.ini file and
 * adds its path, and Iterate reads it back as args[0]. Iterate reads two values from the INI file
 * and merges rows of an average CSV and an uncertainty CSV. Each step updates ProgressBar and
 * turns exceptions into return codes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using Rendalor.TestLibrary.Common;
using DatabaseLibrary = Rendalor.DatabaseLibrary;

namespace Rendalor.TestLibrary.BenchtopVNACustomerVerificationTestLibrary
{
    internal class Miscellaneous : Common
    {
        private readonly long[] m_selectedTestID;
        private readonly DatabaseLibrary.Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        #region Constructor, Destructor, and Open/Dispose Member Functions

        public Miscellaneous(long[] selectedTestID, DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;

            SetIsLicenseRequired(false);
        }

        protected override void Dispose(bool isDisposing) { base.Dispose(isDisposing); }
        #endregion

        #region INI Operation (Win32) Functions

        /// <summary>
        /// Win32 call that copies one INI value into retVal. It writes def when the key or section
        /// is missing, and cuts the value to fit size characters.
        /// </summary>
        [DllImport("kernel32")]
        private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

        #endregion
        #region Functions

        #region Public Functions

        // TEST - (MISCELLANEOUS) - LOAD VERIFICATION KIT
        public int LoadVerificationKit()
        {
            // MultipleMeasurements takes the object by ref, so this is first stored in a local
            // variable.
            object args = (object)this;
            return base.MultipleMeasurements(ref args, System.Reflection.MethodInfo.GetCurrentMethod().Name);
        }

        // Get INI name using OpenFileDialog
        public int LoadVerificationKit_Initialize(int iteration, ref List<Object> args)
        {
            int result;
            GenericTestClass.ReturnCode returnValue = GenericTestClass.ReturnCode.ErrorGeneral;

            try
            {
                // Progress goes 30, 80, 100, and the finally block sets it to 100 on every path.
                ProgressBar = 30;

                this.ReportActivity("Displays an OpenFileDialog so the user can select the VerKitInfo.ini file....");

                this.ShowExecMessage("Please insert the USB verification kit into the USB port of the PC." + "\n" +
                "In the open dialog window (which will show up next) please select the VerKitInfo.ini file on the USB stick.", 
                Microsoft.VisualBasic.MsgBoxStyle.OkOnly, 0);

                OpenFileDialog fileDialog = new OpenFileDialog();
                // Only files with exactly this name are listed in the dialog.
                fileDialog.Filter = "INI Files|VerKitInfo.ini";
                fileDialog.Title = "Select a INI File (Browse to the VerKitInfo.ini file in the Verification Kit Data files)";
                fileDialog.InitialDirectory = Application.StartupPath;
                fileDialog.Multiselect = false;
                fileDialog.FilterIndex = 1;
                fileDialog.RestoreDirectory = true;

                ProgressBar += 50;

                string selInitFile = "";

                // A chosen file stores the same code that Iterate and Terminate store when they
                // finish. A cancelled dialog stores NoError and leaves the path empty.
                if (fileDialog.ShowDialog() == DialogResult.OK)
                {
                    selInitFile = fileDialog.FileName;
                    returnValue = GenericTestClass.ReturnCode.ScpiConnectionError;
                }
                else
                {
                    returnValue = GenericTestClass.ReturnCode.NoError;
                }

                ProgressBar += 20;

                // The path is added even when it is empty, so args[0] exists for Iterate. An
                // exception before this line adds nothing.
                args.Add(selInitFile);

            }
            catch (System.Threading.ThreadAbortException)
            {
                returnValue = GenericTestClass.ReturnCode.ErrorGeneral;
            }
            catch (Exception err)
            {
                this.ReportError(err.Message);
                returnValue = GenericTestClass.ReturnCode.ScpiStringError;
            }
            finally
            {
                ProgressBar = 100;
            }
            result = (int)returnValue;
            return result;
        }

        // Iteration: READ THE INI VALUES + MEASUREMENT DATA, FORMAT AND SAVE MEASUREMENT FILE
        public int LoadVerificationKit_Iterate(int iteration, ref List<Object> args)
        {
            int result;
            GenericTestClass.ReturnCode returnValue = GenericTestClass.ReturnCode.ErrorGeneral;
            // Holds the INI path that Initialize added to args.
            string selIniFile = (string)args[0];
            StreamWriter measurementWriter = null;

            try
            {
                ProgressBar = 5;

                DataRow SpecLimitRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription," +
                    "MeasurementDescription,GroupDescription,Stimulas");
                
                if (SpecLimitRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                // The spec's Stimulas field is comma separated. Fields 0 and 1 are INI key names
                // and fields 3 and 4 are CSV file names. With fewer than five fields the indexing
                // throws, which the generic catch reports as ScpiStringError.
                string[] Stimulus = Microsoft.VisualBasic.Strings.Split(SpecLimitRow["Stimulas"].ToString(), ",");

                string avgDataKey = System.Convert.ToString(Stimulus[0].Trim());
                string uncDataKey = System.Convert.ToString(Stimulus[1].Trim());
                string avgDataFile = System.Convert.ToString(Stimulus[3].Trim());
                string uncDataFile = System.Convert.ToString(Stimulus[4].Trim());

                ProgressBar += 10;

                decimal startFreq = System.Convert.ToDecimal(SpecLimitRow["StartFreq"].ToString());
                decimal stopFreq = System.Convert.ToDecimal(SpecLimitRow["StopFreq"].ToString());

                ProgressBar += 10;

                this.ReportActivity("Read VerKitInfo.ini file...");

                string avgValue = ReadIniValue("deviceinformation", avgDataKey, selIniFile);
                string uncValue = ReadIniValue("deviceinformation", uncDataKey, selIniFile);

                // The two CSV files are expected in a CharMeasData folder next to the chosen INI
                // file.
                string dirPath = Path.GetDirectoryName(selIniFile);
                dirPath = Path.Combine(dirPath, "CharMeasData");

                ProgressBar += 15;

                this.ReportActivity("Read Char Meas Data files...");

                avgDataFile = Path.Combine(dirPath, avgDataFile);
                uncDataFile = Path.Combine(dirPath, uncDataFile);

                string[,] avgData = LoadCSVFile(avgDataFile);
                string[,] uncData = LoadCSVFile(uncDataFile);

                ProgressBar += 15;

                this.ReportActivity("Storing Char Meas data to measurement file...");

                // Any earlier measurement file is replaced, not appended to.
                if (File.Exists(measurementFileName))
                    File.Delete(measurementFileName);

                measurementWriter = new StreamWriter(measurementFileName, false);

                int index1 = 0;
                int index2 = 0;
                string str = "";

                // Rows of the two files are matched by position. The uncertainty file must
                // therefore have at least as many rows as the average file, or the indexing throws
                // and the step fails. Row 0 is copied without the frequency check.
                for (index1 = 0; index1 < avgData.GetLength(0); index1++)
                {
                    str = "";
                    StringBuilder MeasData = new StringBuilder();

                    for (index2 = 0; index2 < avgData.GetLength(1); index2++)
                    {
                        // Column 0 of a data row is the frequency. A row outside [startFreq,
                        // stopFreq] stops at its first cell, leaves nothing in the builder, and is
                        // not written.
                        if (index1 >= 1 && index2 == 0 && ((Convert.ToDecimal(avgData.GetValue(index1, index2))
                                    < startFreq) || (Convert.ToDecimal(avgData.GetValue(index1, index2)) > stopFreq)))
                            break;
                        // A blank cell in a row that passed the range check aborts the step. The
                        // generic catch reports it and returns ScpiStringError.
                        if (avgData[index1, index2].Trim() == "")
                            throw new OperationCanceledException("Missing data in AVG Data file. Files may be corrupt. Exit Test...");

                        MeasData.Append(avgData.GetValue(index1, index2).ToString() + ",");
                    }

                    str = MeasData.ToString();

                    StringBuilder MeasDataTemp = new StringBuilder();
                    // Column 0 of the uncertainty file is skipped. Its other columns are joined
                    // with commas, and the last has no trailing comma. Example: average
                    // "1000,0.5,0.1" and uncertainty "1000,0.02,0.03" become
                    // "1000,0.5,0.1,0.02,0.03".
                    for (index2 = 0; index2 < uncData.GetLength(1); index2++)
                    {
                        if (index1 >= 1 && index2 == 0 && ((Convert.ToDecimal(uncData.GetValue(index1, index2))
                                        < startFreq) || (Convert.ToDecimal(uncData.GetValue(index1, index2)) > stopFreq)))
                            break;
                        if (uncData[index1, index2].Trim() == "")
                            throw new OperationCanceledException("Missing data in UNC Data file. Files may be corrupt. Exit Test...");

                        if (index2 >= 1 && index2 < (uncData.GetLength(1) - 1))
                            MeasDataTemp.Append(uncData.GetValue(index1, index2).ToString() + ",");
                        else if (index2 == (uncData.GetLength(1) - 1))
                            MeasDataTemp.Append(uncData.GetValue(index1, index2).ToString());
                    }

                    str += MeasDataTemp.ToString();

                    // Rows filtered out by frequency are empty here and are skipped.
                    if (!string.IsNullOrEmpty(str))
                        measurementWriter.WriteLine(str);
                }

                measurementWriter.Close();

                ProgressBar += 25;

                // The stored code becomes the step's result after the save. maxRatio and tolerance
                // are passed as fixed values, along with the INI average and uncertainty values
                // and the measurement file path.
                GenericTestClass.ReturnCode tempReturnValue = GenericTestClass.ReturnCode.ScpiConnectionError;
                double maxRatio = -1;
                double tolerance = 0;
                this.ReportActivity("Save measurement file to database...");
                ProgressBar = 95;

                System.Data.DataTable results = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(tempReturnValue), maxRatio, avgValue, tolerance, uncValue, measurementFileName, ref results, false);

                returnValue = tempReturnValue;

            }
            catch (System.Threading.ThreadAbortException)
            {
                returnValue = GenericTestClass.ReturnCode.ErrorGeneral;
            }
            catch (Exception err)
            {
                this.ReportError(err.Message);
                returnValue = GenericTestClass.ReturnCode.ScpiStringError;
            }
            finally
            {
                if (measurementWriter != null)
                    measurementWriter.Dispose();
                ProgressBar = 100;
            }
            result = (int)returnValue;
            return result;
        }

        // FINALIZATION (NO FEEDBACK TO DUT)
        public int LoadVerificationKit_Terminate(int iteration, ref List<Object> args)
        {
            int result;
            GenericTestClass.ReturnCode returnValue = GenericTestClass.ReturnCode.ErrorGeneral;

            try
            {
                // Only reports completion and stores the same finishing code as Iterate. The
                // finally block then resets ProgressBar to 0.
                ProgressBar = 98;

                this.ReportActivity("Done reading ini and csv files...");

                returnValue = GenericTestClass.ReturnCode.ScpiConnectionError;

            }
            catch (System.Threading.ThreadAbortException)
            {
                returnValue = GenericTestClass.ReturnCode.ErrorGeneral;
            }
            catch (Exception err)
            {
                this.ReportError(err.Message);
                returnValue = GenericTestClass.ReturnCode.ScpiStringError;
            }
            finally
            {
                ProgressBar = 0;
            }
            result = (int)returnValue;
            return result;
        }

        #region File

        /// <summary>
        /// Reads a comma-separated file into a grid with no quote handling. The column count is
        /// taken from the first line. A later line with fewer fields throws, and extra fields are
        /// dropped. An empty file throws at the first line.
        /// </summary>
        public string[,] LoadCSVFile(string fileName)
        {
            string path = File.ReadAllText(fileName);
            // Turning every \n into \r lets CRLF, LF and CR endings split the same way.
            // RemoveEmptyEntries then drops blank lines. Example: "f,a\r\n1,2\r\n" gives the lines
            // "f,a" and "1,2", so a 2×2 grid.
            path = path.Replace('\n', '\r');
            string[] str = path.Split(new char[] { '\r' }, StringSplitOptions.RemoveEmptyEntries);
            int row = str.Length;
            int column = str[0].Split(new char[] { ',' }).Length;
            string[,] array = new string[row, column];

            for (int i = 0; i < row; i++)
            {
                string[] rowStr = str[i].Split(new char[] { ',' });
                for (int j = 0; j < column; j++)
                {
                    array[i, j] = rowStr[j];
                }
            }
            return array;
        }

        #endregion

        /// <summary>
        /// Returns the value of Key in Section of the INI file. It returns an empty string when the
        /// key or section is missing, and at most 254 characters, since the 255-character buffer
        /// also holds the terminator.
        /// </summary>
        public string ReadIniValue(string Section, string Key, string filePath)
        {
            StringBuilder sb = new StringBuilder(255);
            GetPrivateProfileString(Section, Key, "", sb, 255, filePath);
            return sb.ToString();
        }

        #endregion
        #endregion
    }
}
