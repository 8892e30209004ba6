/*
 * Runs two multi-stage tests on a benchtop VNA: one captures a trace from the instrument and
 * stores it, and one computes EnR values for each point from results stored earlier in the
 * database. Each test has an entry method that passes its own name to MultipleMeasurements, plus
 * Initialize, Iterate and Terminate stages that share state only through the args list.
 * DeviceMeasurement_Initialize configures the instrument and adds the driver to args; Iterate and
 * Terminate cast args[0] back to it. CalculateEnR_Initialize adds the kit standard rows and an
 * asset string, which CalculateEnR_Iterate reads back as args[0] and args[1]. Every stage turns
 * exceptions into a ReturnCode instead of letting them escape.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.ComponentModel;
using System.Data;
using System.IO;
using Microsoft.VisualBasic;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
namespace Rendalor.TestLibrary.BenchtopVNACustomerVerificationTestLibrary
{
	/// <summary>
	/// The test stages use several members this class does not declare: devInfo, adapter, testID,
	/// locale, measurementFileName, stationType, productStatus and ProgressBar.
	/// </summary>
	internal class Verification : Common
	{
		/// <summary>
		/// Copies of the constructor arguments; the same values are also passed to the base
		/// constructor.
		/// </summary>
		private readonly long[] m_selectedTestID;
		private readonly Rendalor.DatabaseLibrary.Adapter m_databaseAdapter;
		private readonly string m_pipeName;
		
		public Verification(long[] selectedTestID, Rendalor.DatabaseLibrary.Adapter databaseAdapter, string pipeName) : base(selectedTestID, databaseAdapter, pipeName)
		{
			m_selectedTestID = selectedTestID;
			m_databaseAdapter = databaseAdapter;
			m_pipeName = pipeName;
			
			// Turns off the license requirement for this test library before any stage runs.
			SetIsLicenseRequired(false);
			
		}
		
		protected override void Dispose(bool isDisposing)
		{
			base.Dispose(isDisposing);
		}

		/// <summary>
		/// Passes this object and the stage prefix to MultipleMeasurements. The Iterate and
		/// Terminate stages rely on Initialize having put the driver at args[0].
		/// </summary>
		public int DeviceMeasurement()
		{
			object self = this;
			return MultipleMeasurements(ref self, "DeviceMeasurement");
		}
		
		/// <summary>
		/// Parses the Stimulas spec, opens and configures the DUT, recalls the calibration file,
		/// asks the operator to confirm two prompts and triggers two single sweeps. On success the
		/// open driver goes into args for the later stages; on any failure the instrument is
		/// switched off and closed here.
		/// </summary>
		public int DeviceMeasurement_Initialize(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;

			Rendalor_MS46000x dut = null;

			try
			{
				ProgressBar = 1;
				
				var testSpec = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (testSpec == null)
				{
					throw new System.NullReferenceException("Failed to get test specifications from Database");
				}
				// Stimulas is a comma list read by position: points, power (dBm), Y scale,
				// reference value, reference position, IF bandwidth, port pair, cal file name.
				// Index 8 (active trace) is read only by Iterate. For example
				// "201,-10,5,0,5,1000,12,x.cal,1" gives 201 points and ports "12". A shorter list
				// throws IndexOutOfRangeException, which is reported as MeasurementSoftwareError.
				string[] uncertSplit = Strings.Split(testSpec["Stimulas"].ToString(), ",");
				int expectedDataPoints = Convert.ToInt32(uncertSplit[0].Trim());
				float testPowerDbm = Convert.ToSingle(uncertSplit[1].Trim());
				float yScale = Convert.ToSingle(uncertSplit[2].Trim());
				float refValue = Convert.ToSingle(uncertSplit[3].Trim());
				int refPos = Convert.ToInt32(uncertSplit[4].Trim());
				long ifBandwidth = Convert.ToInt64(uncertSplit[5].Trim());
				string enrParameters = Convert.ToString(uncertSplit[6].Trim());
				string kitDataFileName = Convert.ToString(uncertSplit[7].Trim());
				
				// For this one model number the IF bandwidth from the spec is replaced by 30 Hz.
				if (devInfo.ModelNumber.Equals("ME7868A"))
				{
					ifBandwidth = 30;
				}
				
				ProgressBar += 3;
				
				decimal startFreq = 0;
				decimal start = GetFrequencyInHertz(ref startFreq, testSpec, "StartFreq");
				decimal stopFreq = 0;
				decimal stop = GetFrequencyInHertz(ref stopFreq, testSpec, "StopFreq");

				string[] sParameters;
				// Any port pair other than "12" selects the S43/S34/S33/S44 set. The array order
				// decides which trace (1 to 4) gets each parameter.
				if (enrParameters == "12") //transmission short line
				{
					sParameters = new string[] { "S21", "S12", "S11", "S22" };
				}
				else //Isolation DUT
				{
					sParameters = new string[] { "S43", "S34", "S33", "S44" };
				}
				
				// Splits the two-character port pair into forward and reverse port numbers, e.g.
				// "12" gives "1" and "2". Both are later passed to SetDUTPower; a pair shorter
				// than two characters throws here.
				string instrumentParameters = enrParameters.Substring(0, 1);
				string reversedInstrumentParameters = enrParameters.Substring(1, 1);

				// The driver is created inside the try so the catch blocks can close it if any
				// later setup step fails.
				dut = new Rendalor_MS46000x((Rendalor.Instrument.InstrumentObject.HWInterfaceType)devInfo.InterfaceType, devInfo.InterfaceAddress);

				ReportActivity("Opening DUT session...");
				dut.OpenSession(100000, false, true, true);
				
				ProgressBar += 3;
				
				ReportActivity("Turning RF cal sate to OFF...");
				// Correction is turned off before the calibration file is recalled. The state read
				// back afterwards then shows whether the recall actually turned correction on.
				dut.SetCorrectionsCalibrationState(1, Rendalor.Instrument.InstrumentObject.State.OFF);
				
				ReportActivity("Recalling Calibration data file on internal disk. Location and file name = " + kitDataFileName);
				dut.RecallCalibrationFile(kitDataFileName);
				
				ReportActivity("Checking Calibration Status...");
				Rendalor.Instrument.InstrumentObject.State CalStatus = dut.GetCorrectionsCalibrationState(1);
				// An OFF state after the recall means the unit has no usable calibration. The
				// operator is told, and the stage ends as MeasurementSoftwareError.
				if (CalStatus == Rendalor.Instrument.InstrumentObject.State.OFF)
				{
					ShowExecMessage("Dut Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit", MsgBoxStyle.OkOnly, 0);
					throw new OperationCanceledException("Dut Reported calibration state as OFF. Please make sure the Transmission Calibration has been run on this unit");
				}
				
				ProgressBar += 5;

				ReportActivity("Set Active Channel to 1...");
				dut.SetActiveChannel(1);
				
				ReportActivity("Setting DUT Trace count to 4...");
				dut.SetTraceCount(1, 4);
				
				ReportActivity("Setting DUT Trace Display format to 2 rows and 2 columns...");
				dut.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R2C2);

				// A segmented sweep (FSEGM) uses the per-segment averaging and IF bandwidth calls
				// below instead of the channel-wide ones.
				bool isMultiSegment = false;
				ReportActivity("Checking Dut Sweep Type...");
				if (dut.GetSweepType(1) == Rendalor_MS46000x.SweepType.FSEGM)
				{
					isMultiSegment = true;
				}

				ReportActivity("Setting Start frequency to " + startFreq + " " + testSpec["StartFreqUnits"].ToString() + " and Stop Frequency to " + stopFreq + " " + testSpec["StopFreqUnits"].ToString() + "...");
				// Checks that the sweep point count the instrument reports after setting the range
				// matches the spec's expected count. A mismatch aborts the stage, because Iterate
				// sizes its arrays from that same expected count.
				if (!SetShocklineStartStopFrequencies(dut, 1, start, stop))
				{
					throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
				}

				long sweepPoints = dut.GetSweepPoint(1);
				if (sweepPoints != expectedDataPoints)
				{
					throw new OperationCanceledException("The number Sweep points detected '" + sweepPoints + "' does not match the number of expected sweep points of " + expectedDataPoints);
				}
				
				ProgressBar += 10;
				
				ReportActivity("Setting DUT Trace Smoothing to OFF...");
				dut.SetSmoothingState(1, Rendalor.Instrument.InstrumentObject.State.OFF);
				
				ReportActivity("Setting DUT Trace averaging to OFF...");
				// In segmented mode averaging is switched off by setting the count to 1.
				if (isMultiSegment)
				{
					dut.SetAverageCountFSEGM(1, 1);
				}
				else
				{
					dut.SetAverageState(1, Rendalor.Instrument.InstrumentObject.State.OFF);
				}
				
				ReportActivity("Setting DUT IF Bandwidth to " + ifBandwidth.ToString(locale) + " Hz...");
				if(isMultiSegment)
				{
					dut.SetIFBW(1, 1, ifBandwidth);
				}
				else
				{
					dut.SetIFBW(1, ifBandwidth);
				} 

				// Power is set on both ports of the pair, so the forward and reverse measurements
				// use the same test power.
				SetDUTPower(dut, 1, Convert.ToInt32(instrumentParameters), testPowerDbm, isMultiSegment);
				SetDUTPower(dut, 1, Convert.ToInt32(reversedInstrumentParameters), testPowerDbm, isMultiSegment);
				
				ProgressBar += 10;
				
				// Traces are numbered from 1, so trace i uses sParameters[i - 1]. Enum.Parse needs
				// each name to be a member of MeasurementParameter.
				for (int i = 1; i < (sParameters.Length + 1); i++)
				{	
					ReportActivity("Setting Trace " + i + " to Linear Magnitude and Phase measurement mode...");
					dut.SetTraceFormat(1, i, Rendalor_MS46000x.DisplayType.MagPhaseLin);
					
					ReportActivity("Setting Trace " + i + " S Parameter type to " + sParameters[i - 1] + "...");
					dut.SetMeasurementParameter(1, i, ((Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), sParameters[i - 1])));
	
					// Only the transmission traces use the spec's scale and reference settings.
					// The reflection traces get fixed values of 0.1 per division, level 0 and
					// position 0.
					if ((sParameters[i - 1] == "S21") || (sParameters[i - 1] == "S12") || (sParameters[i - 1] == "S43") || (sParameters[i - 1] == "S34"))
					{
						ReportActivity("Setting DUT Y Scale to " + yScale.ToString(locale) + " mU...");
						dut.SetTracePerDivScale(1, i, yScale);
						
						ReportActivity("Setting DUT Reference Level to " + refValue.ToString(locale) + " mU...");
						dut.SetTraceReferenceLevel(1, i, refValue);
						
						ReportActivity("Setting DUT Reference Position to " + refPos.ToString(locale) + " mU...");
						dut.SetTraceReferencePosition(1, i, refPos);
					}
					else
					{
						ReportActivity("Setting DUT Y Scale to 0.1 mU...");
						dut.SetTracePerDivScale(1, i, 0.1f);
						
						ReportActivity("Setting DUT Reference Level to 0 mU...");
						dut.SetTraceReferenceLevel(1, i, 0f);
						
						ReportActivity("Setting DUT Reference Position to 0 mU...");
						dut.SetTraceReferencePosition(1, i, 0);
					}
				}
				
				ProgressBar += 10;
				
				// Cancel on either operator prompt aborts setup before any sweep is triggered.
				if (ShowTestPrompt(1, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
				{
					throw new OperationCanceledException("Failed to get Test prompt from Database");
				}
				
				if (ShowTestPrompt(2, MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
				{
					throw new OperationCanceledException("Failed to get Test prompt from Database");
				}
				
				ProgressBar += 10;
				
				// Hold mode SINGLE stops free-running sweeps, so each TriggerSweep starts one
				// sweep. Two are triggered, each followed by a 500 ms wait, before the trace data
				// is read.
				ReportActivity("Setting DUT to Single SWeep mode...");
				dut.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.SINGLE);
				
				ReportActivity("Triggering Sweep..");
				dut.TriggerSweep();
				Thread.Sleep(500);
				
				ReportActivity("Triggering Sweep..");
				dut.TriggerSweep();
				Thread.Sleep(500);
				
				// The open driver is handed on through args; Iterate and Terminate read it back
				// from index 0.
				args.Add(dut);
				
				RetVal = GenericTestClass.ReturnCode.TestPass;
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				TurnOffVnaAndClose(ref dut);
				
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				TurnOffVnaAndClose(ref dut);
				
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				ProgressBar = 0;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// Reads one trace (magnitude or phase), pairs it with frequencies from the test-point
		/// table, saves and reports it, and records the largest absolute value. It expects the
		/// driver at args[0], so it must run after a successful Initialize.
		/// </summary>
		public int DeviceMeasurement_Iterate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			
			Rendalor_MS46000x dut = (Rendalor_MS46000x)args[0];
			
			try
			{
				ProgressBar = 5;
				
				var testSpec = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas");
				if (testSpec == null)
				{
					throw new System.NullReferenceException("Failed to get test specifications from Database");
				}
				string[] uncertSplit = Strings.Split(testSpec["Stimulas"].ToString(), ",");
				int expectedDataPoints = Convert.ToInt32(uncertSplit[0].Trim());
				// Index 8 of Stimulas picks the instrument trace to read, which is one of the four
				// traces set up in Initialize.
				int dutActiveTrace = Convert.ToInt32(uncertSplit[8].Trim());
				
				ProgressBar += 3;
				
				// Get the test, measurement, and measurement parameters
				string testDescription = testSpec["TestDescription"].ToString();
				string measurementDescription = testSpec["MeasurementDescription"].ToString();
				string measurementParameter = "Phase";
				string dataUnit = "(deg)";
				// A Measurement value containing "MAG" in any case selects magnitude in mU;
				// anything else selects phase in degrees.
				if (testSpec["Measurement"].ToString().ToUpper().Contains("MAG"))
				{
					measurementParameter = "Mag";
					dataUnit = "(mU)";
				}
				
				// Get the test stop frequency
				decimal startFreq = 0;
				// Despite its name, startFreqHz holds the spec's StopFreq in Hz. It is the upper
				// bound used to filter the test points below.
				decimal startFreqHz = GetFrequencyInHertz(ref startFreq, testSpec, "StopFreq");
				
				DataTable tmpTable = new DataTable();
				if (!adapter.GetTestPoints(ref tmpTable, testID))
				{
					ReportError("Failed to connect to Database and retrieve datapoint table.");
					throw new System.NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
				}

				if (tmpTable.Rows.Count == 0)
				{
					ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
					throw new System.NullReferenceException("No tests points available for test in database.");
				}

				// Create list of test points
				List<double> dataPoints = new List<double>();
				// Keeps only test points at or below the stop frequency and converts them to MHz.
				// For example 1.5e9 Hz becomes 1500. The kept count must equal the expected count
				// so that xAxis lines up with the trace data.
				foreach (DataRow testPoint in tmpTable.Rows)
				{
					decimal freqVal = 0;
					decimal freqValHz = GetFrequencyInHertz(ref freqVal, testPoint, "Parameter1");

					if (freqValHz <= startFreqHz)
					{
						dataPoints.Add(Convert.ToDouble(Convert.ToDouble(freqValHz / new decimal(1000000))));
					}
				}

				// Check to make sure expected total data points match total test points
				if (expectedDataPoints != dataPoints.Count)
				{
					throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine + "expected number of Points = " + expectedDataPoints + " : DataTable Points = " + dataPoints.Count);
				}

				// 1st column is the data point (in MHz) as defined in the test table in Database
				double[] xAxis = dataPoints.ToArray();
				
				ProgressBar += 10;
				
				ReportActivity("Setting Active trace to " + dutActiveTrace + "...");
				dut.SetActiveTrace(1, dutActiveTrace);
				
				ProgressBar += 5;
				
				// Get trace measurements
				double maxTraceData = 0;
				double maxTraceFreq = 0;

				// The output array has exactly expectedDataPoints entries. Array.Copy throws if
				// the instrument returns more values than that, and any values not filled stay 0.
				double[] dutSweepMag = new double[expectedDataPoints];
				double[] dutSweepPhase = null;
				
				ReportActivity("Retrieving trace data ...");
				string strTraceData = "";
				// One call returns the magnitude array and fills dutSweepPhase through the ref
				// argument. The Mag/Phase choice below then copies one of them into dutSweepMag.
				double[] magArr = dut.GetTraceDataPairDualDisplayType(1, expectedDataPoints, ref strTraceData, ref dutSweepPhase);
				ProgressBar += 10;
				
				if (measurementParameter.ToUpper(locale) == "MAG")
				{
					Array.Copy(magArr, dutSweepMag, magArr.Length);
				}
				else
				{
					Array.Copy(dutSweepPhase, dutSweepMag, dutSweepPhase.Length);
				}

				// Finds the value with the largest magnitude but keeps its sign, e.g. -3 wins over
				// 2 and is stored as -3. Ties keep the first point. If every value is 0,
				// maxTraceFreq stays 0. The loop assumes xAxis is at least as long as dutSweepMag.
				for (int c = 0; c < dutSweepMag.Length; c++)
				{
					if (Math.Abs(dutSweepMag[c]) > Math.Abs(maxTraceData))
					{
						maxTraceData = dutSweepMag[c];
						maxTraceFreq = xAxis[c];
					}
				}

				ProgressBar += 10;
				
				//save data to text
				ReportActivity("Storing Trace data to measurement file...");
				// Columns are frequency (MHz) and the selected value; no limit arrays are given.
				SaveTraceToText(measurementFileName, "Frequency (MHz)", xAxis, measurementParameter + " " + dataUnit, dutSweepMag, "Upper Limit", null, "Lower Limit", null);
				ReportData(testDescription + " (" + measurementDescription + ")", xAxis, dutSweepMag, null, null, "", "");
				
				Thread.Sleep(2000);
				
				// Determine return status
				RetVal = GenericTestClass.ReturnCode.TestPass;
				
				ProgressBar = 95;
				
				DataTable dbResults = null;
				// Saves the signed maximum, its text with units and its frequency. The measurement
				// file name is stored too, and CalculateEnR later reads this result back from the
				// database.
				SaveResultsIntoDatabase(Convert.ToBoolean(RetVal), maxTraceData, maxTraceData + " " + dataUnit, maxTraceFreq, "Test Frequency (MHz)", measurementFileName, ref dbResults);				
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				ProgressBar = 100;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// Returns the instrument to continuous sweep with RF off, then always closes the session
		/// in the finally block, even if the RF commands throw.
		/// </summary>
		public int DeviceMeasurement_Terminate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;

			// The cast throws if Initialize did not add a driver. Because that happens before the
			// try, the exception is not turned into a return code here.
			Rendalor_MS46000x dut = (Rendalor_MS46000x)args[0];

			try
			{
				ProgressBar = 98;

				// Turn off RF Output
				ReportActivity("Turning Off RF Output...");
				dut.SetHoldFunction(1, Rendalor_MS46000x.HoldMode.Continuous);
				dut.SetHoldModeRfState(Rendalor.Instrument.InstrumentObject.State.OFF);
				
				RetVal = GenericTestClass.ReturnCode.TestPass;
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				TurnOffVnaAndClose(ref dut);

				ProgressBar = 0;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// Same entry pattern as DeviceMeasurement, with Initialize, Iterate and Terminate stages
		/// named with the CalculateEnR prefix.
		/// </summary>
		public int CalculateEnR()
		{
			object self = this;
			return MultipleMeasurements(ref self, "CalculateEnR");
		}
		
		/// <summary>
		/// Loads the latest kit standard data for this unit from the database, keeps the rows
		/// inside the spec's frequency range and checks the row count. It passes the rows and the
		/// latest asset string to Iterate through args.
		/// </summary>
		public int CalculateEnR_Initialize(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			
			try
			{
				ProgressBar = 1;
				
				var testSpec = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (testSpec == null)
				{
					throw new System.NullReferenceException("Failed to get test specifications from Database");
				}
				// Here Stimulas index 0 is the point count and indexes 2 to 6 name the
				// verification result and the kit data lookup keys. Index 1 is not read by this
				// stage.
				string[] uncertSplit = Strings.Split(testSpec["Stimulas"].ToString(), ",");
				int expectedDataPoints = Convert.ToInt32(uncertSplit[0].Trim());
				string MeasurementName = Convert.ToString(uncertSplit[2].Trim());
				string MeasurementDescription = Convert.ToString(uncertSplit[3].Trim());
				string kitDataParameters = Convert.ToString(uncertSplit[4].Trim());
				string kitDataUnits = Convert.ToString(uncertSplit[5].Trim());
				string kitDataMeasName = Convert.ToString(uncertSplit[6].Trim());
				string kitDataGroupDescription = testSpec["GroupDescription"].ToString();
				
				decimal startFreq = 0;
				decimal startFreqHz = GetFrequencyInHertz(ref startFreq, testSpec, "StartFreq");
								
				decimal stopFreq = 0;
				decimal stopFreqHz = GetFrequencyInHertz(ref stopFreq, testSpec, "StopFreq");
				
				ProgressBar += 3;

				ReportActivity("Extracting Verification Kit test data from Database...");
				
				// Get result data from Database...
				StringReader strread = null;
				string KitDataFriendlyName = "";
				// The ref string receives the stored kit measurement file as text. If the lookup
				// fails, the stage stops with MeasurementSoftwareError.
				if (!adapter.GetMeasurementFileResultLatest(devInfo.SerialNumber, devInfo.ModelNumber, kitDataParameters, kitDataUnits, kitDataMeasName, stationType, productStatus, ref KitDataFriendlyName))
				{
					ReportError("Result Data for Load Verification Kit test not found in Database for unit " + devInfo.SerialNumber + ". Please make sure the Load Verification Kit test has been run first. exit test..");
					throw new OperationCanceledException("Result Data for Load Verification Kit test test not found in Database for unit " + devInfo.SerialNumber);
				}
				
				// Extract the data objects into list of double arrays
				List<double[]> standardsData = new List<double[]>();
				// The first ReadLine skips the header. Inside the loop each ReadLine reads the
				// next row, and the null check stops after the last row.
				strread = new StringReader(KitDataFriendlyName);
				string strLine = strread.ReadLine();
				string[] arrRawDataPoints;
				while (strLine != null)
				{
					strLine = strread.ReadLine();
					if (strLine != null)
					{
						arrRawDataPoints = Strings.Split(strLine, ",");						
						// Column 0 is a frequency in MHz. Multiplying by 1e6 makes it comparable
						// to the spec limits in Hz, e.g. 1000.5 becomes 1000500000.
						var dataPoint = Convert.ToDecimal(arrRawDataPoints[0]) * new Decimal(1000000);
						
						// Both bounds are inclusive. Every column of a kept row is parsed to
						// double, so GetKitData can index it by position later.
						if (dataPoint <= stopFreqHz && dataPoint >= startFreqHz)
						{
							double[] arrDataPoints = new double[arrRawDataPoints.Length];
							for (int i = 0; i < arrRawDataPoints.Length; i++)
							{
								arrDataPoints[i] = Convert.ToDouble(arrRawDataPoints[i]);
							}
							standardsData.Add(arrDataPoints);
						}
					}
				}
				strread.Close();
				strread = null;
				
				// Check to make sure expected total data points match total test points
				if (expectedDataPoints != standardsData.Count)
				{
					throw new IndexOutOfRangeException("The number of data points in Database for the Load Verification Kit Data do not match the expected number of points." + Environment.NewLine + "Expected Points = " + expectedDataPoints + " : Database Points = " + standardsData.Count);
				}

				string WorkingDirInfo = "";
				// Looks up the latest asset record for the verification measurement; the result is
				// passed on in args for Iterate.
				adapter.GetAssetUsedLatest(devInfo.SerialNumber, devInfo.ModelNumber, MeasurementName, MeasurementDescription, kitDataGroupDescription, stationType, productStatus, ref WorkingDirInfo);
				
				ProgressBar += 30;
				
				// Order matters: Iterate reads the rows as args[0] and the asset string as
				// args[1].
				args.Add(standardsData);
				args.Add(WorkingDirInfo);
				
				RetVal = GenericTestClass.ReturnCode.TestPass;
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				ProgressBar = 0;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// For each test point, compares the kit standard with the stored DUT result, divides their
		/// difference by the combined uncertainty to get EnR, and writes a CSV row. Any EnR outside
		/// the spec limits fails the test, except for reflection phase rows.
		/// </summary>
		public int CalculateEnR_Iterate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			
			List<double[]> standardsData = (List<double[]>)args[0];
			string WorkingDirInfo = (string)args[1];
			
			StreamWriter sw = null;
			
			try
			{
				ProgressBar = 5;
				
				var testSpec = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,GroupDescription,Stimulas");
				if (testSpec == null)
				{
					throw new System.NullReferenceException("Failed to get test specifications from Database");
				}
				string[] uncertSplit = Strings.Split(testSpec["Stimulas"].ToString(), ",");
				int expectedDataPoints = Convert.ToInt32(uncertSplit[0].Trim());
				string MeasurementName = Convert.ToString(uncertSplit[2].Trim());
				string MeasurementDescription = Convert.ToString(uncertSplit[3].Trim());
				// The limits apply to EnR values and are read here, outside the point loop, so
				// every point uses the same pair.
				double lowerLimit = Convert.ToDouble(testSpec["LowerLimit"]);
				double upperLimit = Convert.ToDouble(testSpec["UpperLimit"]);
				
				ProgressBar += 3;
				
				// Get the test, measurement, and measurement parameters
				string testDescription = testSpec["TestDescription"].ToString();
				string measurementDescription = testSpec["MeasurementDescription"].ToString();
				string groupDescription = testSpec["GroupDescription"].ToString();
				ReportActivity("Extracting " + MeasurementName + "(" + MeasurementDescription + ") Measurement data results from Database...");
				
				StringReader strread = null;

				// Get result data from Database...
				string verResultMesData = "";
				// Reads back a stored result file, such as the one saved by
				// DeviceMeasurement_Iterate. Its second column holds the DUT values used below.
				if (!adapter.GetMeasurementFileResultLatest(devInfo.SerialNumber, devInfo.ModelNumber, MeasurementName, MeasurementDescription, groupDescription, stationType, productStatus, ref verResultMesData))
				{
					ReportError("Result Data for " + MeasurementName + "(" + MeasurementDescription + ") test not found in Database for unit " + devInfo.SerialNumber + ". Please make sure the " + MeasurementName + "(" + MeasurementDescription + ") test has been run first. exit test..");
					throw new OperationCanceledException("Result Data for " + MeasurementName + "(" + MeasurementDescription + ") test test not found in Database for unit " + devInfo.SerialNumber);
				}
				
				string headerLine = string.Empty;
				List<double> dataPointsInput = new List<double>();
				strread = new StringReader(verResultMesData);
				string strLine = strread.ReadLine();
				headerLine = strLine;
				// Each header field must contain a parenthesised unit. For a header like
				// "Frequency (MHz),Phase (deg)", strMeasUnit is "deg". A header without
				// parentheses throws IndexOutOfRangeException, which is reported as
				// MeasurementSoftwareError.
				string strMeasType = headerLine.Split(',')[0].Split(new char[] { '(', ')' })[1];
				string strMeasUnit = headerLine.Split(',')[1].Split(new char[] { '(', ')' })[1];
				while (strLine != null)
				{
					strLine = strread.ReadLine();
					if (strLine != null)
					{
						string[] arr = Strings.Split(strLine, ",");
						double dataPoint = Convert.ToDouble(arr[1]);
						dataPointsInput.Add(dataPoint);
					}
				}
				strread.Close();
				strread = null;
				
				// Check to make sure expected total data points match total test points
				if (expectedDataPoints != dataPointsInput.Count)
				{
					throw new IndexOutOfRangeException("The number of data points in DataBase for " + MeasurementName + "(" + MeasurementDescription + ") do not match the expected number of points." + Environment.NewLine + "Expected Points = " + expectedDataPoints + " : Database Points = " + dataPointsInput.Count);
				}
				
				DataTable tmpTable = new DataTable();
				if (!adapter.GetTestPoints(ref tmpTable, testID))
				{
					ReportError("Failed to connect to Database and retrieve datapoint table.");
					throw new System.NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
				}

				if (tmpTable.Rows.Count == 0)
				{
					ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
					throw new System.NullReferenceException("No tests points available for test in database.");
				}
				
				// Check to make sure expected total data points match total test points
				if (tmpTable.Rows.Count != expectedDataPoints)
				{
					ReportError("The number of data points in Database for " + testDescription + "(" + measurementDescription + ") do not match the expected number of points.");
					throw new IndexOutOfRangeException("The number of data points in Database for " + testDescription + "(" + measurementDescription + ") do not match the expected number of points." + Environment.NewLine + "Expected Points = " + expectedDataPoints + " : Database Points = " + tmpTable.Rows.Count);
				}
				
				ProgressBar += 10;
				
				// Collect/Calculate data and save to file
				double maxErrorResult = 0;
				double freqErrorResultMaxFreq = 0;
				int testPointCount = 0;
				bool bTestPass = true;
				
				ProgressBar += 5;
				
				List<double> lstData_ENR = new List<double>();
				List<double> lstDataPoints = new List<double>();
				List<double> lstLowerLimit = new List<double>();
				List<double> lstUpperLimit = new List<double>();
				
				double stdDevData = 0;
				double stdDevUnc = 0;
				double kitErrorResult = 0;
				
				string measResult = string.Empty;
				string stdDevDataOutput = string.Empty;
				string stdDevUncertOutput = string.Empty;
				string dutDataOutput = string.Empty;
				string sigFiguresMethodOutput = string.Empty;
				
				// The DUT uncertainty comes from column Parameter2 of the test-point table, or
				// from Parameter3 for phase measurements.
				string strHeaderUncert = "Parameter2";
				if (MeasurementDescription.ToUpper(locale).Contains("PHASE"))
				{
					strHeaderUncert = "Parameter3";
				}
				
				// Create measurement data file
				if (System.IO.File.Exists(measurementFileName))
				{
					System.IO.File.Delete(measurementFileName);
				}
				sw = new StreamWriter(measurementFileName, false);

				// For phase results every "(Lin)" in the header becomes "(deg)".
				strLine = "Frequency(MHz),Standard(Lin),Measured Value(Lin),Uncertainty(Lin),EnR,In Tolerance";
				if (strMeasUnit.ToLower().Equals("deg"))
				{
					strLine = strLine.Replace("(Lin)", "(deg)");
				}
				sw.WriteLine(strLine);

				ReportActivity("Calculating ENR Data for " + testDescription + "(" + measurementDescription + ")...");
				ProgressBar += 10;
				
				foreach (DataRow testPoint in tmpTable.Rows)
				{
					decimal freqVal = 0;
					decimal freqValHz = GetFrequencyInHertz(ref freqVal, testPoint, "Parameter1");
					decimal freqValMHz = (Convert.ToDecimal(freqValHz) / new Decimal(1000000));
					double RawData = Convert.ToDouble(testPoint[strHeaderUncert]);
					// Pairs the test point at this position with the kit row and the stored DUT
					// value at the same position. The order of rows from the database must
					// therefore match.
					double[] kitData = standardsData[testPointCount];

					// Picks the standard value and uncertainty columns for this measurement. If
					// the name matches no case, the values from the previous point (or 0) are
					// kept.
					GetKitData(kitData, MeasurementDescription, ref stdDevData, ref stdDevUnc);

					kitErrorResult = dataPointsInput[testPointCount];

					// Reflection phase values are formatted with no decimals, and the DUT
					// uncertainty goes through SetSignificantDigitsStringFormatMethod. All other
					// measurements get the same number of decimals for every value from
					// SetSigFiguresLogMethod.
					if (IsReflectionPhase(MeasurementDescription))
					{
						sigFiguresMethodOutput = SetSignificantDigitsStringFormatMethod(RawData, 2);
						stdDevDataOutput = stdDevData.ToString("0", locale);
						dutDataOutput = kitErrorResult.ToString("0", locale);
						stdDevUncertOutput = stdDevUnc.ToString("0", locale);
					}
					else
					{
						//sigFigures --> Determine sigFigures by the use of rounding numeric value --> This value now used for both reflections and transmission measurements
						sigFiguresMethodOutput = SetSigFiguresLogMethod(2, RawData, stdDevData, kitErrorResult, stdDevUnc, ref stdDevDataOutput, ref dutDataOutput, ref stdDevUncertOutput);
					}
					
					// Calculate ERV
					double diffValue = (double.Parse(stdDevDataOutput) - double.Parse(dutDataOutput));
					// The two uncertainties are combined by root sum of squares, e.g. 0.03 and
					// 0.04 give 0.05.
					double diffUnc = Math.Sqrt(Math.Pow(double.Parse(stdDevUncertOutput), 2) + Math.Pow(double.Parse(sigFiguresMethodOutput), 2));
					
					// A wrapped difference is always positive. For example 175 - (-175) = 350
					// becomes 10, and the 10 is used in place of 350.
					if (MeasurementDescription.ToUpper(locale).Contains("PHASE"))
					{
						if (Math.Abs(diffValue) >= 180) // if we subtract where one is -175 and the other 175 we really have only 10 degrees differences not 350 don't double count
						{
							diffValue = 360 - Math.Abs(diffValue);
						}
					}
					
					// |diff| / combined uncertainty, rounded to 2 places. For example a difference
					// of 0.03 over 0.05 gives 0.60. If the combined uncertainty is 0, the result
					// is infinity or NaN.
					double d_result = Math.Abs(diffValue) / diffUnc;
					d_result = System.Math.Round(d_result, 2);

					measResult = d_result.ToString("0.00", locale);

					lstData_ENR.Add(d_result);
					lstDataPoints.Add((double)freqValMHz);

					// Reflection phase rows show N/A for uncertainty, EnR and tolerance, add no
					// limits and never fail the test. Their EnR still counts toward the maximum.
					if (IsReflectionPhase(MeasurementDescription))
					{
						sw.WriteLine(freqValMHz + "," + stdDevDataOutput + "," + dutDataOutput + "," + "N/A" + "," + "N/A" + "," + "N/A");
					}
					else
					{
						string inTolerance = "YES";
						
						lstLowerLimit.Add(lowerLimit);
						lstUpperLimit.Add(upperLimit);
						
						// The limits are inclusive, so a value equal to a limit is in tolerance. A
						// single point outside them fails the whole test.
						if (d_result < lowerLimit || d_result > upperLimit)
						{
							inTolerance = "NO";
							bTestPass = false;
						}
						
						sw.WriteLine(freqValMHz + "," + stdDevDataOutput + "," + dutDataOutput + "," + sigFiguresMethodOutput + "," + measResult + "," + inTolerance);
					}
					
					// Tracks the largest absolute EnR and its frequency in MHz. Ties keep the
					// first point.
					if (Math.Abs(d_result) > Math.Abs(maxErrorResult))
					{
						maxErrorResult = d_result;
						freqErrorResultMaxFreq = (double)freqValMHz;
					}
					
					testPointCount += 1;
				}
				
				sw.Close();
				
				// xAxis holds the EnR values and dataPoints holds the frequencies. They are passed
				// to ReportData in that order.
				double[] xAxis = lstData_ENR.ToArray();
				double[] dataPoints = lstDataPoints.ToArray();
				double[] LowerLimit = lstLowerLimit.ToArray();
				double[] UpperLimit = lstUpperLimit.ToArray();
				
				// Reflection phase has no limit lists, so nothing is plotted for it.
				if (!IsReflectionPhase(MeasurementDescription))
				{
					// draw by xAxis
					ReportData(testDescription + " (" + measurementDescription + ")", dataPoints, xAxis, UpperLimit, LowerLimit, "", "");
				}
				
				// Determine return status
				if (bTestPass)
				{
					RetVal = GenericTestClass.ReturnCode.TestPass;
				}
				else
				{
					RetVal = GenericTestClass.ReturnCode.TestFail;
				}
				
				ProgressBar = 95;
				
				DataTable tmpTable2 = null;
				// The asset string loaded in Initialize is written back before the results are
				// saved.
				OverwriteAssetUsed(WorkingDirInfo);
				SaveResultsIntoDatabase(Convert.ToBoolean(RetVal), maxErrorResult, maxErrorResult + " N/A", freqErrorResultMaxFreq, "Test Frequency (MHz)", measurementFileName, ref tmpTable2, false);

				Thread.Sleep(1000);
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				if (sw != null)
				{
					sw.Dispose();
				}
				
				ProgressBar = 100;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// Only sets progress and reports TestPass; there is nothing to release after the EnR
		/// calculation.
		/// </summary>
		public int CalculateEnR_Terminate(int iteration, ref List<object> args)
		{
			GenericTestClass.ReturnCode RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;

			try
			{
				ProgressBar = 98;
				
				RetVal = GenericTestClass.ReturnCode.TestPass;
			}
			catch (ThreadAbortException thrdAbortEx)
			{
				RetVal = GenericTestClass.ReturnCode.DeviceCommunicationError;
			}
			catch (Exception objException)
			{
				ReportError(objException.Message);
				RetVal = GenericTestClass.ReturnCode.MeasurementSoftwareError;
			}
			finally
			{
				ProgressBar = 0;
			}
			
			return (int)RetVal;
		}
		
		/// <summary>
		/// Maps a measurement name (not case sensitive) to columns in a kit row. Column 0 is
		/// frequency, columns 1 to 8 hold the standard values (magnitude and phase for each
		/// parameter group), and the uncertainty for column n is at n + 8. Rows need at least 17
		/// columns.
		/// </summary>
		private void GetKitData(double[] kitData, string measName, ref double standardVal, ref double standardUnc)
		{
			switch (measName.ToUpper(locale))
			{
				case "S21 MAG":
				case "S31 MAG":
				case "S43 MAG":
					{
						standardVal = kitData[1];
						standardUnc = kitData[9];
					}
					break;
				case "S21 PHASE":
				case "S31 PHASE":
				case "S43 PHASE":
					{
						standardVal = kitData[2];
						standardUnc = kitData[10];
					}
					break;
				case "S12 MAG":
				case "S13 MAG":
				case "S34 MAG":
					{
						standardVal = kitData[3];
						standardUnc = kitData[11];
					}
					break;
				case "S12 PHASE":
				case "S13 PHASE":
				case "S34 PHASE":
					{
						standardVal = kitData[4];
						standardUnc = kitData[12];
					}
					break;
				case "S11 MAG":
				case "S33 MAG":
					{
						standardVal = kitData[5];
						standardUnc = kitData[13];
					}
					break;
				case "S11 PHASE":
				case "S33 PHASE":
					{
						standardVal = kitData[6];
						standardUnc = kitData[14];
					}
					break;
				case "S22 MAG":
				case "S44 MAG":
					{
						standardVal = kitData[7];
						standardUnc = kitData[15];
					}
					break;
				case "S22 PHASE":
				case "S44 PHASE":
					{
						standardVal = kitData[8];
						standardUnc = kitData[16];
					}
					break;
			}
		}
		
		/// <summary>
		/// Rounds an uncertainty to intSigFigures significant digits and formats the other three
		/// values with the same number of decimals. For 0.0234 with 2 digits it returns "0.023"
		/// with format "0.000". For 12.34 it returns "12" with format "0".
		/// </summary>
		private string SetSigFiguresNumericMethod(int intSigFigures, double dutUncertaintyIn, double stdDeviceDataIn, double dutDataIn, double stdDeviceUncertIn, ref string stdDeviceDataOut, ref string dutDataOut, ref string stdDeviceUncertOut)
		{
			string SetSigFigures = "";
			double Uncert_printable = dutUncertaintyIn;
			
			int numZeros = 0;
			int numAddedBy = 0;
			bool zeroFlag = false;
			bool addFlag = false;
			
			// Scales the value into [1, 10) while counting the powers of ten, then shifts it so
			// that intSigFigures digits sit before the decimal point. For example 0.0234 becomes
			// 2.34 with numZeros 2, then 23.4. A value of exactly 1 takes neither branch.
			if (dutUncertaintyIn < 1)
			{
				do // determine what order of magnitude to add zeros, then add extra if sigfigures get small due to tail end rounding off
				{
					Uncert_printable *= 10;
					numZeros += 1;
					zeroFlag = true;
				} while (Uncert_printable < 1);
				Uncert_printable *= (Math.Pow(10, intSigFigures - 1)); //need to decide how exactly to present number in cases like 10.14, 1.0134
			}
			else if (dutUncertaintyIn > 1)
			{
				do
				{
					Uncert_printable /= 10;
					numAddedBy += 1;
					addFlag = true;
				} while (Uncert_printable >= 1);
				Uncert_printable *= Math.Pow(10, (intSigFigures)); // need to decide how exactly to present number in case like 101.43 1.2345 1.2 10.01 10.80 etc...
				// variable result should equal 1234 or 1012 or 10 or 100 or 10.08
			}
			
			// After rounding to a whole number, the value is scaled back by the same power of ten.
			// For example 23 / 10^3 gives 0.023.
			Uncert_printable = System.Math.Round(Uncert_printable, 0); // some rounding needs to happen here....

			if (addFlag)
			{
				Uncert_printable /= (Math.Pow(10, intSigFigures - numAddedBy)); // need to deal with cases like #.## and ##.#
			}
			else if (zeroFlag)
			{
				Uncert_printable /= (Math.Pow(10, numZeros + intSigFigures - 1));
			}

			char padChar = '0';
			string formatDecimal = "0.";

			// For values below 1, the number of decimals is numZeros + intSigFigures - 1, capped
			// at 6. The pattern is "0." padded with that many zeros.
			if (Uncert_printable < 1) //Figure out what to set the numberformat to...
			{
				int counter = numZeros + intSigFigures - 1;
				if (counter > 6)
				{
					counter = 6; //if we get too many zeros it looks extraneous, also we care about levels higher than uhz anyway...
				}

				string formatPattern = formatDecimal.PadRight(2 + counter, padChar); //2+counter because there is the leading zero, and then counter number of zeros

				SetSigFigures = Uncert_printable.ToString(formatPattern, locale);
				stdDeviceUncertOut = stdDeviceUncertIn.ToString(formatPattern, locale);
				stdDeviceDataOut = stdDeviceDataIn.ToString(formatPattern, locale);
				dutDataOut = dutDataIn.ToString(formatPattern, locale);
			}
			else if (Uncert_printable > 1) // figure how many there are and round up or down to that digit
			{
				int counter;

				counter = intSigFigures - numAddedBy + 1;
				if (counter > 7)
				{
					counter = 7;
				}
				string formatPattern = formatDecimal.PadRight(2 + counter - 1, padChar);

				if (counter <= 1)
				{
					SetSigFigures = Uncert_printable.ToString("0", locale);
					stdDeviceUncertOut = stdDeviceUncertIn.ToString("0", locale);

					// When the uncertainty is 100 or more, a value that rounds below 10 in
					// magnitude is written as "0".
					if ((Convert.ToDouble(SetSigFigures) >= 100) && (Convert.ToDouble(String.Format(locale, "{0:0}", Math.Abs(stdDeviceDataIn))) < 10))
					{
						stdDeviceDataOut = "0";
					}
					else
					{
						stdDeviceDataOut = stdDeviceDataIn.ToString("0", locale);
					}

					if ((Convert.ToDouble(SetSigFigures) >= 100) && (Convert.ToDouble(String.Format(locale, "{0:0}", Math.Abs(dutDataIn))) < 10))
					{
						dutDataOut = "0";
					}
					else
					{
						dutDataOut = dutDataIn.ToString("0", locale);
					}
				}
				else
				{
					SetSigFigures = Uncert_printable.ToString(formatPattern, locale);
					stdDeviceUncertOut = stdDeviceUncertIn.ToString(formatPattern, locale);
					stdDeviceDataOut = stdDeviceDataIn.ToString(formatPattern, locale);
					dutDataOut = dutDataIn.ToString(formatPattern, locale);
				}
			}
			else
			{
				int counter = (intSigFigures); // if you are exactly one sigfigures are the same as the counter
				if (counter > 7)
				{
					counter = 7;
				}
				string formatPattern = formatDecimal.PadRight(2 + counter - 1, padChar);
				SetSigFigures = Uncert_printable.ToString(formatPattern, locale);
				stdDeviceUncertOut = stdDeviceUncertIn.ToString(formatPattern, locale);
				stdDeviceDataOut = stdDeviceDataIn.ToString(formatPattern, locale);
				dutDataOut = dutDataIn.ToString(formatPattern, locale);
			}
			
			return SetSigFigures;
		}
		
		/// <summary>
		/// Lets SetSignificantDigitsLogMethod round the DUT uncertainty and choose the precision,
		/// then formats the standard value, DUT value and standard uncertainty to that same
		/// precision. The returned uncertainty string is what CalculateEnR_Iterate parses into the
		/// combined uncertainty.
		/// </summary>
		private string SetSigFiguresLogMethod(int sigFigures, double dutUncertaintyIn, double stdDeviceDataIn, double dutDataIn, double stdDeviceUncertIn, ref string stdDeviceDataOut, ref string dutDataOut, ref string stdDeviceUncertOut)
		{
			// We only get to this method if iDUT Data is not zeros. --> we must define stdDeviceData, dutData and stdDeviceUncert. We will define dutUncertainty based on the referenced function.
			int RoundingPrecision = 0;
			string dutUncertainty = SetSignificantDigitsLogMethod(dutUncertaintyIn, sigFigures, ref RoundingPrecision); //get back expanded uncertainty
			// RoundingPrecision sets the decimal count, e.g. 3 gives "0.000".
			string FormattingPrecision = "0.".PadRight(Math.Max(0, 2 + RoundingPrecision), '0'); //set up for string format method

			stdDeviceUncertOut = stdDeviceUncertIn.ToString(FormattingPrecision, locale);

			// Same rule as the numeric method: with an uncertainty of 100 or more, a value that
			// rounds below 10 in magnitude is written as "0".
			if ((Convert.ToDouble(dutUncertainty) >= 100) && (Convert.ToDouble(String.Format(locale, "{0:0}", Math.Abs(stdDeviceDataIn))) < 10))
			{
				stdDeviceDataOut = "0";
			}
			else
			{
				stdDeviceDataOut = stdDeviceDataIn.ToString(FormattingPrecision, locale);
			}
			if ((Convert.ToDouble(dutUncertainty) >= 100) && (Convert.ToDouble(String.Format(locale, "{0:0}", Math.Abs(dutDataIn))) < 10))
			{
				dutDataOut = "0";
			}
			else
			{
				dutDataOut = dutDataIn.ToString(FormattingPrecision, locale);
			}

			return dutUncertainty;
		}
		
		/// <summary>
		/// True only for the four reflection phase names, compared without regard to case. Those
		/// points use whole-number formatting and skip the limit checks, the plot and pass/fail.
		/// </summary>
		private bool IsReflectionPhase(string measType)
		{
			if (measType.ToUpper(locale) == "S11 PHASE" ||
				measType.ToUpper(locale) == "S22 PHASE" ||
				measType.ToUpper(locale) == "S33 PHASE" ||
				measType.ToUpper(locale) == "S44 PHASE")
			{
				return true;
			}
			return false;
		}
		
	}
}
