/*
 * Adds device-side and database-side helpers for the Benchtop VNA correction tests on top of the
 * shared VNA test base class. DirectoryExists rebuilds a parent path on the C: drive and looks for
 * the last path segment in the catalog the device returns. The thru-setting helper sends length,
 * loss and frequency to the device for one channel and port pair. The asset lookup scans GetAssets
 * rows by model number. CharacterizationTestCheck reads the latest results for the unit under test
 * and throws OperationCanceledException unless a characterization record exists, taken on a VNA
 * other than the one in use, or a Service operator chooses to continue.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Microsoft.VisualBasic;

namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
    /// <summary>
    /// Common class for Benchtop VNA Corrections test library
    /// </summary>
    internal class Common : BenchtopVNACommonTestLibrary.Common
    {
        /// <summary>
        /// Holds the same IDs that are handed to the base constructor; this class never reads the
        /// field.
        /// </summary>
        readonly long[] m_selectedTestID = null;
        readonly Adapter m_databaseAdapter;
        readonly string m_pipeName;
        /// <summary>
        /// Initializes a new instance of the <see cref="Common"/> class.
        /// </summary>
        /// <param name="selectedTestID">selected Test ID</param>
        /// <param name="databaseAdapter">Database Adapter Object </param>
        /// <param name="pipeName">Session Manager pipe name for logging test parameters</param>

        public Common(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            // Keeps private copies of all three constructor arguments alongside the ones the base
            // class receives.
            this.m_selectedTestID = selectedTestID;
            this.m_databaseAdapter = databaseAdapter;
            this.m_pipeName = pipeName;
        }

        /// <summary>
        /// Dispose unmanaged resources
        /// </summary>
        /// <param name="isDisposing">dispose flag</param>
        protected override void Dispose(bool isDisposing)
        {
            // Holds no resources of its own, so it only passes disposal to the base class.
            base.Dispose(isDisposing);
        }

        /// <summary>
        /// Check for any existing directory on Rendalor Device
        /// </summary>
        /// <param name="device">connected device object</param>
        /// <param name="path">full path to directory</param>
        /// <returns>True if directory exists otherwise false</returns>
        protected bool DirectoryExists(Rendalor_MS46000x device, string path)
        {
            // Stays false unless a catalog entry matches, so an empty catalog or a path with no
            // match returns false.
            bool result = false;

            // Get Directory Path
            string[] dirArray = Strings.Split(path, "\\", -1, CompareMethod.Binary);

            // A path with no backslash splits into one element, leaving no parent directory to
            // list.
            if (dirArray.Length == 1)
            {
                ReportError("No Directory was specified, Path supplied was :: " + path);
                return false;
            }

            // The first segment is skipped and the drive is always C:, so "D:\Data\Cal" is listed
            // under "C:\Data".
            string dirPath = "C:";
            for (int i = 1; i < dirArray.Length - 1; i++)
            {
                // On the first pass a backslash is appended by hand because Path.Combine("C:",
                // "Data") gives the drive-relative "C:Data". For "C:\Data\Cal" the loop runs once
                // with i = 1 and yields "C:\Data"; for "C:\Cal" it never runs and dirPath stays
                // "C:".
                dirPath = Path.Combine(i == 1 ? dirPath + "\\" : dirPath, dirArray[i]);
            }

            // The last segment is the name searched for, so with "C:\Data\Cal" it is "Cal".
            string directory = dirArray[dirArray.Length - 1];

            // Check existance of folder
            string[] directoryCatalog = device.GetDirectoryCatalog(dirPath).Split(new[] { "<DIR>" }, StringSplitOptions.RemoveEmptyEntries);

            // The catalog text is split on "<DIR>" markers, so every piece after the first starts
            // with a directory name.
            if (directoryCatalog.Length > 0)
            {
                // Starts at 1 because piece 0 is the text before the first "<DIR>" marker and
                // holds no directory name.
                for (int i = 1; i < directoryCatalog.Length; i++)
                {
                    // Keeps only the first non-empty line after the marker, trimmed, as the
                    // directory name.
                    string[] temp = directoryCatalog[i].Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
                    directoryCatalog[i] = temp[0].Trim();

                    // Both sides are upper-cased with the inherited locale, so "cal" matches
                    // "Cal".
                    if (directoryCatalog[i].ToUpper(locale) == directory.ToUpper(locale))
                    {
                        result = true;
                        break;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Set Thru Length, Line Loss, and Loss @ Frequency
        /// </summary>
        /// <param name="device">Device object</param>
        /// <param name="channel">Channel Number</param>
        /// <param name="portPair">Port Pair to set</param>
        /// <param name="length">Length of thru, in meters</param>
        /// <param name="loss">Thru Line Loss, in dB/mm</param>
        /// <param name="frequency_Hz">Frequency for Insertion Loss, in Hz</param>
        protected void SetDUTThruLength_LineLoss_LossAtFrequency(Rendalor_MS46000x device, int channel, string portPair, double length, double loss, decimal frequency_Hz)
        {
            // The three settings go to the device in this order for the same channel and port
            // pair, and each is logged before it is sent. Units follow the parameter docs: meters,
            // dB/mm and Hz.
            ReportActivity("Set Thru Length (" + portPair + ") to " + length + " m...");
            device.SetCorrectionPortCalibrationThruLength(channel, portPair, length);

            ReportActivity("Set Thru Line Loss (" + portPair + ") to " + loss + " dB/mm...");
            device.SetCorrectionPortCalibrationThruLoss(channel, portPair, loss);

            ReportActivity("Set Thru Frequency (" + portPair + ") to " + frequency_Hz + " Hz...");
            device.SetCorrectionPortCalibrationThruFrequencyHz(channel, portPair, frequency_Hz);
        }

        /// <summary>
        /// Get asset detail of required model number
        /// </summary>        
        /// <param name="requiredAssetModelNumber">Required Asset ModelNumber</param>        
        /// <returns>Asset Serial Number</returns>
        protected string GetRequiredAssetSerialNumber(string requiredAssetModelNumber)
        {
            // Returns an empty string when no asset row has the requested model number.
            string requiredAssetSerialNumber = string.Empty;
            string retrievedAssetNumber 
                = string.Empty;
            var assets = GetAssets();
            // The loop does not stop at a match, so when several rows share the model number the
            // last one sets the serial number.
            foreach (var asset in assets)
            {
                // Column 0 holds the model number and is compared with ==, so case and spacing
                // must match exactly.
                string retrievedModelNum = asset[0].ToString();
                if (retrievedModelNum == requiredAssetModelNumber)
                {
                    // Column 3 is read only for the log line; column 6 is the serial number that
                    // is returned.
                    retrievedAssetNumber = asset[3].ToString();
                    requiredAssetSerialNumber = asset[6].ToString();
                    ReportActivity(
                        "Found Asset Number : " + retrievedAssetNumber +
                        " Serial Number: " + requiredAssetSerialNumber +
                        " for the Model Number : " + retrievedModelNum);
                }
            }

            return requiredAssetSerialNumber;
        }

        /// <summary>
        /// Check for availability of characterization test 
        /// for use of power meter
        /// </summary>
        /// <param name="slVNASerialNumber">Serial Number of the SL catalog VNA used by test program</param>
        /// <param name="charTestName">Test Name</param>
        /// <param name="charMeasName">Meas Name</param>
        /// <param name="charGroupDescName">Group Desc Name</param>        
        protected void CharacterizationTestCheck(string slVNASerialNumber, string charTestName, string charMeasName, string charGroupDescName)
        {
            string charVnaSerialNumber = string.Empty;
            // Station type picks the group-description column, which is used both in the requested
            // column list and in the row filter below.
            string grpDesc = "GroupDescription";
            if (stationType == Adapter.StationType.Service)
            {
                grpDesc = "ServiceGroupDescription";
            }

            string errMsg = "Result data for Characterization test not found in database for unit "
                + devInfo.SerialNumber + "." + Environment.NewLine
                + "Please make sure Characterization has been performed prior to running this test...";

            string errMsg2 = "Cannot measure transmission accuracy using the same VNA which was used for Characterization test." + Environment.NewLine
                    + "Please make sure Characterization has been on a different VNA.";

            string serviceMsg = "No records found for Characterization test." + Environment.NewLine
                               + "Continue to run transmission accuracy measurements without running Characterization test." +
                               Environment.NewLine
                               + "Press 'Yes' to continue or 'No' to cancel.";

            string serviceMsg2 = "No records found for Characterization test." + Environment.NewLine +
                                 "Please make sure to run Characterization test on a different VNA prior to running transmission accuracy measurements."
                                 + Environment.NewLine +
                                 "Cannot measure transmission accuracy.";

            string errMsg3 = "No test records found in database for this unit." + Environment.NewLine
                             + @"Model Number  : " + devInfo.ModelNumber + "." + Environment.NewLine
                             + @"Serial Number :" + devInfo.SerialNumber + "." + Environment.NewLine
                             + @"Station Type  : " + stationType + "." + Environment.NewLine
                             + @"Please make sure to perform measurments...";

            DataTable measRslt = null;
            // A failed query is treated like a missing characterization result and stops the test
            // with errMsg.
            if (!adapter.GetMeasurementResultLatest(ref measRslt, devInfo.SerialNumber, devInfo.ModelNumber,
                stationType, "Test,Measurement,ResultLocationDescription," + grpDesc, 0L, productStatus))
            {
                ReportError(errMsg);
                throw new System.OperationCanceledException(errMsg);
            }

            // Zero rows means the unit has no records at all, which ends in errMsg3 whatever the
            // station type.
            if (measRslt.Rows.Count > 0)
            {
                DataRow[] measInfo = null;
                // Rows must match test, measurement and group description exactly. Only the first
                // matching row is used.
                measInfo = measRslt.Select("Test = '" + charTestName + "' AND Measurement = '" + charMeasName + "' AND " + grpDesc + " = '" + charGroupDescName + "'");                
                if (measInfo.Length > 0)
                {
                    charVnaSerialNumber = measInfo[0]["ResultLocationDescription"].ToString();
                    // Drops everything up to the first colon, so "Location: ABC123" becomes
                    // "ABC123". Without a colon the whole value is kept.
                    int startIndex = charVnaSerialNumber.IndexOf(":", StringComparison.InvariantCulture);
                    if (startIndex >= 0)
                    {
                        charVnaSerialNumber = charVnaSerialNumber.Substring(startIndex + 1).Trim();
                    }

                    // This is a substring test: the characterization VNA counts as the same
                    // instrument whenever its serial appears anywhere in slVNASerialNumber.
                    if (slVNASerialNumber.Contains(charVnaSerialNumber))
                    {
                        ReportError(errMsg2);
                        throw new System.OperationCanceledException(errMsg2);
                    }
                }
                else
                {
                    // With no characterization row, Service stations may choose to continue
                    // through the dialog. Every other station type is stopped with serviceMsg2.
                    if (stationType == Adapter.StationType.Service)
                    {
                        ReportActivity(serviceMsg);
                        DialogResult result = MessageBox.Show(serviceMsg, "Characterization test Service mode.", MessageBoxButtons.YesNo);
                        // Yes returns normally and the test goes on. No logs the cancellation and
                        // throws.
                        if (result == DialogResult.No)
                        {
                            ReportError("Test Cancelled.");
                            throw new System.OperationCanceledException("Test cancelled.");
                        }
                    }
                    else
                    {
                        ReportError(serviceMsg2);
                        throw new System.OperationCanceledException(serviceMsg2);
                    }
                }
            }
            else
            {
                ReportError(errMsg3);
                throw new System.OperationCanceledException(errMsg3);
            }
        }        
    }
}
