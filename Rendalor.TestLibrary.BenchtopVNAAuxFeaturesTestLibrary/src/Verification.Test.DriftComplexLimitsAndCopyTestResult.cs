/*
 * Runs two multi-step analyzer test procedures whose steps pass data to each other through the
 * shared args list. In the drift procedure, the iterate step takes an analyzer object, a list of
 * measured traces, a point count and a frequency ceiling from args. It checks one trace point by
 * point against database limits, then plots it, saves it and records its worst-case value as the
 * result, and the terminate step turns IF calibration back on and releases the analyzer. The copy
 * procedure's initialize step appends two port serial numbers and the current product ID to args,
 * its iterate step copies the matching latest result of a port component onto the current product,
 * and its terminate step only moves the progress bar. Each _Initialize, _Iterate and _Terminate
 * method maps a thread abort to the user-cancel code and any other caught exception to the
 * measurement-error code, returning it as an int.
 */
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;

using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using Microsoft.VisualBasic;
using ProductStatus = Rendalor.DatabaseLibrary.Adapter.ProductStatus;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    

    partial class Verification : Common
    {
        #region BenchtopVNAAuxFeatures_DriftComplexLimits

        /// <summary>
        /// Expects args[0] to be the analyzer, args[1] the traces, args[2] the points per trace and
        /// args[3] the frequency ceiling in MHz; these casts run before the try block, so a missing
        /// or mistyped entry leaves as an exception rather than a return code.
        /// </summary>
        public int DriftComplexLimits_Iterate(int iteration, ref List<object> args)
        {
            // Starts at the cancel code; each path through the try block or a catch block sets it
            // before the return.
            ReturnCode returnCode = ReturnCode.OperationCancelledByUser;
            Rendalor_MS46000x VNAObj = (Rendalor_MS46000x)args[0];

            List<double[]> xdata = (List<double[]>)args[1];
            int numOfPoints = (int)args[2];
            decimal maxTestFrequency = (decimal)args[3];

            try
            {
                ProgressBar = 5;

                //Get test specs
                DataRow row = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,"
                    + "TestDescription,MeasurementDescription,Stimulas,sParameter");
                // A missing spec row becomes an exception so the general catch below reports it
                // and returns the measurement-error code.
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string strSparam = row["SParameter"].ToString();
                string strTestDescription = row["TestDescription"].ToString();
                string strMeasureDescription = row["MeasurementDescription"].ToString();

                //get test points from database
                DataTable dtTestPoints = new DataTable();
                // Phase in degrees is the default; a Measurement text containing MAG in any case
                // switches to magnitude in dB, which changes only the labels in messages and the
                // saved file.
                string valueType = "Phase";
                string units = "(deg)";

                if (row["Measurement"].ToString().ToUpper().Contains("MAG"))
                {
                    valueType = "Mag";
                    units = "(dB)";
                }

                // The error is reported here and the thrown message is reported again by the
                // general catch.
                if (!adapter.GetTestPoints(ref dtTestPoints, testID))
                {
                    ReportError("Failed to connect to Database and retrieve datapoint table.");
                    throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
                }
                //if there are no test points then return error
                if (dtTestPoints.Rows.Count == 0)
                {
                    ReportError("Test points not available for Test. Please check testpoints "
                        + "table in Database or contact Test Engineer for further assistance.");
                    throw new NullReferenceException("No tests points available for test in database.");
                }

                //Now get the alue from the x column of the data array that corresponds with this test
                string[] strStim = Strings.Split(row["Stimulas"].ToString(), ",");
                // The tenth comma-separated Stimulas field is a 1-based trace number; for example
                // 3 selects xdata[2]. Fewer than ten fields or a non-numeric field throws and ends
                // in the measurement-error path.
                int nTrace = System.Convert.ToInt32(strStim[9].Trim());

                double[] DataValues = new double[numOfPoints];
                // DataValues now refers to the selected trace array itself, so the rounding in the
                // loop writes back into that element of xdata.
                DataValues = xdata[nTrace - 1]; //note zero based index

                List<double> Frequencies = new List<double>();
                List<double> Upper = new List<double>();
                List<double> Lower = new List<double>();

                ReturnCode rc = ReturnCode.OperationSuccess;
                ReturnCode rcTest = ReturnCode.OperationSuccess;
                // dataIdx counts only points kept under the frequency ceiling, so it indexes
                // Frequencies, Upper, Lower and the trace in step.
                int NumPointsFail = 0;
                int dataIdx = 0;
                // The worst case starts at zero, so a point replaces it only with a strictly
                // larger absolute value; if every value is zero, its frequency and limits stay at
                // zero.
                double maxXvalue = 0;
                double maxXfreq = 0;
                double maxXlower = 0;
                double maxXupper = 0;
                double maxX = double.MinValue;
                double actualFreq = double.MinValue;

                // Test points are paired with trace values by position: the n-th point kept under
                // the ceiling uses element n of the trace, whatever its row position in the table.
                foreach (DataRow point in dtTestPoints.Rows)
                {
                    decimal TestPointFreq = 0;
                    decimal Result = GetFrequencyInHertz(ref TestPointFreq, point, "Parameter1");

                    // Result is in Hz and the ceiling in MHz; with a ceiling of 6000, a 6e9 Hz
                    // point is kept and a 7e9 Hz point is skipped without using a trace slot.
                    if (Result <= maxTestFrequency * 1000000)
                    {
                        Frequencies.Add(Convert.ToDouble(Result / 1000000));
                    }
                    else
                    {
                        continue;
                    }
                    // Six decimals in MHz keep 1 Hz resolution: 1234567891.4 Hz gives
                    // 1234.5678914, stored as 1234.567891. The trace value is cut to four decimals
                    // the same way, -0.123456 becoming -0.1235, and this rounded value is what is
                    // judged and reported.
                    Frequencies[dataIdx] = Math.Round(Frequencies[dataIdx], 6); //PPM truncation limits
                    actualFreq = Frequencies[dataIdx];
                    DataValues[dataIdx] = Math.Round(DataValues[dataIdx], 4); //PPM truncation limits
                    maxX = DataValues[dataIdx];

                    // The point's limits are appended at the same index as its frequency, so
                    // Upper[dataIdx] and Lower[dataIdx] belong to this point.
                    Upper.Add(Convert.ToDouble(point["TestPointTestSpecUpperLimit"]));
                    Lower.Add(Convert.ToDouble(point["TestPointTestSpecLowerLimit"]));

                    //Evaluate the test result against the specification
                    rc = EvaluateTestPointResult(DataValues[dataIdx], (long)(int)point["TestPointID"]);

                    //If the test result and specification calculation limits were 
                    //evaluated as failed then 
                    if (rc == ReturnCode.OperationFailure)
                    {
                        NumPointsFail++;
                    }

                    // Comparing absolute values lets a negative deviation be the worst case: for
                    // 0.2, -0.5 and 0.5 the -0.5 is kept, since the later 0.5 is not strictly
                    // larger, together with that point's frequency and limits.
                    if (Math.Abs(DataValues[dataIdx]) > Math.Abs(maxXvalue))
                    {
                        maxXvalue = maxX;
                        maxXfreq = actualFreq;
                        maxXlower = Lower[dataIdx];
                        maxXupper = Upper[dataIdx];

                    }

                    //Report the test point result
                    if (rc == ReturnCode.OperationFailure & maxX >= Upper[dataIdx])
                    {
                        // A message is written only for a failing point whose value is at or
                        // beyond a limit; a failure evaluated for a value inside both limits gives
                        // no message but still counts in NumPointsFail.
                        ReportError(actualFreq + " MHz data point is out of tolerance on upper limit, upper test limit is: " +
                            Upper[dataIdx] + " " + units + ", test result is: " + maxX + " " + units);
                    }

                    if (rc == ReturnCode.OperationFailure & maxX <= Lower[dataIdx])
                    {
                        ReportError(actualFreq + " MHz data point is out of tolerance on lower limit, lower test limit is: " +
                             Lower[dataIdx] + " " + units + ", test result is: " + maxX + " " + units);
                    }

                    dataIdx++;
                    // Stops once numOfPoints values have been used, so dataIdx never exceeds
                    // numOfPoints - 1; with 201 points, any kept test points after the 201st are
                    // not evaluated.
                    if (dataIdx > numOfPoints - 1)
                    {
                        break;
                    }

                }
                //Plot graph
                ReportData(strTestDescription + " (" + strMeasureDescription + ")", Frequencies.ToArray(), DataValues, Upper.ToArray(), Lower.ToArray(), "", "");

                //Save trace data to file
                ReportActivity("Storing " + strSparam + " Trace data to measurement file...");
                // The file gets the kept frequencies with the trace values and both limit columns,
                // labelled with the value type and units chosen above.
                SaveTraceToText(
                    measurementFileName,
                    "Frequency (MHz)", Frequencies.ToArray(), valueType + units, DataValues,
                    "Upper Limit", Upper.ToArray(), "Lower Limit", Lower.ToArray());


                //Evaluate the overall test
                if (NumPointsFail < 1)
                {
                    // The measurement passes only when no point failed; a single failing point
                    // fails it.
                    rcTest = ReturnCode.OperationSuccess;
                }
                else
                {
                    rcTest = ReturnCode.OperationFailure;
                }
                ReportActivity("-------------");
                ReportActivity("Result for measurement " + strSparam + " " + valueType);
                // The summary shows the worst-case point and that point's own limits, not the
                // tightest limits of the sweep.
                ReportActivity("Worst case result = " + maxXvalue + " " + units + ", at " + maxXfreq + " MHz" + ", Limit Lower = " + maxXlower + " " + units + ", Limit Upper = " + maxXupper + " " + units);

                if (NumPointsFail > 0)
                {
                    ReportActivity("Total number of frequency points which are out of tolerance = " + NumPointsFail);

                }
                ReportActivity("-------------");

                //Update the database
                ProgressBar = 95;
                DataTable specificationsTable = null;
                // The worst case goes in both as numbers and as text with units, for example -0.5
                // with "-0.5 (deg)" and 1234.5 with "1234.5 MHz".
                SaveResultsIntoDatabase(
                    Convert.ToBoolean(rcTest), maxXvalue, maxXvalue + " " + units, maxXfreq, maxXfreq + " MHz",
                    measurementFileName, ref specificationsTable, false);

                //return the pass fail code for the entire test
                returnCode = rcTest;
                

            }
            catch (System.Threading.ThreadAbortException)
            {
                //Test was cancelled by the operator
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNAObj);
                // The analyzer is released here and in the error path rather than in finally, so a
                // successful run leaves the session open for the terminate step, which releases it
                // itself.
                returnCode = ReturnCode.OperationCancelledByUser;

            }
            catch (System.Exception ex)
            {
                //An unknown error has occurred, Report the error and return
                //with failure condition
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNAObj);
                // The messages of the exceptions thrown above, such as a missing spec row or
                // missing test points, reach the operator here.
                ReportError(ex.Message);
                returnCode = ReturnCode.SystemOrMeasurementErrorOccurred;



            }
            finally
            {
                //Update the progress bar
                this.ProgressBar = 100;

            }
            return (int)returnCode;
        }

        /// <summary>
        /// Runs after the iterations: it turns the analyzer's IF calibration back on, and its
        /// finally block returns the analyzer to continuous sweep and closes the session even if
        /// that call fails.
        /// </summary>
        public int DriftComplexLimits_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.OperationCancelledByUser;

            //load the VNA Object
            Rendalor_MS46000x VNAObject = (Rendalor_MS46000x)args[0];

            try
            {
                ReportActivity("Setting IF calibration state to ON...");
                VNAObject.SetIfCalState(Rendalor_MS46000x.State.ON);
                ProgressBar = 98;
                returnCode = ReturnCode.OperationSuccess;
            }
            catch (System.Threading.ThreadAbortException)
            {
                //Test was cancelled by the operator
                returnCode = ReturnCode.OperationCancelledByUser;

            }
            catch (System.Exception ex)
            {
                //An unknown error has occurred, Report the error and return
                //with failure condition
                ReportError(ex.Message);
                returnCode = ReturnCode.SystemOrMeasurementErrorOccurred;
            }
            finally
            {
                //Make sure the VNA is returned to continuous sweep
                //regardless if the test passed or failed
                ReturnVNAToContinuousSweepCloseDUTSession(ref VNAObject);

                //Update the progress bar
                this.ProgressBar = 0;
            }

            return (int)returnCode;
        }
        #endregion
        #region BenchtopVNAAuxFeatures_CopyArmadaTestResult
        /// <summary>
        /// Copy test result, that is required to run a test, from one module to another.<br/>
        /// Example: copy port 1 RL measurement as source test.  
        /// </summary>
        /// <returns> Integer containing the return code.</returns>      
        public int CopyArmadaTestResult()
        {
            // MethodBase.GetCurrentMethod().Name yields "CopyArmadaTestResult", the prefix shared
            // by the _Initialize, _Iterate and _Terminate methods below.
            object testObject = this;
            return MultipleMeasurements(ref testObject, MethodBase.GetCurrentMethod().Name);
        }

        /// <summary>
        /// Appends to args in a fixed order (port 1 serial, port 2 serial, product ID), and the
        /// iterate step reads them as args[0], args[1] and args[2], so args must arrive empty.
        /// </summary>
        public int CopyArmadaTestResult_Initialize(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.OperationCancelledByUser;

            // Stays null unless the serials are read from the analyzer.
            Rendalor_MS46131A VNAObj = null;

            try
            {
                ProgressBar = 1;

                long productId = -1;

                // The current product is found by the device's serial number, model number and
                // product status; a failed query throws.
                if (!adapter.GetProductID(ref productId, devInfo.SerialNumber, devInfo.ModelNumber, productStatus))
                {
                    throw new Exception("Failed to get productID from database.");
                }

                bool switchOff = true;

                DataRow row = GetSpecsRow("Test,Measurement,TestDescription,MeasurementDescription,Stimulas");
                string[] strStimulus = Strings.Split(row["Stimulas"].ToString(), ",");
                // A sixth Stimulas field equal to "dut", trimmed and in any case, makes the
                // serials come from the analyzer; with five or fewer fields or any other value
                // they come from the database component records, and the length check keeps index
                // 5 from being read out of range.
                if (strStimulus.Length > 5 && strStimulus[5].ToString().Trim().ToLower().Equals("dut"))
                {
                    switchOff = false;
                }

                string strPort1Sn = string.Empty;
                string strPort2Sn = string.Empty;

                //get serial number for port 1 and port 2
                if (switchOff)
                {
                    DataTable dt = new DataTable();
                    adapter.GetReportedComponentsForProduct(productId, ref dt, stationType);
                    // A component counts for a port when its lower-cased description contains
                    // "port1" or "port 1"; if several rows match, the last one's serial is kept,
                    // and with no match the serial stays empty.
                    foreach (DataRow compRow in dt.Rows)
                    {
                        string compType = compRow["ComponentDescription"].ToString().ToLower();

                        if (compType.Contains("port1") || compType.Contains("port 1"))
                        {
                            strPort1Sn = compRow["ComponentSN"].ToString();
                        }

                        if (compType.Contains("port2") || compType.Contains("port 2"))
                        {
                            strPort2Sn = compRow["ComponentSN"].ToString();
                        }
                    }
                }
                //get serial number for port 1 and port 2 from dut
                else
                {
                    //Create a VNA object
                    VNAObj = new Rendalor_MS46131A(
                        (Rendalor_MS46000x.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

                    //Open a DUT session
                    ReportActivity("Opening DUT session...");
                    ((VectorNetworkAnalyzer_Base)VNAObj).OpenSession(10000, false, true, true);

                    ProgressBar += 20;

                    // Each port's serial is asked for by port number from the open session.
                    strPort1Sn = VNAObj.GetExtSNforPortNumber(1);
                    strPort2Sn = VNAObj.GetExtSNforPortNumber(2);
                }
                ProgressBar += 60;

                //save port1 and port2 serial numbers in the list
                args.Add(strPort1Sn);
                args.Add(strPort2Sn);
                args.Add(productId);

                returnCode = ReturnCode.OperationSuccess;

            }
            catch (System.Threading.ThreadAbortException)
            {
                //Test was cancelled by the operator
                returnCode = ReturnCode.OperationCancelledByUser;

            }
            catch (System.Exception ex)
            {
                //An unknown error has occurred, Report the error and return
                //with failure condition
                ReportError(ex.Message);
                returnCode = ReturnCode.SystemOrMeasurementErrorOccurred;
            }
            finally
            {
                //Make sure the VNA is returned to continuous sweep
                //regardless if the test passed or failed               
                Rendalor_MS46000x vnaBase = VNAObj;
                // The analyzer is copied into a base-typed local because a ref argument must have
                // exactly the parameter's type; on the database path this local is null.
                ReturnVNAToContinuousSweepCloseDUTSession(ref vnaBase);

                //Update the progress bar
                this.ProgressBar = 0;
            }

            return (int)returnCode;
        }
        /// <summary>
        /// Finds the port component that this test's Stimulas names, takes its latest matching
        /// result and copies it onto the current product.
        /// </summary>
        public int CopyArmadaTestResult_Iterate(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.OperationCancelledByUser;
          
            try
            {
                ProgressBar = 1;

                // args[2] is the product ID appended by the initialize step and is the copy
                // destination.
                long productId_Port12 = (long)args[2];

                //Get test specs
                DataRow row = GetSpecsRow("Test,Measurement,TestDescription,MeasurementDescription,Stimulas,Specifications.SpecsID,SalesSpecUpperLimit,SalesSpecLowerLimit,Tests.ResultTypeID");
                if (row == null)
                {
                    throw new NullReferenceException("Failed to get test specifications from Database");
                }

                string strTestDescription = row["TestDescription"].ToString();
                string strMeasureDescription = row["MeasurementDescription"].ToString();

                string[] strStimulus = Strings.Split(row["Stimulas"].ToString(), ",");
                // Stimulas is read as port, function and group: "2,FN-A,G1" gives port 2, function
                // FN-A and group G1, with test and measurement from the spec row, while five or
                // more fields take test and measurement from fields 3 and 4.
                int portNum = System.Convert.ToInt32(strStimulus[0].Trim());
                string destRLFunction = strStimulus[1].Trim();
                string destGroup = strStimulus[2].Trim();
                string destTest = row["Test"].ToString();
                string destMeasurement = row["Measurement"].ToString();

                if (strStimulus.Length > 4)
                {
                    destTest = strStimulus[3].Trim();
                    destMeasurement = strStimulus[4].Trim();
                }

                string portSN = string.Empty; //serial number

                // Ports 1 and 2 pick the serials stored at args[0] and args[1]; any other number
                // throws and ends as a measurement error.
                if (portNum == 1)
                {
                    portSN = (string)args[0];
                }
                else if (portNum == 2)
                {
                    portSN = (string)args[1];
                }
                else
                {
                    throw new NullReferenceException("Unknown port is specified in database");
                }
                ReportActivity("Getting test result for port " + portNum.ToString() + " " + destRLFunction + " SN " + portSN);
                ProductStatus sourcePS = productStatus;
                //For duts the product status is retest we need to update that to completed otherwise retest will fail
                if (sourcePS == ProductStatus.Retest)
                {
                    sourcePS = ProductStatus.Completed;
                }
                //Check to see if the port is in database.
                long productId_SourceTest = -1;
                // The source product is looked up by port serial with the function text as the
                // model key; a failed query throws, and an ID of 0 is treated below as not found.
                if (!adapter.GetProductID(ref productId_SourceTest, portSN, destRLFunction, sourcePS))
                {
                    throw new Exception("Query to get port productID " + destRLFunction + " SN "
                    + portSN + " from database has failed.");
                }
                if (productId_SourceTest == 0 && IsDebugMode == true)
                {
                    DataTable rltable = new DataTable();
                    string[] portname = Strings.Split(destRLFunction, "-");
                    // The search filter is the text before the first hyphen followed by %; for
                    // "FN-A" it is "FN%", with the same serial and status.
                    adapter.FindProductBySerialNumber(ref rltable, portSN, portname[0] + "%", sourcePS);
                    if (rltable.Rows.Count > 0)
                    {
                        string message = "Following units are found in database:\n";
                        foreach (DataRow r in rltable.Rows)
                        {
                            message += r["ModelDescription"] + " SN " + r["SerialNumber"] + " " + r["ProductStatus"].ToString() + "\n";
                        }
                        string title = destRLFunction + " SN " + portSN + " was not found in database";
                        string defaultValue = rltable.Rows[0]["ModelDescription"].ToString();
                        // InputBox returns an empty string when the operator cancels or clears the
                        // box, which becomes an exception; otherwise the entered model text is
                        // used for a second lookup, whose boolean result is not used, leaving the
                        // ID check below to decide.
                        string response = Microsoft.VisualBasic.Interaction.InputBox(message, title, defaultValue);
                        if (response == "")
                        {
                            throw new Exception("User canceled the test.");
                        }
                        adapter.GetProductID(ref productId_SourceTest, portSN, response, sourcePS);

                    }
                }
                // A product still not found is only reported, not thrown; the latest-result lookup
                // then runs with that ID, and the one-row check below ends the step if nothing
                // matches.
                if (productId_SourceTest > 0)
                {
                    ReportActivity("Found " + destRLFunction + " SN " + portSN + " product " + productId_SourceTest);
                }
                else
                {
                    ReportError(destRLFunction + " SN " + portSN + " is not found in database.");

                }

                //Now get the traces associated with this product
                DataTable LatestResults = new DataTable();
                adapter.GetMeasurementResultLatestForProduct(ref LatestResults, productId_SourceTest, stationType, "Test, Measurement, GroupDescription, Measurements.*, SalesSpecUpperLimit,SalesSpecLowerLimit,Tests.ResultTypeID", 0);

                // Single quotes are doubled because DataTable.Select takes single-quoted string
                // literals; group, test and measurement must all match.
                DataRow[] latestRow = LatestResults.Select(
                    "GroupDescription='" + destGroup.Replace("'", "''") +
                    "' AND Test='" + destTest.Replace("'", "''") +
                    "' AND Measurement='" + destMeasurement.Replace("'", "''") + "'"
                );


                // Zero or several matching rows both fail, so an ambiguous source result is never
                // copied.
                if (latestRow.Length != 1)
                {
                    throw new Exception("Failed to find the latest result for the port.");
                }

                // In debug mode the destination spec is compared with the source result: a
                // different ResultTypeID, a sales limit present on one side only, or differing
                // limit values are reported but do not stop the copy.
                if (IsDebugMode == true)
                {
                    if ((int)row["ResultTypeID"] != (int)latestRow[0]["ResultTypeID"])
                    {
                        ReportError("ResultTypeID is source and destination test are different");
                    }
                    if ((row["SalesSpecUpperLimit"].Equals(DBNull.Value) && (!latestRow[0]["SalesSpecUpperLimit"].Equals(DBNull.Value))) ||
                        ((!row["SalesSpecUpperLimit"].Equals(DBNull.Value) && latestRow[0]["SalesSpecUpperLimit"].Equals(DBNull.Value))) ||
                        ((row["SalesSpecLowerLimit"].Equals(DBNull.Value) && (!latestRow[0]["SalesSpecLowerLimit"].Equals(DBNull.Value)))) ||
                        ((!row["SalesSpecLowerLimit"].Equals(DBNull.Value) && latestRow[0]["SalesSpecLowerLimit"].Equals(DBNull.Value))))
                    {
                        ReportError("Sales Specs may not be defined");
                    }
                    else
                    {
                        // Values are compared only when both sides' nullness agreed above, so a
                        // non-null destination limit here implies a non-null source limit.
                        if (!row["SalesSpecUpperLimit"].Equals(DBNull.Value) && (double)row["SalesSpecUpperLimit"] != (double)latestRow[0]["SalesSpecUpperLimit"])
                        {
                            ReportError("SalesSpecUpperLimit is source and destination test are different");
                        }
                        if (!row["SalesSpecLowerLimit"].Equals(DBNull.Value) && (double)row["SalesSpecLowerLimit"] != (double)latestRow[0]["SalesSpecLowerLimit"])
                        {
                            ReportError("SalesSpecLowerLimit is source and destination test are different");
                        }
                    }
                }

                // The copy takes the source product, the matched MeasurementID, the destination
                // product from args[2] and this test's SpecsID; the int columns are unboxed as int
                // before widening to long, since unboxing must name the stored type.
                ProgressBar += 30;

                //Now copy the result of that specified trace from the source product to this product
                adapter.CopyTestResultProductToProduct(productId_SourceTest, (long)(int)latestRow[0]["MeasurementID"], productId_Port12, (long)(int)row["SpecsID"]); 

                returnCode = ReturnCode.OperationSuccess;

            }
            catch (System.Threading.ThreadAbortException)
            {
                //Test was cancelled by the operator
                returnCode = ReturnCode.OperationCancelledByUser;

            }
            catch (System.Exception ex)
            {
                //An unknown error has occurred, Report the error and return
                //with failure condition
                ReportError(ex.Message);
                returnCode = ReturnCode.SystemOrMeasurementErrorOccurred;
            }
            finally
            {
                //Update the progress bar
                this.ProgressBar = 100;
            }

            return (int)returnCode;
        }

        /// <summary>
        /// Does no cleanup for the copy procedure and opens no instrument session; it sets progress
        /// and returns success unless that throws or the thread is aborted.
        /// </summary>
        public int CopyArmadaTestResult_Terminate(int iteration, ref List<object> args)
        {
            ReturnCode returnCode = ReturnCode.OperationSuccess;

            try
            {
                ProgressBar = 98;

                returnCode = ReturnCode.OperationSuccess;
            }
            catch (System.Threading.ThreadAbortException)
            {
                //Test was cancelled by the operator
                returnCode = ReturnCode.OperationCancelledByUser;

            }
            catch (System.Exception ex)
            {
                //An unknown error has occurred, Report the error and return
                //with failure condition
                ReportError(ex.Message);
                returnCode = ReturnCode.SystemOrMeasurementErrorOccurred;
            }
            finally
            {

                //Update the progress bar
                this.ProgressBar = 0;
            }

            return (int)returnCode;
        }
        #endregion
    }
}
