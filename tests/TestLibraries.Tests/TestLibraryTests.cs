/*
 * Exercises compiled test libraries end to end through Executive, and tests one helper class
 * directly. The version-check tests create a temporary database file with Executive.Execute and
 * start a FakeInstrument whose HVER reply is the installed version. They register test 21 with a
 * parameter string made of the database path plus trailing fields, run the method, and read back
 * the result code and the activity log. Temporary files and the fake instrument are released in
 * finally blocks, so a failed assertion leaves neither behind.
 */
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace TestLibraries.Tests
{
    /// <summary>
    /// One job of each C# test library, run as the executive runs it: the library loaded from
    /// DirTestLibrary, its class found by name, built with (test IDs, adapter, pipe name), the
    /// public parameterless method invoked and the object disposed; Simulation mode.
    /// </summary>
    public class TestLibraryTests
    {
        /// <summary>
        /// Every test registers under this one ID, and Run receives the same value that AddTest was
        /// given.
        /// </summary>
        private const long TestID = 21;

        [Fact]
        public void PulseModeSample_ReportsItsErrorResult()
        {
            using (var exec = new Executive(new Executive.Dut()))
            {
                exec.AddTest(TestID, "");

                int result = exec.Run("Rendalor.TestLibrary.BenchtopVNAPulseModeTestLibrary.dll",
                    "Rendalor.TestLibrary.BenchtopVNAPulseModeTestLibrary.Sample", "SampleTest", TestID);

                Assert.Equal(-3, result);               // ErrorCode: no measurement exists yet
                // Even though the sample returns an error, it is expected to log no pipe name and
                // to drive progress to 100.
                Assert.DoesNotContain("Pipe name:", exec.Activity);
                Assert.Equal(100, exec.Progress);
            }
        }

        /// <summary>The FW package DB: package 'Pkg' of the MS46122B released at 2.3.4, 2.4.0 in test.</summary>
        private static string PackageDb()
        {
            string file = Path.GetTempFileName();
            // Package 5 is linked to product 1. Of its history rows, only 2.3.4 is Current and
            // only 2.4.0 is InTest, while 2.3.3 matches neither flag.
            Executive.Execute(file,
                "CREATE TABLE Product (ProductID LONG, Description TEXT(50))",
                "CREATE TABLE [Application Package] (PackageID LONG, Description TEXT(50))",
                "CREATE TABLE [Product Application Package] (PackageID LONG, ProductID LONG)",
                "CREATE TABLE [Application Package History] (PackageID LONG, Version TEXT(50), [Current] YESNO, InTest YESNO)",
                "INSERT INTO Product VALUES (1, 'MS46122B')",
                "INSERT INTO [Application Package] VALUES (5, 'Pkg')",
                "INSERT INTO [Product Application Package] VALUES (5, 1)",
                "INSERT INTO [Application Package History] VALUES (5, '2.3.3', False, False)",
                "INSERT INTO [Application Package History] VALUES (5, '2.3.4', True, False)",
                "INSERT INTO [Application Package History] VALUES (5, '2.4.0', False, True)");
            // The caller owns the returned file and deletes it.
            return file;
        }

        /// <summary>The common test library's VersionCheck.SWVersionCheck with the DUT answering HVER with the given version.</summary>
        private static int SWVersionCheck(string installed, string stimulasTail, out string activity)
        {
            string packageDb = PackageDb();
            // The IDN string also ends with the installed version, and HVER returns that version
            // alone.
            var vna = new FakeInstrument("Rendalor,MS46122B,1234," + installed, new Dictionary<string, string> { ["HVER"] = installed });
            try
            {
                using (var exec = new Executive(new Executive.Dut { Address = vna.Address }))
                {
                    // The parameter string is the database path followed by the tail, so
                    // ",Pkg,True" gives "<path>,Pkg,True".
                    exec.AddTest(TestID, packageDb + stimulasTail);
                    int result = exec.Run("Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.dll",
                        "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.VersionCheck", "SWVersionCheck", TestID);
                    activity = exec.Activity;
                    // Confirms that the library actually queried the instrument, rather than
                    // reaching its result without contacting it.
                    Assert.Contains(vna.Received, line => line.StartsWith("HVER"));
                    return result;
                }
            }
            finally
            {
                // Disposing here clears VISANS_RESOURCES and stops the listener, even when Run or
                // an assertion throws.
                vna.Dispose();
                File.Delete(packageDb);
            }
        }

        [Fact]
        public void CommonVersionCheck_PassesWhenTheDutRunsTheReleasedPackage()
        {
            int result = SWVersionCheck("2.3.4", ",Pkg", out string activity);

            // The activity log is passed as the assertion message, so a failure prints what the
            // library logged.
            Assert.True(result == -1, activity);  // PASS
            Assert.Contains("Installed software version = 2.3.4", activity);
            Assert.Contains("Current released version = 2.3.4", activity);
        }

        [Fact]
        public void CommonVersionCheck_TakesAVersionInTestOnlyWhenLookingForward()
        {
            // With the DUT on 2.4.0 and only ",Pkg", no released version matches; the extra True
            // field lets the in-test version count.
            Assert.Equal(0, SWVersionCheck("2.4.0", ",Pkg", out string strict));              // FAIL
            Assert.True(SWVersionCheck("2.4.0", ",Pkg,True", out string forward) == -1, forward);  // PASS
            Assert.Contains("Test version(s) = 2.4.0", forward);
        }

        [Fact]
        public void CharacterizationHelper_ListsAllValuesAfterALookupHasLoadedTheTable()
        {
            string file = Path.GetTempFileName();
            try
            {
                Executive.Execute(file,
                    "CREATE TABLE Assets (AssetID LONG, AssetNumber TEXT(50), ModelNumber TEXT(50))",
                    "CREATE TABLE CharDataInfo (InfoID LONG, AssetID LONG)",
                    "CREATE TABLE CharData (InfoID LONG, Frequency DOUBLE, Magnitude DOUBLE, CalibrationFactor DOUBLE)",
                    "INSERT INTO Assets VALUES (1, 'A7', 'M1')",
                    "INSERT INTO CharDataInfo VALUES (2, 1)",
                    "INSERT INTO CharData VALUES (2, 1000, 0.5, 98)",
                    "INSERT INTO CharData VALUES (2, 2000, 0.7, 97)");
                // The database path and asset number A7 lead through AssetID 1 to the CharData
                // rows with InfoID 2.
                var helper = new Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.CharacterizationHelper(file, "A7");
                // This lookup returns 0.5 from the row at frequency 1000, and it runs before
                // LookupAllValues, as the test requires.
                Assert.Equal(0.5m, helper.LookupValue("Magnitude", 1000));
                var rows = new List<string[]>();

                Assert.True(helper.LookupAllValues(ref rows));
                // The first column of each row holds Frequency as text, in insertion order: 1000,
                // then 2000.
                Assert.Equal(new[] { "1000", "2000" }, rows.ConvertAll(r => r[0]));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
