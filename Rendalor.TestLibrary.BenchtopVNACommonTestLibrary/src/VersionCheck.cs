/*
 * Checks whether the software or firmware version installed on the device under test is an
 * approved package version, and records the outcome as a test result. SWVersionCheck and
 * FWVersionCheck follow the same steps and differ only in which version they read and how the
 * saved result is labelled. Each parses the Stimulas spec into a package database file, a package
 * description and an optional look-forward flag, then opens a session and reads the version. It
 * then queries the current and in-test versions from that file, decides pass or fail, saves the
 * result and closes the session in finally. Progress is reported through ProgressBar from 1 to
 * 100.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.Instrument;
using Microsoft.VisualBasic;
using Rendalor.TestLibrary.Common;
using System.Text;
using System.IO;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// Test step whose public methods return a GenericTestClass.ReturnCode as int; devInfo,
    /// ProgressBar, ReportActivity, ReportError, GetSpecsRow and SaveResultsIntoDatabase come from
    /// the base class.
    /// </summary>
    class VersionCheck : Common
    {
        /// <summary>
        /// Copies of the constructor arguments, which are also handed to the base constructor.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        public VersionCheck(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Adds nothing of its own; disposal is left to the base class.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        public int SWVersionCheck()
        {
            // Starts as ABORT. It becomes PASS only on a version match; otherwise it is turned
            // into FAIL before saving.
            GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.ABORT;
            Rendalor_MS46000x equipment = null;

            try
            {
                ProgressBar = 1;
                DataRow specRow = GetSpecsRow("Stimulas");
                if (specRow == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }
                // The spec text is comma separated: package database file, package description,
                // and optionally true or false to allow in-test versions. Fewer than two fields
                // makes the indexing throw, which the outer catch reports as EXCEPTION.
                string[] parameters = Strings.Split(specRow["Stimulas"].ToString(), ",");
                string fileName = parameters[0].Trim();
                string modelDesc = parameters[1].Trim();
                bool allowLookForward = false;
                // The flag is read only when there are exactly three fields. Convert.ToBoolean
                // accepts true or false in any letter case and throws on other text.
                if (parameters.Length == 3)
                {
                    allowLookForward = Convert.ToBoolean(parameters[2].Trim());
                }

                // Checked before the device session is opened, so a missing file fails the step
                // without touching the instrument.
                if (!File.Exists(fileName))
                {
                    throw (new Exception("FW Package DB not found! (" + fileName + ")"));
                }

                // Progress goes 1, 4 and 7, then fixed steps of 10, 20, 30, 90, 95 and 100.
                ProgressBar += 3;
                // The session object is built from the device's interface type and address. Once
                // it is assigned, the finally block closes it whatever happens next.
                equipment = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                equipment.OpenSession(60000, false, true, true);
                ProgressBar += 3;

                ReportActivity("Reading software version from DUT...");
                string equipVersion = equipment.GetSoftwareVersion();
                ReportActivity("Installed software version = " + equipVersion);
                ProgressBar = 10;

                ReportActivity("Getting latest software version from Firmware Database...");
                // Null when the database has no current version or the query fails; the error is
                // already reported. The equality test below then fails unless the installed
                // version is also null.
                string curPackageVersion = GetCurrentPackageVersion(fileName, GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), modelDesc);
                ReportActivity("Current released version = " + curPackageVersion);
                ProgressBar = 20;

                // Holds one empty string when no in-test versions exist, which is what the [0]
                // checks test for. A null return from a failed query makes testVersions[0] throw,
                // and the step ends as EXCEPTION.
                List<string> testVersions = GetTestPackageVersion(fileName, GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), modelDesc);
                if (testVersions[0] != string.Empty)
                {
                    // Joins the versions for the log, for example "1.2, 1.3".
                    StringBuilder sb = new StringBuilder(testVersions[0]);
                    for (int i = 1; i < testVersions.Count; i++)
                    {
                        sb.Append(", " + testVersions[i]);
                    }
                    string testVersionStr = sb.ToString();
                    ReportActivity("Test version(s) = " + testVersionStr);
                }
                ProgressBar = 30;

                // An exact, case-sensitive match with the current released version passes first;
                // the look-forward flag only widens the accepted set to the in-test versions.
                if (equipVersion == curPackageVersion)
                {
                    returnCode = GenericTestClass.ReturnCode.PASS;
                    ReportActivity("Package version check PASSED");
                }
                else if (allowLookForward && testVersions[0] != string.Empty)
                {
                    for (int i = 0; i < testVersions.Count; i++)
                    {
                        if (equipVersion == testVersions[i])
                        {
                            returnCode = GenericTestClass.ReturnCode.PASS;
                            ReportActivity("Package version check PASSED");
                            break;
                        }
                    }
                }

                ProgressBar = 90;
                // Collapses every non-PASS outcome to FAIL, so a failed check is saved and
                // returned as FAIL, never ABORT.
                GenericTestClass.ReturnCode computedReturnCode = returnCode == GenericTestClass.ReturnCode.PASS ? GenericTestClass.ReturnCode.PASS : GenericTestClass.ReturnCode.FAIL;
                ProgressBar = 95;
                DataTable dataTable = null;
                // Saves one record: the code converted to a boolean and to a number, plus a label
                // with the installed version; the other arguments are fixed values.
                SaveResultsIntoDatabase(Convert.ToBoolean(computedReturnCode), Convert.ToDouble(computedReturnCode), "SW Version Installed = " + equipVersion, 0, "", "", ref dataTable, true);
                returnCode = computedReturnCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                // An aborted thread yields ABORT without a reported error. Any other exception is
                // reported and yields EXCEPTION. In both cases the save is skipped if it had not
                // yet run.
                returnCode = GenericTestClass.ReturnCode.ABORT;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                returnCode = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                if (equipment != null)
                {
                    // Closing here covers pass, fail, exception and abort alike. If construction
                    // failed, equipment is still null and no close is attempted.
                    equipment.CloseSession();
                    equipment = null;
                }
                ProgressBar = 100;
            }
            return (int)returnCode;
        }


        /// <summary>
        /// Same flow as SWVersionCheck, but reads the firmware version and labels the saved result
        /// FW Version Installed; both methods query the same package tables with the same spec
        /// fields.
        /// </summary>
        public int FWVersionCheck()
        {
            GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.ABORT;
            Rendalor_MS46000x equipment = null;

            try
            {
                ProgressBar = 1;
                DataRow specRow = GetSpecsRow("Stimulas");
                if (specRow == null)
                {
                    throw (new NullReferenceException("Failed to get test specifications from Database"));
                }
                string[] parameters = Strings.Split(specRow["Stimulas"].ToString(), ",");
                string fileName = parameters[0].Trim();
                string modelDesc = parameters[1].Trim();
                bool allowLookForward = false;
                if (parameters.Length == 3)
                {
                    allowLookForward = Convert.ToBoolean(parameters[2].Trim());
                }

                if (!File.Exists(fileName))
                {
                    throw (new Exception("FW Package DB not found! (" + fileName + ")"));
                }

                ProgressBar += 3;
                equipment = new Rendalor_MS46000x((InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);
                ReportActivity("Opening DUT session...");
                equipment.OpenSession(60000, false, true, true);
                ProgressBar += 3;

                ReportActivity("Reading software version from DUT...");
                string equipVersion = equipment.GetFirmwareVersion();
                ReportActivity("Installed software version = " + equipVersion);
                ProgressBar = 10;

                ReportActivity("Getting latest software version from Firmware Database...");
                string curPackageVersion = GetCurrentPackageVersion(fileName, GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), modelDesc);
                ReportActivity("Current released version = " + curPackageVersion);
                ProgressBar = 20;

                List<string> testVersions = GetTestPackageVersion(fileName, GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), modelDesc);
                if (testVersions[0] != string.Empty)
                {
                    StringBuilder sb = new StringBuilder(testVersions[0]);
                    for (int i = 1; i < testVersions.Count; i++)
                    {
                        sb.Append(", " + testVersions[i]);
                    }
                    string testVersionStr = sb.ToString();
                    ReportActivity("Test version(s) = " + testVersionStr);
                }
                ProgressBar = 30;

                if (equipVersion == curPackageVersion)
                {
                    returnCode = GenericTestClass.ReturnCode.PASS;
                    ReportActivity("Package version check PASSED");
                }
                else if (allowLookForward && testVersions[0] != string.Empty)
                {
                    for (int i = 0; i < testVersions.Count; i++)
                    {
                        if (equipVersion == testVersions[i])
                        {
                            returnCode = GenericTestClass.ReturnCode.PASS;
                            ReportActivity("Package version check PASSED");
                            break;
                        }
                    }
                }

                ProgressBar = 90;
                GenericTestClass.ReturnCode computedReturnCode = returnCode == GenericTestClass.ReturnCode.PASS ? GenericTestClass.ReturnCode.PASS : GenericTestClass.ReturnCode.FAIL;
                ProgressBar = 95;
                DataTable dataTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(computedReturnCode), Convert.ToDouble(computedReturnCode), "FW Version Installed = " + equipVersion, 0, "", "", ref dataTable, true);
                returnCode = computedReturnCode;
            }
            catch (System.Threading.ThreadAbortException)
            {
                returnCode = GenericTestClass.ReturnCode.ABORT;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                returnCode = GenericTestClass.ReturnCode.EXCEPTION;
            }
            finally
            {
                if (equipment != null)
                {
                    equipment.CloseSession();
                    equipment = null;
                }
                ProgressBar = 100;
            }
            return (int)returnCode;
        }

        /// <summary>
        /// Doubles single quotes so the model and description can be embedded in the quoted SQL
        /// literals below; null passes through.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Opens the package database file named in the spec through a new Transaction. It returns
        /// the version of the history row flagged Current for the given product and package
        /// description, joining package history to package, package to the product link table, and
        /// that table to the product. With no match it reports an error and returns null; with
        /// several matches the first row is returned. Any exception is reported and gives null.
        /// </summary>
        private string GetCurrentPackageVersion(string fileName, string modelNum, string description)
        {
            try
            {
                var dataBase = new Transaction(fileName);
                var dataTable = new DataTable();
                dataBase.QueryRecordFromTable(ref dataTable, "SELECT [Application Package History].Version FROM (([Application Package History] INNER JOIN [Application Package] ON [Application Package History].PackageID = [Application Package].PackageID) INNER JOIN [Product Application Package] ON [Application Package].PackageID = [Product Application Package].PackageID) INNER JOIN Product ON [Product Application Package].ProductID = Product.ProductID WHERE Product.Description = '" + EscapeSql(modelNum) + "' AND [Application Package].Description = '" + EscapeSql(description) + "' AND [Application Package History].[Current] = TRUE", CommandBehavior.Default);
                if (dataTable.Rows.Count == 0)
                {
                    ReportError("Failed to get current package version for '" + modelNum + "' from FW database!");
                    return null;
                }
                return Convert.ToString(dataTable.Rows[0]["Version"]);
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Uses the same join and filters as GetCurrentPackageVersion but selects every history row
        /// flagged InTest, returning their trimmed versions in query order. No match gives a list
        /// with one empty string, so callers can read index 0; an exception is reported and gives
        /// null.
        /// </summary>
        private List<string> GetTestPackageVersion(string fileName, string modelNum, string description)
        {
            var value = new List<string>();
            try
            {
                var dataBase = new Transaction(fileName);
                var dataTable = new DataTable();
                dataBase.QueryRecordFromTable(ref dataTable, "SELECT [Application Package History].Version FROM (([Application Package History] INNER JOIN [Application Package] ON [Application Package History].PackageID = [Application Package].PackageID) INNER JOIN [Product Application Package] ON [Application Package].PackageID = [Product Application Package].PackageID) INNER JOIN Product ON [Product Application Package].ProductID = Product.ProductID WHERE Product.Description = '" + EscapeSql(modelNum) + "' AND [Application Package].Description = '" + EscapeSql(description) + "' AND [Application Package History].[InTest] = TRUE", CommandBehavior.Default);
                if (dataTable.Rows.Count == 0)
                {
                    value.Add(string.Empty);
                    return value;
                }
                foreach (DataRow dataRow in dataTable.Rows)
                {
                    // Trimmed so that padding stored in the database does not spoil the string
                    // comparison with the device's version.
                    value.Add(dataRow["Version"].ToString().Trim());
                }
                return value;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                return null;
            }
        }

    }
}
