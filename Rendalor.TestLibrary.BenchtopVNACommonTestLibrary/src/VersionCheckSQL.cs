/*
 * Runs two production checks on the instrument under test. SWVersionCheck reads the installed
 * software version and FWVersionCheck reads the firmware version, and each compares it against
 * part versions held in the database. Both follow the same sequence: read the "Stimulas" spec row,
 * open an instrument session, query the released version through GetCurrentPackageVersion and the
 * test versions through GetTestPackageVersion, decide pass or fail, save the result, and close the
 * session in finally. Progress is reported by stepping the inherited ProgressBar from 1 to 100.
 * Every outcome is returned as a GenericTestClass.ReturnCode cast to Int32.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Threading;
using Rendalor.DatabaseLibrary;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;
using Rendalor.TestLibrary.Common;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// Version-check tests built on the base Common class, which supplies the spec lookup, database
    /// adapter, device info, progress and reporting members used here.
    /// </summary>
    class VersionCheckSQL : Common
    {
        #region Constructor

        /// <summary>
        /// Keep the constructor arguments, which are also handed unchanged to the base class.
        /// </summary>
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        public VersionCheckSQL(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Adds no cleanup of its own; each test method closes its instrument session itself in its
        /// finally block.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        #endregion

        #region Productions

        #region Software Version Check
        /// <summary>
        /// Passes when the installed software version equals the current released version, or, when
        /// the spec's second field is true, equals any listed test version. Returns TestError on
        /// any exception, TestAborted on thread abort, and otherwise TestPassed or TestFailed.
        /// </summary>
        public Int32 SWVersionCheck()
        {
            // Starts as TestAborted and is raised to TestPassed only by a version match; any
            // non-passing value left here is later mapped to TestFailed.
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.TestAborted;
            Rendalor_MS46000x instDUT = null;

            try
            {
                ProgressBar = 1; // verified to begin here
                // Get test parameters
                // have to read data from database

                DataRow specsDataRow = GetSpecsRow("Stimulas");
                if (specsDataRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                // The spec field has the form "description[,flag]": "PartA, true" gives
                // description "PartA" with checkValidUpdate true, while "PartA" alone leaves the
                // flag false. A flag that Convert.ToBoolean cannot parse throws FormatException
                // and ends as TestError.
                String[] temp = specsDataRow["Stimulas"].ToString().Split(',');
                string version = temp[0].Trim();
                bool checkValidUpdate = false;
                if (temp.Length > 1)
                {
                    checkValidUpdate = Convert.ToBoolean(temp[1].Trim());
                }


                ProgressBar += 3; // 4 verified;
                // Setup the instrument under test.
                // open session with specified (in SetTestOptions) instrument
                instDUT = new Rendalor_MS46000x((Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                instDUT.OpenSession(60000, false, true, true);

                ProgressBar += 3; // 7 verified

                String swVerInstalled;
                String swReleaseVersion;

                // Query instrument under test for information
                ReportActivity("Reading software version from DUT...");
                swVerInstalled = instDUT.GetSoftwareVersion(); // Get Master Software version installed in instrument (MN46100x)

                ReportActivity("Installed software version = " + swVerInstalled);

                ProgressBar = 10; // 10 verified

                // Query Database for the released version
                ReportActivity("Getting latest software version from Firmware Database...");
                // Both database lookups use the model number as returned by ModelNumberWithoutCM
                // plus the description from the spec field. A failed lookup yields null, which
                // never equals a non-null installed version, so the check then depends on the
                // test-version list.
                swReleaseVersion = GetCurrentPackageVersion(GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), version);
                ReportActivity("Current released version = " + swReleaseVersion);

                ProgressBar = 20; // 20 unverified

                // The list holds a single empty string when the database has no test versions,
                // which is why element 0 is tested before use. A null list from a failed query
                // makes this indexing throw, and the general catch then reports TestError.
                List<String> swTestVersion = GetTestPackageVersion(GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), version);
                if (swTestVersion[0] != String.Empty)
                {
                    // Logs the versions comma-joined, e.g. ["1.2", "1.3"] becomes "1.2, 1.3".
                    StringBuilder sb = new StringBuilder(swTestVersion[0]);
                    for (int i = 1; i < swTestVersion.Count; i++)
                    {
                        sb.Append(", " + swTestVersion[i]);
                    }
                    string test = sb.ToString();
                    ReportActivity("Test version(s) = " + test);
                }

                ProgressBar = 30; // 30 unverified

                // Exact, case-sensitive string comparison with no numeric parsing, so "1.10" and
                // "1.1" count as different versions.
                if (swVerInstalled == swReleaseVersion)
                {
                    retVal = GenericTestClass.ReturnCode.TestPassed;
                    ReportActivity("Package version check PASSED");
                }
                else
                {
                    // Test versions are accepted only when the spec flag enables it; the first
                    // match sets TestPassed and stops the loop.
                    if (checkValidUpdate)
                    {
                        if (swTestVersion[0] != String.Empty)
                        {
                            for (int i = 0; i < swTestVersion.Count; i++)
                            {
                                if (swVerInstalled == swTestVersion[i])
                                {
                                    retVal = GenericTestClass.ReturnCode.TestPassed;
                                    ReportActivity("Package version check PASSED");
                                    break;
                                }
                            }

                        }
                    }
                }

                ProgressBar = 90; // 90 unverified

                // Collapses every non-passing state to TestFailed before saving, so the stored
                // result is either pass or fail.
                GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.TestFailed;
                if (retVal == GenericTestClass.ReturnCode.TestPassed)
                {
                    returnCode = GenericTestClass.ReturnCode.TestPassed;
                }

                ProgressBar = 95; // 95 unverified

                DataTable resultTable = null;
                // The same return code is passed both as the pass flag and as the numeric
                // measurement, with the installed version as the result text.
                SaveResultsIntoDatabase(Convert.ToBoolean(returnCode), Convert.ToDouble(returnCode), "SW Version Installed = " + swVerInstalled, 0, "", "", ref resultTable, true);

                retVal = returnCode;
            }
            catch (ThreadAbortException)
            {
                // An aborted test thread is reported as TestAborted without logging an error, and
                // the finally block still closes the session.
                retVal = GenericTestClass.ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.TestError;
            }
            finally
            {
                // Clean up the instrument under test.
                if (instDUT != null)
                {
                    // Runs on every path, including after exceptions, so a session that was
                    // created is closed whatever the outcome.
                    instDUT.CloseSession();
                    instDUT = null;
                }

                ProgressBar = 100; // 100 verified
            }

            return (Int32)retVal;
        }
        #endregion

        #region Firmware Version Check
        /// <summary>
        /// Same flow and pass rules as SWVersionCheck, but reads the installed firmware version and
        /// records it as "FW Version Installed".
        /// </summary>
        public Int32 FWVersionCheck()
        {
            GenericTestClass.ReturnCode retVal = GenericTestClass.ReturnCode.TestAborted;
            Rendalor_MS46000x instDUT = null;

            try
            {
                ProgressBar = 1; // verified to begin here
                DataRow specsDataRow = GetSpecsRow("Stimulas");
                if (specsDataRow == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }
                String[] temp = specsDataRow["Stimulas"].ToString().Split(',');
                string version = temp[0].Trim();
                bool checkValidUpdate = false;
                if (temp.Length > 1)
                {
                    checkValidUpdate = Convert.ToBoolean(temp[1].Trim());
                }

                ProgressBar += 3; // 4 verified;
                // Setup the instrument under test.
                // open session with specified (in SetTestOptions) instrument
                instDUT = new Rendalor_MS46000x((Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                ReportActivity("Opening DUT session...");
                instDUT.OpenSession(60000, false, true, true);

                ProgressBar += 3; // 7 verified

                string fwVerInstalled;
                string fwReleaseVersion;

                // Query instrument under test for information
                ReportActivity("Reading software version from DUT...");
                fwVerInstalled = instDUT.GetFirmwareVersion();

                ReportActivity("Installed software version = " + fwVerInstalled);

                ProgressBar = 10; // 10 verified

                // Query Database for the released version
                ReportActivity("Getting latest software version from Firmware Database...");
                fwReleaseVersion = GetCurrentPackageVersion(GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), version);
                ReportActivity("Current released version = " + fwReleaseVersion);

                ProgressBar = 20; // 20 unverified

                List<String> fwTestVersion = GetTestPackageVersion(GenericTestClass.ModelNumberWithoutCM(devInfo.ModelNumber), version);
                if (fwTestVersion[0] != String.Empty)
                {
                    StringBuilder sb = new StringBuilder(fwTestVersion[0]);
                    for (int i = 1; i < fwTestVersion.Count; i++)
                    {
                        sb.Append(", " + fwTestVersion[i]);
                    }
                    string test = sb.ToString();
                    ReportActivity("Test version(s) = " + test);
                }

                ProgressBar = 30; // 30 unverified

                if (fwVerInstalled == fwReleaseVersion)
                {
                    retVal = GenericTestClass.ReturnCode.TestPassed;
                    ReportActivity("Package version check PASSED");
                }
                else
                {
                    if (checkValidUpdate)
                    {
                        if (fwTestVersion[0] != String.Empty)
                        {
                            for (int i = 0; i < fwTestVersion.Count; i++)
                            {
                                if (fwVerInstalled == fwTestVersion[i])
                                {
                                    retVal = GenericTestClass.ReturnCode.TestPassed;
                                    ReportActivity("Package version check PASSED");
                                    break;
                                }
                            }

                        }
                    }
                }

                ProgressBar = 90; // 90 unverified

                GenericTestClass.ReturnCode returnCode = GenericTestClass.ReturnCode.TestFailed;
                if (retVal == GenericTestClass.ReturnCode.TestPassed)
                {
                    returnCode = GenericTestClass.ReturnCode.TestPassed;
                }

                ProgressBar = 95; // 95 unverified

                DataTable resultTable = null;
                SaveResultsIntoDatabase(Convert.ToBoolean(returnCode), Convert.ToDouble(returnCode), "FW Version Installed = " + fwVerInstalled, 0, "", "", ref resultTable, true);

                retVal = returnCode;
            }
            catch (ThreadAbortException)
            {
                retVal = GenericTestClass.ReturnCode.TestAborted;
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                retVal = GenericTestClass.ReturnCode.TestError;
            }
            finally
            {
                // Clean up the instrument under test.
                if (instDUT != null)
                {
                    instDUT.CloseSession();
                    instDUT = null;
                }

                ProgressBar = 100; // 100 verified
            }

            return (Int32)retVal;
        }
        #endregion

        #region Package version
        /// <summary>
        /// Returns the Version column of the first row from the current-version query. Returns null
        /// after reporting an error when the query fails, returns no rows, or throws.
        /// </summary>
        private string GetCurrentPackageVersion(string modelNum, string description)
        {
            try
            {
                DataTable TestPackageVersion = new DataTable();
                if (!adapter.GetCurrentPartVersionForModelByDescription(ref TestPackageVersion, modelNum, description))
                {
                    ReportError("Failed to query Database  for Parts in test.  " +
                                "Model: " + modelNum + "; " +
                                "descrition: " + description);
                    return null;
                }

                // If several rows come back, only the first one is used.
                if (TestPackageVersion.Rows.Count == 0)
                {
                    ReportError("Failed to get current version! " +
                                "Model: " + modelNum + "; " +
                                "Part Description: " + description);
                    return null;
                }
                else
                    return Convert.ToString(TestPackageVersion.Rows[0]["Version"]);
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                return null;
            }
        }
        /// <summary>
        /// Returns the trimmed Version of every row from the test-version query. An empty result
        /// gives a one-element list holding String.Empty, while a failed or throwing query gives
        /// null after reporting the error.
        /// </summary>
        private List<String> GetTestPackageVersion(string modelNum, string description)
        {
            List<String> TestValues = new List<String>();
            try
            {
                DataTable TestPackageVersion = new DataTable();
                if (!adapter.GetTestPartVersionForModelByDescription(ref TestPackageVersion, modelNum, description))
                {
                    ReportError("Failed to get test version! " +
                                "Model: " + modelNum + "; " +
                                "Part Description: " + description);
                    return null;
                }

                if (TestPackageVersion.Rows.Count == 0)
                {
                    // The placeholder lets callers test element 0 instead of checking Count.
                    TestValues.Add(String.Empty);
                    return TestValues;
                }
                else
                {
                    foreach (DataRow dr in TestPackageVersion.Rows)
                    {
                        TestValues.Add(dr["Version"].ToString().Trim());
                    }

                    return TestValues;
                }
            }
            catch (Exception ex)
            {
                ReportError(ex.Message);
                return null;
            }
        }
        #endregion

        #endregion
    }
}
