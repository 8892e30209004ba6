/*
 * Builds a simulated station for one xunit test: a FakeExecutive service, a FakeAnalyzer carrying
 * the model and serial below, and an Access database file holding the lookup rows every test row
 * points to. Tests add their rows through AddTest and AddTestPoints, which insert one row at a
 * time through the database library's Transaction. They then call Invoke, which loads the library
 * by file name and runs the method on a thread named after the DUT. The database file sits in the
 * executive's data folder, so it is deleted along with that folder. Dispose closes the DUT first,
 * then the executive.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using Rendalor.DatabaseLibrary;
using Svc = Rendalor.TestLibrary.Common.Rendalor.Services;

namespace PowerRFAux.Tests
{
    /// <summary>
    /// One simulated test station: the executive's service, an analyser as the DUT, and the main
    /// database as an Access file (served by the OleDb stand-in) holding the rows a test method reads.
    /// </summary>
    public sealed class Station : IDisposable
    {
        /// <summary>
        /// The model and serial also name the thread Invoke runs on, "MS46131A_1234567", and the
        /// model goes into the Models row.
        /// </summary>
        public const string Model = "MS46131A";
        public const string Serial = "1234567";
        public readonly FakeExecutive Executive = new FakeExecutive();
        /// <summary>
        /// The identity string carries the same manufacturer, model, serial and version as the
        /// DeviceInfo set in the constructor.
        /// </summary>
        public readonly FakeAnalyzer Dut = new FakeAnalyzer("Rendalor," + Model + "," + Serial + ",1.0.0");
        public readonly string DbFile;
        /// <summary>
        /// Setup IDs count up across every AddTest on this station, so prompts of different tests
        /// never share a setup.
        /// </summary>
        private int _nextSetup = 1;

        public Station()
        {
            // GetDUTInfo hands this to the library; its fields repeat the analyser's identity
            // string.
            Executive.Dut = new Svc.DeviceInfo
            {
                InterfaceType = 6,               // InstrumentObject.HWInterfaceType.Tcpip
                InterfaceAddress = "127.0.0.1",  // TCPIP0::127.0.0.1::INSTR
                Manufacturer = "Rendalor",
                ModelNumber = Model,
                SerialNumber = Serial,
                Version = "1.0.0"
            };
            // The file is placed in the executive's data folder, so the executive's Dispose
            // removes it with the folder.
            DbFile = Path.Combine(Executive.DataFolder, "Rendalor.mdb");
            File.WriteAllBytes(DbFile, new byte[0]);   // an empty file the stand-in opens as a new database
            using (var conn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DbFile))
            {
                conn.Open();
                // Only the tables and columns the libraries read are created. The Tests row stores
                // library, class and method names, and Stimulas is a MEMO so long stimulus strings
                // fit.
                foreach (string sql in new[]
                {
                    "CREATE TABLE Models (ModelID LONG, ModelDescription TEXT(50))",
                    "CREATE TABLE TestGroup (GroupID LONG, GroupDescription TEXT(255))",
                    "CREATE TABLE TestListModifiers (TestListModID LONG, TestListModifier TEXT(50))",
                    "CREATE TABLE TestFlow (TestFlowID LONG, TestFlowDescription TEXT(50), Aggregate BIT)",
                    "CREATE TABLE TestResultType (ResultTypeID LONG, ResultType TEXT(50))",
                    "CREATE TABLE Tests (TestID LONG, Test TEXT(255), Measurement TEXT(255), TestDescription TEXT(255), MeasurementDescription TEXT(255), GroupID LONG, TestListModID LONG, TestFlowID LONG, ResultTypeID LONG, LibraryName TEXT(255), ClassName TEXT(255), MethodName TEXT(255), Stimulas MEMO)",
                    "CREATE TABLE Specifications (SpecsID LONG, TestID LONG, TestSpecUpperLimit DOUBLE, TestSpecLowerLimit DOUBLE, SpecUnits TEXT(50), SpecDescription TEXT(255), StartFreq DOUBLE, StartFreqUnits TEXT(10), StopFreq DOUBLE, StopFreqUnits TEXT(10), SParameter TEXT(10))",
                    "CREATE TABLE ModelSpecsJoin (ModelID LONG, SpecsID LONG, ProductionTest BIT, ProductionSequence LONG)",
                    "CREATE TABLE TestSetup (SetupID LONG, SetupDescription TEXT(255), Prompt MEMO)",
                    "CREATE TABLE TestSetupJoin (TestID LONG, SetupID LONG, SetupSequence LONG)",
                    "CREATE TABLE TestPointSet (SetID LONG, TestID LONG)",
                    "CREATE TABLE TestPoints (TestPointID LONG, SetID LONG, TestPointSequence LONG, Reported BIT, IsCurrent BIT, Parameter1 DOUBLE, Parameter1Unit TEXT(10), Parameter2 DOUBLE, Parameter2Unit TEXT(10), Parameter3 DOUBLE, Parameter3Unit TEXT(10), Parameter4 DOUBLE, Parameter4Unit TEXT(10), Parameter5 DOUBLE, Parameter5Unit TEXT(10), StringParameter MEMO, StringParameterDescription TEXT(255))",
                    "CREATE TABLE TestPointSetExtension (SetID LONG, Parameter1Description TEXT(255))",
                    "CREATE TABLE TestPointsExtension (TestPointID LONG, TestPointSpecDescription TEXT(255), TestPointSpecUnits TEXT(50), TestPointUncertainty TEXT(50), TestPointUncertaintyUnit TEXT(50), TestPointTestSpecLowerLimit DOUBLE, TestPointTestSpecUpperLimit DOUBLE, TestPointSalesSpecLowerLimit DOUBLE, TestPointSalesSpecUpperLimit DOUBLE)"
                })
                {
                    using (var cmd = new OleDbCommand(sql, conn))
                        cmd.ExecuteNonQuery();
                }
            }
            // These are the lookup rows every test row joins on: AddTest always points at model,
            // group, modifier, flow and result type 1.
            Insert("Models", "ModelID,ModelDescription", "1,'" + Model + "'");
            Insert("TestGroup", "GroupID,GroupDescription", "1,'Verification'");
            Insert("TestListModifiers", "TestListModID,TestListModifier", "1,'Normal'");
            Insert("TestFlow", "TestFlowID,TestFlowDescription,Aggregate", "1,'Model1',False");
            Insert("TestResultType", "ResultTypeID,ResultType", "1,'PassFail'");
        }

        /// <summary>Inserts one row through the database library's own transaction on the file.</summary>
        public void Insert(string table, string fields, string values)
        {
            // Each insert uses a new Transaction. Anything other than exactly one affected row is
            // an error, so a bad field list fails here rather than during the test run.
            int rows = new Transaction(DbFile).InsertRecordToTable(table, fields, values);
            if (rows != 1) throw new InvalidOperationException("Insert into " + table + " gave " + rows + " rows");
        }

        /// <summary>A production test of the model: its row, its spec (with the sweep fields the libraries read) and its prompts.</summary>
        public long AddTest(long testID, string library, string className, string method, string stimulas, string sweepFields, params string[] prompts)
        {
            // Values are placed in the SQL inside single quotes, so a stimulus or prompt must not
            // contain a single quote. The method name fills Test, Measurement and both
            // descriptions.
            Insert("Tests", "TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupID,TestListModID,TestFlowID,ResultTypeID,LibraryName,ClassName,MethodName,Stimulas",
                   testID + ",'" + method + "','" + method + "','" + method + "','" + method + " measurement',1,1,1,1,'" + library + "','" + className + "','" + method + "','" + stimulas + "'");
            // The test ID doubles as the spec ID. When sweepFields is null, only the 0/0 limits
            // and units are written. Otherwise its five values fill start, start units, stop, stop
            // units and S-parameter, for example "1,'MHz',8000,'MHz','S11'".
            Insert("Specifications", "SpecsID,TestID,TestSpecUpperLimit,TestSpecLowerLimit,SpecUnits" + (sweepFields == null ? "" : ",StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,SParameter"),
                   testID + "," + testID + ",0,0,'dB'" + (sweepFields == null ? "" : "," + sweepFields));
            // Links model 1 to the spec as a production test, ordered by the test ID.
            Insert("ModelSpecsJoin", "ModelID,SpecsID,ProductionTest,ProductionSequence", "1," + testID + ",True," + testID);
            for (int i = 0; i < prompts.Length; i++)
            {
                // Each prompt gets its own setup, with SetupSequence numbered 1, 2, ... in the
                // order the prompts are given.
                int setupID = _nextSetup++;
                Insert("TestSetup", "SetupID,SetupDescription,Prompt", setupID + ",'Setup " + setupID + "','" + prompts[i] + "'");
                Insert("TestSetupJoin", "TestID,SetupID,SetupSequence", testID + "," + setupID + "," + (i + 1));
                // An empty asset list under each setup ID means GetAssetsForTest reports every
                // setup with no instruments.
                Executive.Assets[setupID] = new System.Collections.Generic.List<Svc.AssetDetails>();
            }
            return testID;
        }


        /// <summary>The test's current test points (frequencies in Parameter1) with their limits.</summary>
        public void AddTestPoints(long testID, string unit, double[] frequencies, double upper, double lower)
        {
            // The set ID equals the test ID, giving one set per test.
            Insert("TestPointSet", "SetID,TestID", testID + "," + testID);
            for (int i = 0; i < frequencies.Length; i++)
            {
                // Example: the third point of test 201 gets 201*100 + 3 = 20103. IDs stay distinct
                // across tests as long as each test has fewer than 100 points.
                long pointID = testID * 100 + i + 1;
                // Every point is marked Reported and IsCurrent. The frequency is written in the
                // invariant culture, so its decimal separator is always a point.
                Insert("TestPoints", "TestPointID,SetID,TestPointSequence,Reported,IsCurrent,Parameter1,Parameter1Unit",
                       pointID + "," + testID + "," + (i + 1) + ",True,True," + frequencies[i].ToString(System.Globalization.CultureInfo.InvariantCulture) + ",'" + unit + "'");
                // The same upper and lower limits are written on every point, in dB.
                Insert("TestPointsExtension", "TestPointID,TestPointTestSpecUpperLimit,TestPointTestSpecLowerLimit,TestPointSpecUnits",
                       pointID + "," + upper + "," + lower + ",'dB'");
            }
        }

        /// <summary>
        /// Runs a test method as the executive's InvokeTest does (frmMain.InvokeTestAndHistory.vb): the library loaded
        /// from the program folder, the class by name, the three-argument constructor with the DB
        /// adapter and the pipe name, the public parameterless method, then Dispose by name; on the
        /// DUT's named thread.
        /// </summary>
        public int Invoke(string libraryName, string className, string methodName, params long[] testIDs)
        {
            // Each run gets a new adapter on the same file.
            var adapter = new Adapter(Transaction.TransactionType.MSAccess, DbFile);
            // These are the three constructor arguments, in order: the test IDs, the database
            // adapter and the executive's address.
            object[] testParam = { testIDs, adapter, Executive.Address };
            // Stays -2 until the method returns. The catch sets -3 and keeps the exception.
            int returnValue = -2;
            Exception failure = null;
            var run = new Thread(() =>
            {
                Type testObjectType = null;
                object testObject = null;
                try
                {
                    // The library is loaded by file name from the test's own output folder.
                    Assembly testLibrary = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, libraryName));
                    // The last two arguments make a missing class throw and make the name lookup
                    // ignore case.
                    testObjectType = testLibrary.GetType(className, true, true);
                    // GetMethod without binding flags finds only a public method of that name; an
                    // overloaded name throws AmbiguousMatchException.
                    MethodInfo testMethod = testObjectType.GetMethod(methodName);
                    if (testMethod == null) throw new MissingMethodException(className, methodName);
                    testObject = Activator.CreateInstance(testObjectType, testParam);
                    // The return value is read through its text, so any type whose ToString gives
                    // an integer works, for example -1 for a pass.
                    returnValue = int.Parse(testMethod.Invoke(testObject, null).ToString());
                }
                catch (Exception ex)
                {
                    failure = ex;
                    returnValue = -3;
                }
                finally
                {
                    // Dispose runs even when the method threw, but only once an instance exists.
                    // It is called by name, so the class needs a public instance Dispose.
                    if (testObjectType != null && testObject != null)
                        testObjectType.InvokeMember("Dispose", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, testObject, null);
                }
            });
            // The thread is named model_serial, here "MS46131A_1234567", as the executive names a
            // DUT's thread.
            run.Name = Model + "_" + Serial;
            // As a background thread it cannot keep the test process alive if the method hangs
            // past the timeout.
            run.IsBackground = true;
            run.Start();
            // Waits at most three minutes. Both the timeout and failure messages carry the
            // activity log for diagnosis.
            if (!run.Join(TimeSpan.FromMinutes(3)))
                throw new TimeoutException(methodName + " did not end\n" + Executive.ActivityText);
            if (failure != null)
                throw new Exception(methodName + " failed in the executive's call\n" + Executive.ActivityText, failure);
            return returnValue;
        }

        public void Dispose()
        {
            // The analyser is closed before the executive's host and data folder go.
            Dut.Dispose();
            Executive.Dispose();
        }
    }
}
