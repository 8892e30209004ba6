using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Rendalor.Instrument;
using Rendalor.Instrument.VectorNetworkAnalyzer;
using Rendalor.TestLibrary.Common;
using Microsoft.VisualBasic;
using Rendalor.DatabaseLibrary;

namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
  /// <summary>
  /// A class that is responsible for performing the Autobot test
  /// </summary>
  internal class CalibrationAutoBot:Common
  {
    /// <summary>
    /// Holds the selected test IDs given to the constructor; the same array is also passed up to
    /// the base constructor.
    /// </summary>
    private readonly long[] m_selectedTestID;
    /// <summary>
    /// Holds the database adapter given to the constructor and forwarded to the base; the test
    /// methods below read test points through the member named adapter, not through this field.
    /// </summary>
    private readonly Adapter m_databaseAdapter;
    /// <summary>
    /// Holds the pipe name given to the constructor, alongside the copy passed to the base
    /// constructor.
    /// </summary>
    private readonly string m_pipeName;

    /// <summary>
    /// Forwards all three arguments to the base constructor first, then stores them in the readonly
    /// fields, which cannot be reassigned after construction.
    /// </summary>
    public CalibrationAutoBot(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
      : base(selectedTestID, databaseAdapter, pipeName)
    {
      //initialize variables with contructor values
      m_selectedTestID = selectedTestID;
      m_databaseAdapter = databaseAdapter;

      m_pipeName = pipeName;
    }

    /// <summary>
    /// Release resources
    /// </summary>
    protected override void Dispose(bool isDisposing)
    {
      // If disposing equals true, dispose all managed
      // and unmanaged resources.
      base.Dispose(isDisposing);
    }

    #region "CalDev Corrections Requirements"

    /// <summary>
    /// Manually calibrate DUT using the cal kit S1P data
    /// </summary>
    /// <returns></returns>
    public int FullXTermCalManualS1pCalDev()
    {
      // Starts as aborted. The pass, fail and error paths overwrite it, and the thread-abort
      // handler sets the same value again, so the returned integer always reflects the last path
      // taken.
      GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
      // Declared outside the try so the finally block can pass it by reference to the closing
      // helper; it is still null there if the run stopped before the analyzer was acquired.
      Rendalor_MS46000x VNA = null;

      try
      {
        // Progress runs from 1 to 100 across the method: fixed jumps to 5, 90 and 95 at
        // milestones, small increments during setup, and 5 per port inside the standards loop.
        base.ProgressBar = 1;

        //Retrieve values from specification database table
        DataRow specRowVNASmartCalCalDev = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");

        //verify the specification is defined on the server
        if (specRowVNASmartCalCalDev == null)
          {throw new NullReferenceException("Failed to get test specifications from Database");}

        //Set the stimulus parameters for the test
        string[] stimulus = Strings.Split(specRowVNASmartCalCalDev["Stimulas"].ToString(), ",");
        // The Stimulas column must hold at least 13 comma-separated entries in this order: points,
        // IF bandwidth, power, four-port flag, thru cable length, cable loss, loss frequency in
        // GHz, kit label, kit search folder, instrument save folder, save subfolder, kit file
        // prefix and validity window in minutes. Too few entries raise an index exception and a
        // malformed number raises a format exception; the general catch reports either as an
        // error.
        int measPoints = Convert.ToInt32(stimulus[0].Trim());
        long measIFBW = Convert.ToInt64(stimulus[1].Trim());
        float measPower = Convert.ToSingle(stimulus[2].Trim());
        // Convert.ToBoolean needs the text true or false in any case. This flag chooses four-port
        // or two-port handling at every later branch: calibration type, powered ports, thru pairs,
        // connector types and the number of ports in the standards loop.
        bool isFourPort = Convert.ToBoolean(stimulus[3].Trim());
        double cableLength = Convert.ToDouble(stimulus[4].Trim());
        double cableLoss = Convert.ToDouble(stimulus[5].Trim());
        // Given in GHz and converted to hertz further down before it reaches the thru-pair setup.
        decimal cableLossFrequency = Convert.ToDecimal(stimulus[6].Trim());
        string calKitLabel = Convert.ToString(stimulus[7].Trim());
        string assetSerialNumberSearch = Convert.ToString(stimulus[8].Trim());
        string measurementDatfileLocation = Convert.ToString(stimulus[9].Trim());
        string measurementDatFolderName = Convert.ToString(stimulus[10].Trim());
        string localKitFilesLocation = Convert.ToString(stimulus[11].Trim());
        // Minutes that a stored manual term calibration stays valid; passed to
        // ValidateXtermCalibrationDate as the age limit.
        int validationTimeMins = Convert.ToInt32(stimulus[12].Trim());

        //check if last list of cal steps were completed in desired time period ###############
        base.ProgressBar = 5;

        //set port type message
        string portMessage = "2Port";
        // portMessage selects which time-stamp file is read and written, so two-port and four-port
        // calibrations are tracked separately, for example ManualXTermCal_4PortCalDate.txt for a
        // four-port run.
        if(isFourPort)
        {portMessage = "4Port";}

        string measurementFileName = string.Empty;
        // Stays null in this method and is only handed by reference to SaveResultsIntoDatabase.
        DataTable measurementRecords = null;

        // ValidateXtermCalibrationDate returns true when a calibration is needed. This branch
        // therefore runs only when the stored stamp is younger than validationTimeMins, and it
        // gives the operator the choice to skip the whole calibration.
        if(ValidateXtermCalibrationDate(validationTimeMins, portMessage) == false)
        {
          //Prompt ask if operator want to do XTermCal
          DialogResult askResult = MessageBox.Show("Last run of the Term Calibration is valid." + Environment.NewLine + "Select 'YES' to force run a Term Calibration or 'NO' to skip.", portMessage + " Term Calibration.", MessageBoxButtons.YesNo);
          // Choosing No records a pass without touching the analyzer. VNA is still null at this
          // point, and the finally block still runs and passes it to the closing helper before the
          // return completes.
          if(askResult == DialogResult.No)
          {
            //We're done here, complete the test
            functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
            // The third argument of SaveResultsIntoDatabase carries the text Pass or Fail in every
            // call in this class, whatever the variable is named.
            measurementFileName = "Pass";
            //save results into database
            SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode), Convert.ToDouble(functionReturnCode), measurementFileName, Convert.ToDouble(0), string.Empty, string.Empty, ref measurementRecords, false);
            //return the status appropriately
            return (int)functionReturnCode;
          }
        }

        //setup the calibration file location on the device
        string smartCalDevFilePath = Path.Combine(measurementDatfileLocation, measurementDatFolderName);

        ProgressBar += 3;

        // define min/max frequencies
        decimal stopFrequencyMHz = new decimal(0);
        // GetFrequencyInHertz reads the named spec column and also fills the ref argument. The
        // returned values go to the analyzer, while the ref values are what the start/stop
        // activity message prints beside the spec's unit columns.
        decimal measMaxFreqGHz = GetFrequencyInHertz(ref stopFrequencyMHz, specRowVNASmartCalCalDev, "StopFreq");
        decimal startFrequencyMHz = new decimal(0);
        decimal measMinFreqGHz = GetFrequencyInHertz(ref startFrequencyMHz, specRowVNASmartCalCalDev, "StartFreq");

        // Converted once here because the same hertz value is reused for every thru pair
        // configured below.
        decimal cableLossFreqHz = InstrumentObject.ConvertToHertz(cableLossFrequency, InstrumentObject.FrequencyUnit.GHz);

        //Acquire measurement instrument
        ProgressBar += 3;
        // Takes the first analyzer the factory returns for the inherited assets. An empty result
        // throws when indexed, and a different analyzer model makes the cast throw
        // InvalidCastException; both end as an error result.
        VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

        this.ReportActivity("Opening DUT session...");
        // Opened with 120000 as the first argument, the same as the characterization methods,
        // whereas the SmartCal methods pass 900000.
        VNA.OpenSession(120000, false, true, true);

        base.ProgressBar += 3;
        ReportActivity("Resetting DUT to default setup...");
        // Preset(true) is used here; the SmartCal and characterization methods call Preset(false).
        VNA.Preset(true);

        ReportActivity("Deleting existing calibration file: " + smartCalDevFilePath + " if present...");
        // The error queue is cleared first so that the error read right after DeleteFile reflects
        // the delete rather than older commands.
        VNA.ClearError();
        VNA.DeleteFile(smartCalDevFilePath);
        string lastErrorMessage = VNA.GetSystemError();
        // Only an error text that contains the folder name counts as a failed delete and cancels
        // the run; any other reported error is ignored and the run continues.
        if (lastErrorMessage.Contains(measurementDatFolderName))
        {
          throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + smartCalDevFilePath + Environment.NewLine + "Manually delete this file and verify the folder is not write protected.");
        }

        base.ProgressBar += 3;
        ReportActivity("Setting DUT Sweep type to Linear ...");
        // Requests a linear sweep on channel 1. The segmented-sweep check further down reads the
        // sweep type back from the instrument instead of relying on this call.
        VNA.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

        ReportActivity("Clearing Service Log...");
        VNA.ClearServiceLog();

        base.ProgressBar += 3;
        // Four-port mode sets FULL4 directly. Two-port mode first sets port pair 12 to FULL2 and
        // then sets the overall calibration type to FULL2.
        if (isFourPort)
        {
          ReportActivity("Setting up DUT for a FULL 4 Port Calibration...");
          VNA.SetCorrectionCalibrationType(1, Rendalor_MS46000x.CalibrationType.FULL4);
        }
        else
        {
          ReportActivity("Setting up DUT for a FULL 2 Port Calibration...");
          VNA.SetCorrectionPortCalibrationType(1, "12", Rendalor_MS46000x.PortCalibrationType.FULL2);
          VNA.SetCorrectionCalibrationType(1, Rendalor_MS46000x.CalibrationType.FULL2);
        }

        base.ProgressBar += 5;
        ReportActivity("Setting Cal Method to SOLT...");
        // SOLT with a coax line type and a fixed load matches the open, short, load and thru
        // standards that the operator connects in the loops below.
        VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SOLT);
        ReportActivity("Setting Line Type to Coax...");
        VNA.SetCorrectionCalibrationLineType(1, Rendalor_MS46000x.CalibrationLineType.COAX);
        ReportActivity("Setting Load type to Fixed...");
        VNA.SetCorrectionCalibrationLoadType(1, Rendalor_MS46000x.CalibrationLoadType.FIXED);

        //Set start/stop frequencies
        ReportActivity("Setting Start frequency to " + startFrequencyMHz + " " + specRowVNASmartCalCalDev["StartFreqUnits"].ToString() + " and Stop Frequency to " + stopFrequencyMHz + " " + specRowVNASmartCalCalDev["StopFreqUnits"].ToString() + "...");
        // A false return from the frequency helper becomes an ArgumentException and therefore an
        // error result. The sweep points are set only after the range has been accepted.
        if (SetShocklineStartStopFrequencies(VNA, 1, measMinFreqGHz, measMaxFreqGHz) == false)
        {
          throw new ArgumentException("Could not set start/stop frequencies. Values may be invalid");
        }

        //set sweep points
        ReportActivity("Setting sweep point to " + measPoints);
        VNA.SetSweepPoint(1, measPoints);

        base.ProgressBar += 5;
        // Shows prompt 1 from the test's prompt list. Cancel throws OperationCanceledException,
        // which the general catch reports as an error and not as an abort.
        if(ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
          {throw new OperationCanceledException();}

        bool isSegmentedSweep = false;
        ReportActivity("Checking Dut Sweep Type...");
        // The sweep type is read back after the operator prompt. If the analyzer reports FSEGM,
        // the averaging, IF bandwidth and power calls below use their segment-aware forms.
        if (VNA.GetSweepType(1) == Rendalor_MS46000x.SweepType.FSEGM)
        {
          isSegmentedSweep = true;
        }

        base.ProgressBar += 5;
        ReportActivity("Setting DUT Trace Smoothing to OFF...");
        VNA.SetSmoothingState(1, InstrumentObject.State.OFF);

        ReportActivity("Setting DUT Trace averaging to OFF...");
        if (isSegmentedSweep)
        {
          // In segmented mode averaging is neutralized by setting a count of 1 instead of
          // switching the averaging state off.
          VNA.SetAverageCountFSEGM(1, 1);
        }
        else
        {
          VNA.SetAverageState(1, InstrumentObject.State.OFF);
        }

        //set IF Bandwidth
        ReportActivity("Setting DUT IF Bandwidth to " + measIFBW.ToString(locale) + " Hz...");
        if (isSegmentedSweep)
        {
          // The segmented form takes an extra index argument, passed here as 1.
          VNA.SetIFBW(1, 1, measIFBW);
        }
        else
        {
          VNA.SetIFBW(1, measIFBW);
        }

        //set power
        SetDUTPower(VNA, 1, 1, measPower, isSegmentedSweep);
        // Ports 1 and 2 always get the stimulus power. Ports 3 and 4 get it only in four-port
        // mode, matching the ports that are calibrated later.
        SetDUTPower(VNA, 1, 2, measPower, isSegmentedSweep);
        if (isFourPort)
        {
          SetDUTPower(VNA, 1, 3, measPower, isSegmentedSweep);
          SetDUTPower(VNA, 1, 4, measPower, isSegmentedSweep);
        }

        base.ProgressBar += 10;
        //the following is need to eliminate codependency of power range and IF Gain settings
        ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
        // Applied before any standard is measured, so every measurement in this calibration runs
        // under the same ranging state.
        VNA.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);
        Thread.Sleep(500);

        //clear all existing cals
        ReportActivity("Clearing All existing Thru Calibrations...");
        // Removes previously defined thru data on channel 1 so that only the pairs declared next
        // are expected.
        VNA.ClearThruCalibrationCorrection(1);

        //Set what thrus the VNA expects
        ReportActivity("Setting DUT to approriate thru pairs...");
        // Two-port mode declares only pair 12. Four-port mode adds the other five pairs of ports 1
        // to 4, the same six pairs that are measured for thru and isolation later.
        VNA.SetCorrectionThruPortPairType(1, 12);
        if (isFourPort)
        {
          VNA.SetCorrectionThruPortPairType(1, 13);
          VNA.SetCorrectionThruPortPairType(1, 14);
          VNA.SetCorrectionThruPortPairType(1, 23);
          VNA.SetCorrectionThruPortPairType(1, 24);
          VNA.SetCorrectionThruPortPairType(1, 34);
        }

        ReportActivity("Setting DUT to user's defined parameters...");
        // Every active port gets the same connector type: two ports in two-port mode, four in
        // four-port mode.
        VNA.SetCorrectionPortConnectorType(1, 1, Rendalor_MS46000x.CalibrationConnectorType.CMK);
        VNA.SetCorrectionPortConnectorType(1, 2, Rendalor_MS46000x.CalibrationConnectorType.CMK);
        if (isFourPort)
        {
          VNA.SetCorrectionPortConnectorType(1, 3, Rendalor_MS46000x.CalibrationConnectorType.CMK);
          VNA.SetCorrectionPortConnectorType(1, 4, Rendalor_MS46000x.CalibrationConnectorType.CMK);
        }

        string thruCalNumber = "12";
        // The same cable length, loss and loss frequency are applied to every thru pair.
        // thruCalNumber is only the pair label reused for each call.
        SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
        if (isFourPort)
        {
          thruCalNumber = "13";
          SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
          thruCalNumber = "14";
          SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
          thruCalNumber = "23";
          SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
          thruCalNumber = "24";
          SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
          thruCalNumber = "34";
          SetDUTThruLength_LineLoss_LossAtFrequency(VNA, 1, thruCalNumber, cableLength, cableLoss, cableLossFreqHz);
        }

        //Set Label
        ReportActivity("Setting DUT kit label to '" + calKitLabel + "'...");
        VNA.SetCorrectionUserDefinedCalkitLabel(1, calKitLabel);

        // The kit serial is looked up from localKitFilesLocation. A null or empty result stops the
        // run before any kit file is loaded onto the analyzer.
        string assetSerialNumberCal = GetRequiredAssetSerialNumber(localKitFilesLocation);
        if (string.IsNullOrEmpty(assetSerialNumberCal))
        {
          throw new OperationCanceledException("Failed to get Cal Kit serial number. Exit test...");
        }

        //set VNA termination data file to point to the cal kit subdirectory
        string fileNameTerm = localKitFilesLocation + "-TERM_" + assetSerialNumberCal + ".S1P";
        // Builds search folder, then kit serial folder, then prefix-TERM_serial.S1P. For example,
        // search folder Kits, serial K1 and prefix CK give Kits\K1\CK-TERM_K1.S1P under Windows
        // path rules.
        string subdirectoryPathTerm = Path.Combine(assetSerialNumberSearch, assetSerialNumberCal);
        string filePathTerm = Path.Combine(subdirectoryPathTerm, fileNameTerm);
        // The termination data is loaded and enabled for both the _LOAD1 and _LOAD2 parameters.
        // Short and open data use one call each.
        VNA.LoadS1PFile(1, 1, Rendalor_MS46000x.S1PLoadParameter._LOAD1, filePathTerm);
        Thread.Sleep(250);
        VNA.LoadS1PFile(1, 2, Rendalor_MS46000x.S1PLoadParameter._LOAD2, filePathTerm);
        Thread.Sleep(250);
        VNA.SetLoadS1PFileState(1, 1, Rendalor_MS46000x.S1PLoadParameter._LOAD1, InstrumentObject.State.ON);
        Thread.Sleep(250);
        VNA.SetLoadS1PFileState(1, 2, Rendalor_MS46000x.S1PLoadParameter._LOAD2, InstrumentObject.State.ON);
        Thread.Sleep(250);

        //set VNA short data file to point to the cal kit subdirectory
        string fileNameShort = localKitFilesLocation + "-SHORTL_" + assetSerialNumberCal + ".S1P";
        // Same folder as the termination file; only the middle of the file name changes to
        // -SHORTL_.
        string subdirectoryPathShort = Path.Combine(assetSerialNumberSearch, assetSerialNumberCal);
        string filePathShort = Path.Combine(subdirectoryPathShort, fileNameShort);
        VNA.LoadS1PFile(1, 1, Rendalor_MS46000x.S1PLoadParameter._SHORT, filePathShort);
        Thread.Sleep(250);
        VNA.SetLoadS1PFileState(1, 1, Rendalor_MS46000x.S1PLoadParameter._SHORT, InstrumentObject.State.ON);

        //set VNA open data file to point to the cal kit subdirectory
        string fileNameOpen = localKitFilesLocation + "-OPEN_" + assetSerialNumberCal + ".S1P";
        // Third kit file from the same folder, named with -OPEN_. Open, short and load data are
        // all loaded before the first standard is measured.
        string subdirectoryPathOpen = Path.Combine(assetSerialNumberSearch, assetSerialNumberCal);
        string filePathOpen = Path.Combine(subdirectoryPathOpen, fileNameOpen);
        VNA.LoadS1PFile(1, 1, Rendalor_MS46000x.S1PLoadParameter._OPEN, filePathOpen);
        Thread.Sleep(250);
        VNA.SetLoadS1PFileState(1, 1, Rendalor_MS46000x.S1PLoadParameter._OPEN, InstrumentObject.State.ON);

        // Measures open, short and load on each port in that order, with a connection prompt
        // before each. The loop reaches port 4 only in four-port mode, because two-port mode
        // breaks after port 2.
        for (int measCh = 1; measCh <= 4; measCh++)
        {
          // Cancel on any connection prompt throws OperationCanceledException, which ends the run
          // as an error with the calibration unfinished and no record saved.
          if (ShowExecMessage("Connect OPEN to PORT" + measCh + " of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
          {
              throw new OperationCanceledException();
          }
          ReportActivity("Performing OPEN Calibration on Port " + measCh + "...");
          VNA.PerformMeasureOPENCalibrationStandard(1, Convert.ToInt32(measCh));

          if (ShowExecMessage("Connect SHORT to PORT" + measCh + " of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
          {
              throw new OperationCanceledException();
          }
          ReportActivity("Performing SHORT Calibration on Port " + measCh + "...");
          VNA.PerformMeasureSHORTCalibrationStandard(1, Convert.ToInt32(measCh));

          if (ShowExecMessage("Connect LOAD to PORT" + measCh + " of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
          {
              throw new OperationCanceledException();
          }
          ReportActivity("Performing LOAD Calibration on Port " + measCh + "...");
          VNA.PerformMeasureLOADCalibrationStandard(1, Convert.ToInt32(measCh));

          // Adds 5 per port: 10 in total in two-port mode and 20 in four-port mode.
          ProgressBar += 5;

          //if measuring a four port then continue for all ports
          //else only for the first 2 ports
          if (isFourPort == false && measCh >= 2)
          {
              break;
          }
        }

        // Thru prompts run in the order 12, 13, 14, 24, 34, 23. The operator must connect the pair
        // named in each prompt because the analyzer is told which pair it is measuring.
        if (ShowExecMessage("Connect THRU between PORT1 and PORT2 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
        {
            throw new OperationCanceledException();
        }
        ReportActivity("Performing THRU Calibration on Ports 12...");
        VNA.PerformPortThruCalibration(1, "12");
        if (isFourPort)
        {
            if (ShowExecMessage("Connect THRU between PORT1 and PORT3 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing THRU Calibration on Ports 13...");
            VNA.PerformPortThruCalibration(1, "13");
            if (ShowExecMessage("Connect THRU between PORT1 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing THRU Calibration on Ports 14...");
            VNA.PerformPortThruCalibration(1, "14");
            if (ShowExecMessage("Connect THRU between PORT2 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing THRU Calibration on Ports 24...");
            VNA.PerformPortThruCalibration(1, "24");
            if (ShowExecMessage("Connect THRU between PORT3 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing THRU Calibration on Ports 34...");
            VNA.PerformPortThruCalibration(1, "34");
            if (ShowExecMessage("Connect THRU between PORT2 and PORT3 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing THRU Calibration on Ports 23...");
            VNA.PerformPortThruCalibration(1, "23");
        }

        // Isolation is measured on the same pairs and in the same order as the thrus, with a load
        // on both ports of each pair.
        if (ShowExecMessage("Connect LOAD to PORT1 and PORT2 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
        {
            throw new OperationCanceledException();
        }
        ReportActivity("Performing Isolation Calibration on Ports 12...");
        VNA.PerformPortIsolationCalibration(1, "12");
        if (isFourPort)
        {
            if (ShowExecMessage("Connect LOAD between PORT1 and PORT3 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing Isolation Calibration on Ports 13...");
            VNA.PerformPortIsolationCalibration(1, "13");
            if (ShowExecMessage("Connect LOAD to PORT1 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing Isolation Calibration on Ports 14...");
            VNA.PerformPortIsolationCalibration(1, "14");
            if (ShowExecMessage("Connect LOAD to PORT2 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing Isolation Calibration on Ports 24...");
            VNA.PerformPortIsolationCalibration(1, "24");
            if (ShowExecMessage("Connect LOAD to PORT3 and PORT4 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing Isolation Calibration on Ports 34...");
            VNA.PerformPortIsolationCalibration(1, "34");
            if (ShowExecMessage("Connect LOAD to PORT2 and PORT3 of VNA", MsgBoxStyle.OkCancel, 0) == MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException();
            }
            ReportActivity("Performing Isolation Calibration on Ports 23...");
            VNA.PerformPortIsolationCalibration(1, "23");
        }

        //Calculation and save coefficients
        ReportActivity("Calculating and Saving Calibration Coefficients...");
        // Computes the error terms from all the measured standards. The calibration state read
        // next decides between pass and fail.
        VNA.CalculateAndSaveCalibrationCoefficients(1);

        ReportActivity("Checking Calibration Status...");
        InstrumentObject.State calStatus = VNA.GetCorrectionsCalibrationState(1);
        // Remove(0, 1) drops the first character of the enum's name before it is shown.
        ReportActivity("Returned Calibration Status = " + calStatus.ToString().Remove(0, 1) + "...");

        ReportActivity("Creating Directory for Cal File Storage...");
        // Called with true as the second argument here, while the characterization methods pass
        // false.
        VNA.MakeDirectory(smartCalDevFilePath, true);

        // Rebuilds every path segment except the last, which gives the parent of
        // smartCalDevFilePath. For example C:\Cal\Dev splits into C:, Cal and Dev and yields
        // C:\Cal, while a path with no backslash yields itself with a trailing backslash.
        string[] folderList = Strings.Split(smartCalDevFilePath, "\\");
        string Directory_Path = folderList[0] + "\\";
        for (int folderListCount = 1; folderListCount < folderList.Length - 1; folderListCount++)
        {
          Directory_Path = Path.Combine(Directory_Path, folderList[folderListCount]);
        }
        // The parent's existence is checked through DirectoryExists against the instrument, not
        // against the local PC.
        if (DirectoryExists(VNA, Directory_Path) == false)
        {
          throw new OperationCanceledException("Failed to create directory path (" + Directory_Path + ") on the device. Exit test...");
        }
        base.ProgressBar = 90;

        // Only a calibration whose state reads ON is saved and time-stamped. Otherwise no file is
        // written and the stamp is left unchanged, so the next run still compares against the
        // previous stamp.
        if(calStatus == InstrumentObject.State.ON)
        {
          ReportActivity("Saving DUT state with calibration applied to file on internal disk. Path and file name = " +  smartCalDevFilePath + "...");
          // Saved to the same path that was deleted at the start, so a stale file from an earlier
          // run cannot remain in its place.
          VNA.SaveCalibrationFile(smartCalDevFilePath);

          // The stamp is written after the save, so a save that throws never refreshes it. If
          // writing the stamp fails, the run ends as an error even though the calibration file was
          // saved.
          if(SetXtermCalibrationDate(portMessage) == false)
          {
            throw new OperationCanceledException("Requires a VNA Xterm_" + portMessage + " calibration...");
          }

          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
          measurementFileName = "Pass";
        }
        else
        {
          ReportActivity("Calibration is not 'ON', DUT state will not be saved to internal disk... Please investigate and repeat this test");
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
          measurementFileName = "Fail";
        }

        base.ProgressBar = 95;

        //save results into database
        SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode), Convert.ToDouble(functionReturnCode), measurementFileName, Convert.ToDouble(0), string.Empty, string.Empty, ref measurementRecords, false);
      }
      //handles the 'abort' from the user
      catch (ThreadAbortException)
      {
        // Abort and error paths skip SaveResultsIntoDatabase, which sits inside the try, so no
        // database record is written for them.
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
      }
      catch (Exception e)
      {
        ReportError(e.Message);
        // Any other exception ends here, including the OperationCanceledException raised by
        // operator cancels: the message is reported, the status becomes ERROR and no record is
        // saved.
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
      }
      finally
      {
        //return VNA to continuous sweep mode and close session
        ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
        // Set last so progress reads 100 on every exit path, including the early pass that
        // returned from inside the try.
        ProgressBar = 100;
      }

      //return the status appropriately
      return (int)functionReturnCode;
    }

    #endregion

    #region "SmartCal Correction"
    /// <summary>
    /// Run 4port SmartCal Process
    /// </summary>
    /// <returns></returns>
    public int SmartCalibration_4Port()
    {
      // Uses the same initial abort status as the manual calibration. The flag below records
      // whether the finally block must cancel the SmartCal run on the instrument.
      GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
      Rendalor_MS46000x VNA = null;
      // Set by the status evaluation and by both catch blocks. When it is true and an analyzer was
      // acquired, finally sends the abort, clears thru corrections and reads the status once.
      bool SetCorrectionECalAbortCal = false;

      try
      {
        base.ProgressBar = 1;

        //Retrieve values from specification database table
        DataRow specRow = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
        //verify the specification is defined on the server
        if (specRow == null)
          {throw new NullReferenceException("Failed to get test specifications from Database");}

        //Set the stimulus parameters for the test
        string[] stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
        // Eleven entries are required: expected point count, IF bandwidth, power, base wait in
        // seconds, orientation for ports 1-2 and for ports 3-4, discrete-list flag, save folder,
        // file-name input, preset settle time in ms and preset try count. The last two are read
        // only after the session is open, so a short list fails after OpenSession and then
        // triggers the abort sequence in finally.
        int checkPoints = Convert.ToInt32(stimulus[0].Trim());
        long measIFBW = Convert.ToInt64(stimulus[1].Trim());
        float measPower = Convert.ToSingle(stimulus[2].Trim());
        // Seconds. Used for the first fixed wait, scaled down for later thrus, and as the basis of
        // the polling limit.
        int maxWaitTime = Convert.ToInt32(stimulus[3].Trim());
        string fourportorientation_ports12 = Convert.ToString(stimulus[4].Trim());
        string fourportorientation_ports34 = Convert.ToString(stimulus[5].Trim());
        // When true, the database test points are counted and a discrete frequency list replaces
        // the start/stop sweep; when false, neither the table check nor the discrete list is used.
        bool checkMeasurements = Convert.ToBoolean(stimulus[6].Trim());
        string measurementPath = Convert.ToString(stimulus[7].Trim());
        string fileName = Convert.ToString(stimulus[8].Trim());

        base.ProgressBar += 3;

        //substep check measurement points
        if (checkMeasurements == true)
        {
          // define min/max frequencies
          decimal stopFrequencyMHz = new decimal(0);
          // Only the returned value is used here, as the upper bound for counting database points.
          decimal measMaxFreqGHz = GetFrequencyInHertz(ref stopFrequencyMHz, specRow, "StopFreq");

          DataTable dataTable = new DataTable();
          //get the required datapoints for this part
          if (adapter.GetTestPoints(ref dataTable, testID) == false)
          {
            ReportError("Failed to connect to Database and retrieve datapoint table.");
            throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
          }

          if (dataTable.Rows.Count == 0)
          {
            ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
            throw new NullReferenceException("No tests points available for test in database.");
          }

          List<decimal> dbCalFrequencyList = new List<decimal>();
          foreach (DataRow dbRow in dataTable.Rows)
          {
            var bsFreq = new decimal(0);
            // Each row's Parameter1 frequency is kept only if it does not exceed the stop
            // frequency. The kept values are divided by 1,000,000, but only the count of the list
            // is used afterwards.
            decimal dBCalFreqGHz = GetFrequencyInHertz(ref bsFreq, dbRow, "Parameter1");
            if (dBCalFreqGHz <= measMaxFreqGHz)
            {
              dbCalFrequencyList.Add(dBCalFreqGHz / 1000000);
            }
          }
          // Example: checkPoints 201 and 205 rows of which 4 lie above the stop frequency leaves
          // 201 and passes; only 3 above would leave 202 and cancel the run.
          if (checkPoints != dbCalFrequencyList.Count)
          {
            throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine +
                                                   "expected number of Points = " + checkPoints + " : DataTable Points = " + dbCalFrequencyList.Count);
          }
        }

        VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];
        ProgressBar += 3;

        ReportActivity("Opening VNA session...");
        // Opened with 900000 as the first argument, against 120000 in the manual calibration and
        // characterization methods.
        VNA.OpenSession(900000, false, true, true);

        ulong settleTimeMilliSec = Convert.ToUInt32(stimulus[9].Trim());
        ulong maxPresetSettleTries = Convert.ToUInt32(stimulus[10].Trim());
        // The conditional preset helper runs with the settle time and number of tries before the
        // plain Preset(false) below.
        PerformPresetWithCond(VNA, settleTimeMilliSec, maxPresetSettleTries);

        ReportActivity("Resetting VNA to default setup...");
        VNA.Preset(false);

        if(ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
          {throw new OperationCanceledException();}

        ProgressBar += 3;

        //get the calibration file name for this SmartCal module
        string smartCalFileInfo = string.Empty;
        // GetSmartCalFileName can replace fileName using information from the analyzer. The
        // returned name both forms calFilePath and is the text searched for in the error reported
        // after the delete.
        fileName = GetSmartCalFileName(VNA, fileName, out smartCalFileInfo);
        string calFilePath = Path.Combine(measurementPath, fileName);

        //Deleting Calibration incase one exits
        ReportActivity("Deleting existing calibration file: " + calFilePath + " if present...");
        VNA.ClearError();
        VNA.DeleteFile(calFilePath);
        string lastErrorMessage = VNA.GetSystemError();
        // As in the manual calibration, only an error text containing the file name counts as a
        // failed delete; other errors are ignored.
        if (lastErrorMessage.Contains(fileName))
        {
          throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + calFilePath + Environment.NewLine +
                                              "Manually delete this file and verify the folder is not write protected.");
        }

        ReportActivity("Setting VNA Sweep type to Linear ...");
        VNA.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

        ReportActivity("Clearing Service Log...");
        VNA.ClearServiceLog();

        //set start/stop frequencies or discrete list
        if (checkMeasurements == true)
        {
          DataTable discretePointsTable = new DataTable();
          GetSpecDataTable(adapter, ref discretePointsTable);
          // Discrete mode sends the spec table's Parameter1 frequencies with checkPoints as the
          // count; otherwise the spec row's start/stop range is used with checkPoints points.
          SetDUTDiscreteFrequencyList(VNA, specRow, discretePointsTable, 1, checkPoints, "Parameter1");
        }
        else
        {
          SetDUTStartStopFrequenciesDataPoints(VNA, specRow, 1, checkPoints);
        }

        //set power
        ProgressBar += 5;
        // All four ports get measPower. The fifth argument receives checkMeasurements, the
        // position where the manual calibration passes its segmented-sweep flag.
        SetDUTPower(VNA, 1, 1, measPower, checkMeasurements);
        SetDUTPower(VNA, 1, 2, measPower, checkMeasurements);
        SetDUTPower(VNA, 1, 3, measPower, checkMeasurements);
        SetDUTPower(VNA, 1, 4, measPower, checkMeasurements);

        //set IF Bandwidth
        SetDUTIFBW(VNA, measIFBW);

        //clear all existing cals
        ProgressBar += 2;
        ReportActivity("Clear All existing Thru Calibrations...");
        VNA.ClearThruCalibrationCorrection(1);

        //set SMARtcal4 mode
        ReportActivity("Set SmartCal method 4-Port = SMARtcal4...");
        // The method is set first, then the fixed 5 s pause runs before the read-back. The
        // read-back turns a method the instrument did not take into an ArgumentException and an
        // error result.
        VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR4);
        Thread.Sleep(5000); ProgressBar += 2;

        Rendalor_MS46000x.CalibrationMethod smartCalMethod = VNA.GetCorrectionCalibrationMethod(1);
        if (smartCalMethod != Rendalor_MS46000x.CalibrationMethod.SMAR4)
        { throw new ArgumentException("Incorrect SmartCal method returned. Expected 'SMAR4' the VNA returned: " + smartCalMethod); }

        ReportActivity("Set SmartCal type 4-Port = Full4...");
        // Sets port pair 12 to FULL1 through the four-port ECal call and then expects the overall
        // type to read FULL4; any other answer ends the run as an error.
        VNA.SetCorrectionEcalCalibrationPortType4port(1, "12", Rendalor_MS46000x.PortCalibrationType.FULL1);

        Rendalor_MS46000x.CalibrationType calType = VNA.GetCorrectionCalibrationType(1);
        if (calType != Rendalor_MS46000x.CalibrationType.FULL4)
        { throw new ArgumentException("Incorrect SmartCal port type returned. Expected 'FULL4' the VNA returned: " + calType); }

        ReportActivity("Set SmartCal auto orientation = OFF...");
        // Auto orientation is switched off and confirmed so that the orientations given in the
        // stimulus list are the ones applied.
        VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.OFF);
        InstrumentObject.State smartCalAutoOri = VNA.GetCorrectionEcalAutoOriUseState(1);
        if (smartCalAutoOri != InstrumentObject.State.OFF)
        {
          throw new ArgumentException("Incorrect SmartCal auto orientation detection state returned. Expected 'OFF' the VNA returned: " + smartCalAutoOri);
        }

        ReportActivity("Set SmartCal orientation = " + fourportorientation_ports12 + "," + fourportorientation_ports34 + "...");
        // Both stimulus strings must match EcalPortOrientationType names exactly, because
        // Enum.Parse without the ignore-case argument is case-sensitive; an unknown name throws
        // ArgumentException.
        VNA.SetCorrectionEcalPortOrientation4PortCal(1, (Rendalor_MS46000x.EcalPortOrientationType)Enum.Parse(typeof(Rendalor_MS46000x.EcalPortOrientationType), fourportorientation_ports12), (Rendalor_MS46000x.EcalPortOrientationType)Enum.Parse(typeof(Rendalor_MS46000x.EcalPortOrientationType), fourportorientation_ports34));
        string smartCalOri = string.Empty;
        smartCalOri = VNA.GetCorrectionEcalPortOrientation4PortCal(1);
        // The instrument's reply must equal both names joined by a single comma with no spaces,
        // for example A,B for the inputs A and B; any other reply fails the run.
        if (smartCalOri != fourportorientation_ports12 + "," + fourportorientation_ports34)
        {
          throw new ArgumentException("Incorrect SmartCal port orientation. Expected '" + fourportorientation_ports12 + "," + fourportorientation_ports34 + "' the VNA returned: " + smartCalOri);
        }

        //add the additional thru paths
        int[] extraThruPairs = new int[] { 13, 14, 23, 24 };
        // Declares pairs 13, 14, 23 and 24 one at a time with a 500 ms pause after each, before
        // the SmartCal sequence starts.
        for (int thruIndex = 0; thruIndex < extraThruPairs.Length; thruIndex++)
        {
          ReportActivity("Set SmartCal add thru = THR" + extraThruPairs[thruIndex] + "...");
          VNA.SetCorrectionThruPortPairType(1, extraThruPairs[thruIndex]);
          Thread.Sleep(500);
        }

        base.ProgressBar += 5;
        ReportActivity("Begin SmartCal sequence please wait...");
        // Starts the sequence and then waits maxWaitTime seconds before the first status poll.
        VNA.SetCorrectionEcalBeginCal(1);
        ReportActivity("Status waiting for thru number 1 of 6 to complete. Measurement time is approximately " + maxWaitTime + " Seconds...");
        Thread.Sleep(maxWaitTime * 1000);
        base.ProgressBar += 10;

        //loop to wait for status code
        bool continueWaiting = false;
        bool smartCalPassedTest = false;
        bool failOnTimeout = false;
        int smartCalSuccessCode = 0;
        int thruCount = 0;
        int waitingTries = 0;
        string failMessage = string.Empty;
        while (true)
        {
          // Codes as handled below: negative means nothing reported yet, 30, 32, 33, 34 and 35
          // mean a thru finished with more to come, 37 is handled as the last thru, 0 completes, 4
          // and 12 fail with their own messages, and any other value fails.
          smartCalSuccessCode = VNA.GetCorrectionEcalStatus(1);
          if (smartCalSuccessCode < 0)
          {
            //If no code back yet wait 1 sec before polling again- too quick of hits may hang instrument
            Thread.Sleep(1000);
          }
          if (smartCalSuccessCode == 30 || smartCalSuccessCode == 32 || smartCalSuccessCode == 33 ||
              smartCalSuccessCode == 34 || smartCalSuccessCode == 35 || smartCalSuccessCode == 37)
          {
            ReportActivity("Current measurment on thru number code " + smartCalSuccessCode + " is complete...");
          }
          // Counts polls since the last thru finished. With a 1 s sleep on each negative poll, the
          // limit of maxWaitTime*5 polls is roughly five times maxWaitTime in seconds; for example
          // 60 gives 300 polls.
          waitingTries = waitingTries + 1;
          if (waitingTries > Convert.ToInt32(maxWaitTime * 5))
          {
            failOnTimeout = true;
          }

          // While no code is back and the limit is not reached, the loop polls again. Once the
          // limit is hit, a negative code falls through to the final branch and is reported as a
          // timeout.
          if (smartCalSuccessCode < 0 && failOnTimeout == false)
          {
            continue;
          }

          // Code 37 is logged above but left out here because it ends the sequence in its own
          // branch.
          if (smartCalSuccessCode == 30 || smartCalSuccessCode == 32 || smartCalSuccessCode == 33 ||
              smartCalSuccessCode == 34 || smartCalSuccessCode == 35)
          {
            //a thru path is complete, continue with the next one
            thruCount = thruCount + 1;
            ReportActivity("Instruct Shockline to measure next thru...");
            // After the second intermediate thru, later waits shrink to 31 % of the base time,
            // rounded by Math.Round's default midpoint-to-even rule. For example 60 s becomes 19 s
            // (from 18.6) and 100 s becomes 31 s.
            if (thruCount == 2)
            {
              maxWaitTime = Convert.ToInt32(Math.Round(maxWaitTime * 0.31, 0));
            }
            ReportActivity("Status waiting for thru number " + (thruCount + 1) + " of 6 to complete. Measurement time is approximately " + maxWaitTime + " Seconds...");
            // Tells the instrument to measure the next thru, waits the possibly shortened time,
            // and resets the poll counter so each thru gets its own timeout window.
            VNA.SetCorrectionEcalContinueCal(1);
            Thread.Sleep(maxWaitTime * 1000);
            waitingTries = 0;
            continueWaiting = true;
          }
          else
          {
            continueWaiting = false;
            // A 0 after exactly five intermediate thrus passes. A 0 at any other count matches
            // none of the following checks and ends in the undefined-code message.
            if (smartCalSuccessCode == 0 && thruCount == 5)
            {
              smartCalPassedTest = true;
            }
            else if (smartCalSuccessCode == 4)
            {
              failMessage = "SmartCal not completed. Communication between VNA and SmartCal module lost";
              SetCorrectionECalAbortCal = true;
            }
            else if (smartCalSuccessCode == 12)
            {
              failMessage = "SmartCal not completed. Abort message detected";
              SetCorrectionECalAbortCal = true;
            }
            else if (smartCalSuccessCode == 37)
            {
              // Counts the final thru, waits maxWaitTime*250 ms, a quarter of the current wait,
              // and polls once more; for example 19 s gives 4750 ms. A pass needs 0 on that single
              // poll with six thrus counted.
              thruCount = thruCount + 1;
              Thread.Sleep(maxWaitTime * 250);
              smartCalSuccessCode = VNA.GetCorrectionEcalStatus(1);
              if (smartCalSuccessCode == 0 && thruCount == 6)
              {
                smartCalPassedTest = true;
              }
              else if (smartCalSuccessCode == 0)
              {
                failMessage = "SmartCal not completed. The thru code #37 was completed but insufficient number of thru's were measured. Expected 6 thru's actual measurement count = " + thruCount;
              }
              else
              {
                failMessage = "SmartCal not completed. Thru code #37 was completed but Shockline VNA never returned '0' value for fully complete Smartcal";
              }
              SetCorrectionECalAbortCal = true;
            }
            else
            {
              // Reached after the poll limit with a negative code, or with any code the earlier
              // checks did not match; failOnTimeout selects the message between these cases.
              if(failOnTimeout == true)
              {
                failMessage = "SmartCal timed out. One or more thru-paths could not be completed during the SmartCal sequence";
              }
              else
              {
                failMessage = "SmartCal did not complete. An undefined error code #" + smartCalSuccessCode + " was reported during the SmartCal sequence. The error code is not defined";
              }
              SetCorrectionECalAbortCal = true;
            }
          }

          // Progress is overwritten with 85 after the loop, so these increments only show while
          // the loop runs.
          base.ProgressBar += 10;
          if (continueWaiting == false)
          {
            break;
          }
        }

        Thread.Sleep(500);
        base.ProgressBar = 85;

        //save file
        InstrumentObject.State fileSaved;
        // Only a passing status loop saves the file. The calibration state read after saving, not
        // the loop result alone, decides the final status.
        if(smartCalPassedTest == true)
        {
          //saving calibration to disk
          ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + calFilePath);
          VNA.SaveCalibrationFile(calFilePath);
          Thread.Sleep(500);

          //check if correction state is on
          ReportActivity("Checking Calibration Status...");
          fileSaved = VNA.GetCorrectionsCalibrationState(1);
        }
        else
        {
          // Forced OFF so that the fail branch below reports failMessage.
          fileSaved = InstrumentObject.State.OFF;
        }
        base.ProgressBar = 90;

        ReportActivity("Returned Calibration Status = " + fileSaved.ToString().Remove(0, 1));

        //check if files saved
        string measurementFileName = string.Empty;
        if (fileSaved == InstrumentObject.State.ON)
        {
          ReportActivity("Successfully completed SmartCal and saved calibration file on ShockLine instrument...");
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
          measurementFileName = "Pass";
        }
        else
        {
          // failMessage stays empty when the loop passed but the state read after saving was not
          // ON.
          ReportError(failMessage);
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
          measurementFileName = "Fail";
        }

        base.ProgressBar = 95;

        DataTable measurementRecords = null;
        //save results into database
        SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode), Convert.ToDouble(functionReturnCode), measurementFileName, Convert.ToDouble(0), string.Empty, string.Empty, ref measurementRecords, false);
      }

      //handles the 'abort'
      catch (ThreadAbortException)
      {
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        SetCorrectionECalAbortCal = true;
      }
      catch (Exception e)
      {
        ReportError(e.Message);
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
        SetCorrectionECalAbortCal = true;
      }
      finally
      {
        //on error call the abort calibration
        if (SetCorrectionECalAbortCal && VNA != null)
        {
          // Sends the abort, clears thru corrections and reads the status once, discarding the
          // value. It runs only when the flag is set and an analyzer exists, and always before the
          // closing helper.
          VNA.SetCorrectionEcalAbortCal(1);
          Thread.Sleep(1);
          VNA.ClearThruCalibrationCorrection(1);
          Thread.Sleep(1);
          VNA.GetCorrectionEcalStatus(1);
        }
        //return VNA to continuous sweep mode and close session
        ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
        ProgressBar = 100;
      }

      //return the status appropriately
      return (int)functionReturnCode;
    }

    /// <summary>
    /// Run 2port SmartCal Process
    /// </summary>
    /// <returns></returns>
    public int SmartCalibration_2Port()
    {
      // Follows the 4-port SmartCal structure but waits for a single completion code instead of
      // per-thru codes, and offers an optional manual orientation step.
      GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
      Rendalor_MS46000x VNA = null;
      bool SetCorrectionECalAbortCal = false;

      try
      {
        base.ProgressBar = 1;

        //Retrieve values from specification database table
        DataRow specRow = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
        //verify the specification is defined on the server
        if (specRow == null)
          {throw new NullReferenceException("Failed to get test specifications from Database");}

        //Set the stimulus parameters for the test
        string[] stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
        // Eleven entries: points, IF bandwidth, power, wait in seconds, port 1-2 orientation,
        // discrete-list flag, manual-orientation flag, save folder, file-name input, settle time
        // and preset tries. From index 5 on, the order differs from the 4-port list.
        int checkPoints = Convert.ToInt32(stimulus[0].Trim());
        long measIFBW = Convert.ToInt64(stimulus[1].Trim());
        float measPower = Convert.ToSingle(stimulus[2].Trim());
        int maxWaitTime = Convert.ToInt32(stimulus[3].Trim());
        string twoportorientation_ports12 = Convert.ToString(stimulus[4].Trim());
        bool checkMeasurements = Convert.ToBoolean(stimulus[5].Trim());
        // When true, the session is closed while the operator sets the orientation on the
        // instrument's own screen and is then reopened.
        bool testModeIndicator = Convert.ToBoolean(stimulus[6].Trim());
        string measurementPath = Convert.ToString(stimulus[7].Trim());
        string fileName = Convert.ToString(stimulus[8].Trim());

        ProgressBar += 3;

        //substep check measurement points
        if (checkMeasurements == true)
        {
          // define min/max frequencies
          decimal stopFrequencyMHz = new decimal(0);
          decimal measMaxFreqGHz = GetFrequencyInHertz(ref stopFrequencyMHz, specRow, "StopFreq");

          DataTable dataTable = new DataTable();
          //get the required datapoints for this part
          if(adapter.GetTestPoints(ref dataTable, testID) == false)
          {
            ReportError("Failed to connect to Database and retrieve datapoint table.");
            throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
          }

          if(dataTable.Rows.Count == 0)
          {
            ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
            throw new NullReferenceException("No tests points available for test in database.");
          }

          List<decimal> dbCalFrequencyList = new List<decimal>();
          foreach (DataRow dbRow in dataTable.Rows)
          {
            var bsFreq = new decimal(0);
            decimal dBCalFreqGHz = GetFrequencyInHertz(ref bsFreq, dbRow, "Parameter1");
            if (dBCalFreqGHz <= measMaxFreqGHz)
            {
              dbCalFrequencyList.Add(dBCalFreqGHz / 1000000);
            }
          }
          if (checkPoints != dbCalFrequencyList.Count)
          {
            throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine +
                                                   "expected number of Points = " + checkPoints + " : DataTable Points = " + dbCalFrequencyList.Count);
          }
        }

        ProgressBar += 3;

        VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];
        ReportActivity("Opening VNA session...");
        VNA.OpenSession(900000, false, true, true);

        ulong settleTimeMilliSec = Convert.ToUInt32(stimulus[9].Trim());
        ulong maxPresetSettleTries = Convert.ToUInt32(stimulus[10].Trim());
        PerformPresetWithCond(VNA, settleTimeMilliSec, maxPresetSettleTries);

        ProgressBar += 3;

        //Reset Instrument to its default setting
        ReportActivity("Resetting VNA to default setup...");
        VNA.Preset(false);

        if(ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
          {throw new OperationCanceledException();}

        ProgressBar += 3;

        //get the calibration file name for this SmartCal module
        string smartCalFileInfo = string.Empty;
        fileName = GetSmartCalFileName(VNA, fileName, out smartCalFileInfo);
        string calFilePath = Path.Combine(measurementPath, fileName);

        //Deleting Calibration incase one exits
        ReportActivity("Deleting existing calibration file: " + calFilePath + " if present...");
        VNA.ClearError();
        VNA.DeleteFile(calFilePath);
        string lastErrorMessage = VNA.GetSystemError();
        if (lastErrorMessage.Contains(fileName))
        {
          throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + calFilePath + Environment.NewLine +
                                              "Manually delete this file and verify the folder is not write protected.");
        }

        ReportActivity("Clearing Service Log...");
        VNA.ClearServiceLog();

        ReportActivity("Setting VNA Sweep type to Linear ...");
        VNA.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

        //this section is for doing a complex smartCal
        VNA.SetTraceCount(1, 4);
        // Four traces are laid out as R2C2, and traces 3 and 4 are assigned S12 and S22 by parsing
        // those names into MeasurementParameter, which throws if the enum lacks either name.
        VNA.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R2C2);
        Thread.Sleep(200);
        VNA.SetMeasurementParameter(1, 3, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S12"));
        Thread.Sleep(200);
        VNA.SetMeasurementParameter(1, 4, (Rendalor_MS46000x.MeasurementParameter)Enum.Parse(typeof(Rendalor_MS46000x.MeasurementParameter), "S22"));
        Thread.Sleep(200);

        ProgressBar += 3;

        //set start/stop frequencies or discrete list
        if (checkMeasurements == true)
        {
          DataTable discretePointsTable = new DataTable();
          GetSpecDataTable(adapter, ref discretePointsTable);
          SetDUTDiscreteFrequencyList(VNA, specRow, discretePointsTable, 1, checkPoints, "Parameter1");
        }
        else
        {
          SetDUTStartStopFrequenciesDataPoints(VNA, specRow, 1, checkPoints);
        }

        //set power
        SetDUTPower(VNA, 1, 1, measPower, checkMeasurements);
        // Only ports 1 and 2 receive power here; checkMeasurements again fills the fifth argument.
        SetDUTPower(VNA, 1, 2, measPower, checkMeasurements);

        //set IF Bandwidth
        SetDUTIFBW(VNA, measIFBW);

        //clear all existing cals
        ProgressBar += 2;
        ReportActivity("Clear All existing Thru Calibrations...");
        VNA.ClearThruCalibrationCorrection(1);

        //set SMARtcal mode
        ReportActivity("Set SmartCal method 2-Port = SMARtcal...");
        // SMAR with FULL2 and their read-backs follow the same set-then-verify pattern as the
        // SMAR4 and FULL4 checks in the 4-port run.
        VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR);
        Thread.Sleep(5000); ProgressBar += 2;

        Rendalor_MS46000x.CalibrationMethod smartCalMethod = VNA.GetCorrectionCalibrationMethod(1);
        if (smartCalMethod != Rendalor_MS46000x.CalibrationMethod.SMAR)
        { throw new ArgumentException("Incorrect SmartCal method returned. Expected 'SMAR' the VNA returned: " + smartCalMethod); }

        ReportActivity("Set SmartCal method type 2-Port = Full2...");
        VNA.SetCorrectionCalibrationType(1, Rendalor_MS46000x.CalibrationType.FULL2);

        Rendalor_MS46000x.CalibrationType calType = VNA.GetCorrectionCalibrationType(1);
        if (calType != Rendalor_MS46000x.CalibrationType.FULL2)
        { throw new ArgumentException("Incorrect calibration type returned. Expected 'FULL2' the VNA returned: " + calType); }

        ReportActivity("Set SmartCal auto orientation = OFF...");
        VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.OFF);
        InstrumentObject.State smartCalAutoOri = VNA.GetCorrectionEcalAutoOriUseState(1);
        if (smartCalAutoOri != InstrumentObject.State.OFF)
        {
          throw new ArgumentException("Incorrect SmartCal auto orientation detection state returned. Expected 'OFF' the VNA returned: " + smartCalAutoOri);
        }

        ReportActivity("Set SmartCal orientation = " + twoportorientation_ports12 + "...");
        // The orientation is sent even in test mode, so the manual step below serves as the
        // operator's check on the instrument before the read-back.
        VNA.SetCorrectionEcalPortOrientation2PortCal(1, (Rendalor_MS46000x.EcalPortOrientationType)Enum.Parse(typeof(Rendalor_MS46000x.EcalPortOrientationType), twoportorientation_ports12));
        if (testModeIndicator == true)
        {
            ReportActivity("Closing device session");
            // The session is closed before the dialog, so no commands reach the instrument while
            // the operator works at its panel. Cancel throws before the session is reopened.
            VNA.CloseSession();
            if (ShowExecMessage("Manually set SmartCal port orientation on ShockLine VNA" + Environment.NewLine + Environment.NewLine + "1) On main menu bar select 'Calibration' Icon" + Environment.NewLine + "2) On 'Calibration [TR]' menu select 'Calibrate' Button" + Environment.NewLine + "3) On 'Calibrate' menu select 'SmartCal' Button" + Environment.NewLine + "4) On 'SmartCal' menu select '2-Port Cal' Button" + Environment.NewLine + "5) On 'SmartCal Setup' menu select 'Modify Cal Setup' Button" + Environment.NewLine + Environment.NewLine +
              "6) On 'Modify 2-Port SmartCal Setup Dialog' perform the tasks listed below" + Environment.NewLine + "     a) Verify 'Auto Sense Module Orientation Selection' (located at upper left)" + Environment.NewLine +
              "         is 'UnChecked' " + Environment.NewLine + Environment.NewLine + "     b) Under Port-Mapping (located at bottom left)" + Environment.NewLine +
              "         1) Set or verify 'VNA Port-1' is set to 'SmartCal Port-A'" + Environment.NewLine + "         2) Set or verify 'VNA Port-2' is set to 'SmartCal Port-B'",
             MsgBoxStyle.OkCancel, 0) ==
                MsgBoxResult.Cancel)
            {
                throw new OperationCanceledException("Set SmartCal Port Orientation Manually");
            }

            ReportActivity("Opening VNA session...");
            // Reopened with the same arguments as the first OpenSession of this method.
            VNA.OpenSession(900000, false, true, true);

        }

        var smartCalOri = VNA.GetCorrectionEcalPortOrientation2PortCal(1);
        // Convert.ToString on the returned enum gives its name, which must equal the stimulus text
        // exactly.
        if(Convert.ToString(smartCalOri) != twoportorientation_ports12)
        {
          throw new ArgumentException("Incorrect SmartCal port orientation. Expected '" + twoportorientation_ports12 + "' the VNA returned: " + smartCalOri);
        }

        ProgressBar += 2;
        ReportActivity("Begin SmartCal sequence please wait...");
        VNA.SetCorrectionEcalBeginCal(1);
        ReportActivity("Status waiting for SmartCal process to complete. Measurement time is approximately " + maxWaitTime + " Seconds...");
        // One wait of maxWaitTime seconds, then polling until a non-negative code arrives or the
        // poll limit is reached.
        Thread.Sleep(maxWaitTime * 1000);
        base.ProgressBar = 85;

        //while loop to wait for status code
        bool smartCalPassedTest = false;
        bool failOnTimeout = false;
        int smartCalSuccessCode = 0;
        uint waitingTries = 0;
        string failMessage = string.Empty;
        // Polls at least once and stops on any non-negative code or when tries exceed
        // maxWaitTime*5; for example 120 s allows 600 polls of about a second each while the code
        // stays negative.
        do
        {
          smartCalSuccessCode = VNA.GetCorrectionEcalStatus(1);
          if (smartCalSuccessCode < 0)
          {
            //If no code back yet wait 1 sec before polling again- too quick of hits may hang instrument
            Thread.Sleep(1000);
          }
          if (smartCalSuccessCode == 0)
          {
            ReportActivity("Sucess SmartCal is complete...");
          }
          waitingTries = waitingTries + 1;
          if (waitingTries > Convert.ToInt32(maxWaitTime * 5))
          {
            failOnTimeout = true;
          }

        }while(smartCalSuccessCode < 0 && failOnTimeout == false);

        // Unlike the 4-port run, a 0 here passes without any thru count.
        if (smartCalSuccessCode == 0)
        {
          smartCalPassedTest = true;
        }
        else if (smartCalSuccessCode == 4)
        {
          failMessage = "SmartCal not completed. Communication between VNA and SmartCal module lost";
          SetCorrectionECalAbortCal = true;
        }
        else if (smartCalSuccessCode == 12)
        {
          failMessage = "SmartCal not completed. Abort message detected";
          SetCorrectionECalAbortCal = true;
        }
        else
        {
          // A negative code after the limit is reported as a timeout; any positive code other than
          // 4 or 12 is reported as undefined.
          if(failOnTimeout == true)
          {
            failMessage = "SmartCal timed out. Full 2-Port calibration could not be completed in allotted time";
          }
          else
          {
            failMessage = "SmartCal did not complete. An undefined error code #" + smartCalSuccessCode + " was reported during the SmartCal sequence. The error code is not defined";
          }
          SetCorrectionECalAbortCal = true;
        }

        //save file
        InstrumentObject.State fileSaved;
        if(smartCalPassedTest == true)
        {
          //saving calibration to disk
          ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + calFilePath);
          VNA.SaveCalibrationFile(calFilePath);
          Thread.Sleep(500);

          //check if correction state is on
          ReportActivity("Checking Calibration Status...");
          // As in the 4-port run, the calibration state read after the save decides pass or fail.
          fileSaved = VNA.GetCorrectionsCalibrationState(1);
        }
        else
        {
          fileSaved = InstrumentObject.State.OFF;
        }
        base.ProgressBar = 90;


        ReportActivity("Returned Calibration Status = " + fileSaved.ToString().Remove(0, 1));

        //check if files saved
        string measurementFileName = String.Empty;
        if (fileSaved == InstrumentObject.State.ON)
        {
          ReportActivity("Successfully completed SmartCal and saved calibration file on ShockLine instrument...");
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
          measurementFileName = "Pass";
        }
        else
        {
          ReportError(failMessage);
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
          measurementFileName = "Fail";
        }

        base.ProgressBar = 95;

        DataTable measurementRecords = null;
        //save results into database
        SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode), Convert.ToDouble(functionReturnCode), measurementFileName, Convert.ToDouble(0), string.Empty, string.Empty, ref measurementRecords, false);

      }

      //handles the 'abort' from the user
      catch (ThreadAbortException)
      {
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        SetCorrectionECalAbortCal = true;
      }
      catch (Exception e)
      {
        ReportError(e.Message);
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
        SetCorrectionECalAbortCal = true;
      }
      finally
      {
        //on error call the abort calibration
        if (SetCorrectionECalAbortCal && VNA != null)
        {
          // Same abort sequence as in the 4-port method, guarded by the same flag and null check.
          VNA.SetCorrectionEcalAbortCal(1);
          Thread.Sleep(1);
          VNA.ClearThruCalibrationCorrection(1);
          Thread.Sleep(1);
          VNA.GetCorrectionEcalStatus(1);
        }
        //return VNA to continuous sweep mode and close session
        ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
        ProgressBar = 100;
      }

      //return the status appropriately
      return (int)functionReturnCode;
    }

    /// <summary>
    /// Run 1port SmartCal Process
    /// </summary>
    /// <returns></returns>
    public int SmartCalibration_1Port()
    {
      // Single-port variant: one trace, power on port 1 only, port type FULL1 on port 1 with
      // method SMAR1, and no orientation step.
      GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
      Rendalor_MS46000x VNA = null;
      bool SetCorrectionECalAbortCal = false;

      try
      {
        base.ProgressBar = 1;

        //Retrieve values from specification database table
        DataRow specRow = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
        //verify the specification is defined on the server
        if (specRow == null)
          {throw new NullReferenceException("Failed to get test specifications from Database");}

        //Set the stimulus parameters for the test
        string[] stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
        // Same eleven-entry layout as the 2-port list except index 4, which is read here as
        // onePortCalType.
        int checkPoints = Convert.ToInt32(stimulus[0].Trim());
        long measIFBW = Convert.ToInt64(stimulus[1].Trim());
        float measPower = Convert.ToSingle(stimulus[2].Trim());
        int maxWaitTime = Convert.ToInt32(stimulus[3].Trim());
        string onePortCalType = Convert.ToString(stimulus[4].Trim());
        bool checkMeasurements = Convert.ToBoolean(stimulus[5].Trim());
        bool testModeIndicator = Convert.ToBoolean(stimulus[6].Trim());
        string measurementPath = Convert.ToString(stimulus[7].Trim());
        string fileName = Convert.ToString(stimulus[8].Trim());

        ProgressBar += 3;

        //substep check measurement points
        if (checkMeasurements == true)
        {
          // define min/max frequencies
          decimal stopFrequencyMHz = new decimal(0);
          decimal measMaxFreqGHz = GetFrequencyInHertz(ref stopFrequencyMHz, specRow, "StopFreq");

          DataTable dataTable = new DataTable();
          //get the required datapoints for this part
          if (adapter.GetTestPoints(ref dataTable, testID) == false)
          {
            ReportError("Failed to connect to Database and retrieve datapoint table.");
            throw new NullReferenceException("Failed to connect to Database and retrieve datapoint table.");
          }

          if (dataTable.Rows.Count == 0)
          {
            ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.");
            throw new NullReferenceException("No tests points available for test in database.");
          }

          List<decimal> dbCalFrequencyList = new List<decimal>();
          foreach (DataRow dbRow in dataTable.Rows)
          {
            var bsFreq = new decimal(0);
            decimal dBCalFreqGHz = GetFrequencyInHertz(ref bsFreq, dbRow, "Parameter1");
            if (dBCalFreqGHz <= measMaxFreqGHz)
            {
              dbCalFrequencyList.Add(dBCalFreqGHz / 1000000);
            }
          }
          if (checkPoints != dbCalFrequencyList.Count)
          {
            throw new OperationCanceledException("Number of data points in table from database and expected number of data points do not match." + Environment.NewLine +
                                                   "expected number of Points = " + checkPoints + " : DataTable Points = " + dbCalFrequencyList.Count);
          }
        }

        ProgressBar += 3;

        VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

        ReportActivity("Opening VNA session...");
        VNA.OpenSession(900000, false, true, true);

        ulong settleTimeMilliSec = Convert.ToUInt32(stimulus[9].Trim());
        ulong maxPresetSettleTries = Convert.ToUInt32(stimulus[10].Trim());
        PerformPresetWithCond(VNA, settleTimeMilliSec, maxPresetSettleTries);

        ProgressBar += 3;

        //Reset Instrument to its default setting
        ReportActivity("Resetting VNA to default setup...");
        VNA.Preset(false);

        if(ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel) == MsgBoxResult.Cancel)
          {throw new OperationCanceledException();}

        ProgressBar += 3;

        //get the calibration file name for this SmartCal module
        string smartCalFileInfo = string.Empty;
        fileName = GetSmartCalFileName(VNA, fileName, out smartCalFileInfo);
        string calFilePath = Path.Combine(measurementPath, fileName);

        //Deleting Calibration incase one exits
        ReportActivity("Deleting existing calibration file: " + calFilePath + " if present...");
        VNA.ClearError();
        VNA.DeleteFile(calFilePath);
        string lastErrorMessage = VNA.GetSystemError();
        if (lastErrorMessage.Contains(fileName))
        {
          throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + calFilePath + Environment.NewLine +
                                              "Manually delete this file and verify the folder is not write protected.");
        }

        ReportActivity("Clearing Service Log...");
        VNA.ClearServiceLog();

        ReportActivity("Setting VNA Sweep type to Linear ...");
        VNA.SetSweepType(1, Rendalor_MS46000x.SweepType.LINear);

        VNA.SetTraceCount(1, 1);
        // One trace in an R1C1 layout replaces the default display before the frequency setup.
        VNA.SetTraceDisplayLayout(1, Rendalor_MS46000x.DisplayLayout.R1C1);
        Thread.Sleep(200);

        ProgressBar += 3;

        //set start/stop frequencies or discrete list
        if (checkMeasurements == true)
        {
          DataTable discretePointsTable = new DataTable();
          GetSpecDataTable(adapter, ref discretePointsTable);
          SetDUTDiscreteFrequencyList(VNA, specRow, discretePointsTable, 1, checkPoints, "Parameter1");
        }
        else
        {
          SetDUTStartStopFrequenciesDataPoints(VNA, specRow, 1, checkPoints);
        }

        //set power
        SetDUTPower(VNA, 1, 1, measPower, checkMeasurements);

        //set IF Bandwidth
        SetDUTIFBW(VNA, measIFBW);

        //clear all existing cals
        ProgressBar += 2;
        ReportActivity("Clear All existing Thru Calibrations...");
        VNA.ClearThruCalibrationCorrection(1);

        //set 1-Port SMARtcal mode
        ReportActivity("Set SmartCal method 1-Port SMARtcal...");
        // The port type is set before the method, and only the method is read back afterwards;
        // this run has no calibration-type check.
        VNA.SetCorrectionPortCalibrationType(1, "1", Rendalor_MS46000x.PortCalibrationType.FULL1);
        VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR1);
        Thread.Sleep(5000); ProgressBar += 2;

        Rendalor_MS46000x.CalibrationMethod smartCalMethod = VNA.GetCorrectionCalibrationMethod(1);
        if (smartCalMethod != Rendalor_MS46000x.CalibrationMethod.SMAR1)
        { throw new ArgumentException("Incorrect SmartCal method returned. Expected 'SMAR1' the VNA returned: " + smartCalMethod); }

        ReportActivity("Set SmartCal auto orientation = OFF...");
        VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.OFF);
        InstrumentObject.State smartCalAutoOri = VNA.GetCorrectionEcalAutoOriUseState(1);
        if (smartCalAutoOri != InstrumentObject.State.OFF)
        {
          throw new ArgumentException("Incorrect SmartCal auto orientation detection state returned. Expected 'OFF' the VNA returned: " + smartCalAutoOri);
        }

        ProgressBar += 2;
        ReportActivity("Begin SmartCal sequence please wait...");
        VNA.SetCorrectionEcalBeginCal(1);
        ReportActivity("Status waiting for SmartCal process to complete. Measurement time is approximately " + maxWaitTime + " Seconds...");
        Thread.Sleep(maxWaitTime * 1000);
        ProgressBar = 85;

        //while loop to wait for status code
        bool smartCalPassedTest = false;
        bool failOnTimeout = false;
        int smartCalSuccessCode = 0;
        uint waitingTries = 0;
        string failMessage = string.Empty;
        // Same polling rule as the 2-port run: at least one poll, ending on a non-negative code or
        // after maxWaitTime*5 polls.
        do
        {
          smartCalSuccessCode = VNA.GetCorrectionEcalStatus(1);
          if (smartCalSuccessCode < 0)
          {
            //If no code back yet wait 1 sec before polling again- too quick of hits may hang instrument
            Thread.Sleep(1000);
          }
          if (smartCalSuccessCode == 0)
          {
            ReportActivity("Sucess SmartCal is complete...");
          }
          waitingTries = waitingTries + 1;
          if (waitingTries > Convert.ToInt32(maxWaitTime * 5))
          {
            failOnTimeout = true;
          }
        }while(smartCalSuccessCode < 0 && failOnTimeout == false);

        // A 0 passes and 4 or 12 fail with their own messages; everything else fails as a timeout
        // or an undefined code.
        if (smartCalSuccessCode == 0)
        {
          smartCalPassedTest = true;
        }
        else if (smartCalSuccessCode == 4)
        {
          failMessage = "SmartCal not completed. Communication between VNA and SmartCal module lost";
          SetCorrectionECalAbortCal = true;
        }
        else if (smartCalSuccessCode == 12)
        {
          failMessage = "SmartCal not completed. Abort message detected";
          SetCorrectionECalAbortCal = true;
        }
        else
        {
          if(failOnTimeout == true)
          {
            failMessage = "SmartCal timed out. Full 1-Port calibration could not be completed in allotted time";
          }
          else
          {
            failMessage = "SmartCal did not complete. An undefined error code #" + smartCalSuccessCode + " was reported during the SmartCal sequence. The error code is not defined";
          }
          SetCorrectionECalAbortCal = true;
        }

        //save file
        InstrumentObject.State fileSaved;
        if(smartCalPassedTest == true)
        {
          //saving calibration to disk
          ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + calFilePath);
          VNA.SaveCalibrationFile(calFilePath);
          Thread.Sleep(500);

          //check if correction state is on
          ReportActivity("Checking Calibration Status...");
          fileSaved = VNA.GetCorrectionsCalibrationState(1);
        }
        else
        {
          fileSaved = InstrumentObject.State.OFF;
        }
        ProgressBar = 90;

        ReportActivity("Returned Calibration Status = " + fileSaved.ToString().Remove(0, 1));

        //check if files saved
        string measurementFileName = String.Empty;
        if (fileSaved == InstrumentObject.State.ON)
        {
          ReportActivity("Successfully completed SmartCal and saved calibration file on ShockLine instrument...");
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
          measurementFileName = "Pass";
        }
        else
        {
          ReportError(failMessage);
          functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
          measurementFileName = "Fail";
        }

        ProgressBar = 95;

        DataTable measurementRecords = null;
        //save results into database
        SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode), Convert.ToDouble(functionReturnCode), measurementFileName, Convert.ToDouble(0), string.Empty, string.Empty, ref measurementRecords, false);

      } //try

      //handles the 'abort' from the user
      catch (ThreadAbortException)
      {
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        SetCorrectionECalAbortCal = true;
      }
      catch (Exception e)
      {
        ReportError(e.Message);
        functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
        SetCorrectionECalAbortCal = true;
      }
      finally
      {
        //on error call the abort calibration
        if (SetCorrectionECalAbortCal && VNA != null)
        {
          // Same abort sequence as the other SmartCal methods.
          VNA.SetCorrectionEcalAbortCal(1);
          Thread.Sleep(1);
          VNA.ClearThruCalibrationCorrection(1);
          Thread.Sleep(1);
          VNA.GetCorrectionEcalStatus(1);
        }
        //return VNA to continuous sweep mode and close session
        ReturnVNAToContinuousSweepCloseDUTSession(ref VNA, 1);
        ProgressBar = 100;
      }

      //return the status appropriately
      return (int)functionReturnCode;
    }

    #endregion

    #region "AutoBot Characterization"
    /// <summary>
    /// Run 2port characterization
    /// </summary>
    /// <returns></returns>
    public int AutoBot_Characterization()
    {
        // Characterizes the module reported by GetAutobotModelConnectorOptionAndSerialNumber on
        // top of a recalled term calibration. It requires a recent manual term-calibration stamp,
        // names the output file from the module data, runs the instrument's characterization,
        // saves the result on the instrument and copies it to the PC for the database record.
        GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        Rendalor_MS46000x VNA = null;
        try
        {
            base.ProgressBar = 1;

            //Retrieve values from specification database table
            DataRow specRow = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
            //verify the specification is defined on the server
            if (specRow == null)
            { throw new NullReferenceException("Failed to get test specifications from Database"); }

            //Set the stimulus parameters for the test
            string[] stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
            // Entries 0 and 1 of the stimulus list are not read here; indexes 2 to 11 must exist
            // or the run ends as an error.
            string measCalFileLocation = Convert.ToString(stimulus[2].Trim());
            string measurementDatFileLocation = Convert.ToString(stimulus[3].Trim());
            string measurementDatFileName = Convert.ToString(stimulus[4].Trim());
            string localKitFilesLocation = Convert.ToString(stimulus[5].Trim());
            string termCalCalFileName = Convert.ToString(stimulus[6].Trim());
            // This entry and the next are parsed as port orientation names further down.
            string characTime = Convert.ToString(stimulus[7].Trim());
            string fileName = Convert.ToString(stimulus[8].Trim());
            // Passed to GetECalStatus as the upper bound on polling time.
            int waitTimeForCharacterization = Convert.ToInt32(stimulus[9].Trim()); //minutes
            bool autoSenseModule = Convert.ToBoolean(stimulus[10].Trim());
            int validationTimeMins = Convert.ToInt32(stimulus[11].Trim());

            //check if last list of cal steps were completed in desired time period ###############
            base.ProgressBar = 5;

            //set port type message
            string portMessage = "2Port";
            // The stamp file is chosen from the term calibration file name: any name containing
            // 4PORT in any case selects the four-port stamp.
            if (termCalCalFileName.ToUpper(locale).Contains("4PORT"))
            { portMessage = "4Port"; }

            // Here a needed calibration (true) stops the test before the prompt or any instrument
            // access, so a manual term calibration must have succeeded within validationTimeMins.
            if (ValidateXtermCalibrationDate(validationTimeMins, portMessage) == true)
            {
                throw new OperationCanceledException("Requires a VNA term calibration");
            }

            //Verify tool will not be used without permission
            if ((ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel)) == MsgBoxResult.Cancel)
            { throw new OperationCanceledException(); }

            VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];
            ReportActivity("Opening DUT session...");
            VNA.OpenSession(120000, false, true, true);
            ReportActivity("Resetting DUT to default setup...");
            VNA.Preset(false);
            base.ProgressBar += 5;

            //this section gets model information. fills in the rest of filenames and prepares to check devices
            string[] modelData = null;
            //gets smart cal file information
            if (VNA.GetAutobotModelConnectorOptionAndSerialNumber(1, ref modelData) == false)
            {
                // A false return from the model query ends the run as an error whose message lists
                // the connection checks.
                throw new OperationCanceledException("No DUT detected..." + Environment.NewLine +
                                                     "Please check communications.." + Environment.NewLine + "1) Check if the device (USB) is connected to VNA." + Environment.NewLine +
                                                     "Please recheck connections and re-start the VNA applicaton");
            }
            //build the characterization file name
            string dutModel = modelData[0].ToString() + "_" + modelData[1].ToString() + measurementDatFileName;
            // Example: model data M and C, stimulus name X and analyzer serial 5 give dutModel
            // M_CX and the file M_CX5_Characterization.acd.
            measurementDatFileName = modelData[0].ToString() + "_" + modelData[1].ToString() + measurementDatFileName + VNA.SerialNumber.ToString() + "_Characterization.acd";
            // The four-port decision comes from the module's model text, not from the term
            // calibration file name that chose portMessage.
            bool dutIs4Port = modelData[0].Contains("MN254");
            base.ProgressBar += 10;

            //check if directory exists
            if (DirectoryExists(VNA, measCalFileLocation) == false)
            {
                //this directory does not exist and needs to be created
                ReportActivity(measCalFileLocation.ToString() + " Directory not found on VNA..." + Environment.NewLine + "Creating " + measCalFileLocation.ToString() + " Directory...");
                VNA.MakeDirectory(measCalFileLocation, false);
            }

            //delete existing characterization files of this product type
            string fileNameRequstFilter = Path.Combine(measCalFileLocation, dutModel + "*.acd");
            ReportActivity("Deleting existing characterization file: " + measurementDatFileName + " if present...");
            VNA.ClearError();
            // Deletes with a wildcard, so every .acd whose name starts with dutModel is removed
            // whatever serial it carries. Only an error mentioning the full new file name cancels
            // the run.
            VNA.DeleteFile(fileNameRequstFilter);
            string lastErrorMessage = VNA.GetSystemError();
            if (lastErrorMessage.Contains(measurementDatFileName))
            {
                throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + measurementDatFileName + Environment.NewLine +
                                                      "Manually delete this file and verify the folder is not write protected.");
            }
            base.ProgressBar += 10;

            //recall the term calibration and verify it is applied
            this.ReportActivity("Setting DUT for Characterization...");
            string termCalTranferLocation = (Path.Combine(localKitFilesLocation, termCalCalFileName));
            // Recalls the term calibration from localKitFilesLocation joined with the stimulus
            // file name. Its state must read ON, or the operator is told and the run is cancelled.
            VNA.RecallCalibrationFile(termCalTranferLocation);
            base.ProgressBar += 5;

            string portType = dutIs4Port ? "SMARtcal4" : "SMARtcal";
            // portCalConfig only labels the messages; the decision itself rests on dutIs4Port.
            string portCalConfig = dutIs4Port ? "X" : "12";
            ReportActivity(("Checking " + portCalConfig + " Term Calibration Status..."));
            InstrumentObject.State calState = VNA.GetCorrectionsCalibrationState(1);
            if (calState == InstrumentObject.State.ON)
            {
                ReportActivity("Successfully recalled " + portCalConfig + " term calibrated instrument state from location: "
                                                                  + termCalTranferLocation + "..." + Environment.NewLine + portCalConfig + " Term Calibration is applied.");
            }
            else
            {
                ShowExecMessage("DUT reported calibration state as OFF. Please make sure the " + portCalConfig + " term calibration has been run on this instrument", MsgBoxStyle.OkOnly, 0);
                throw new OperationCanceledException("Calibration is not applied please run " + portCalConfig + " term calibration on this instrument");
            }
            base.ProgressBar += 5;

            // Setting DUT for Autobot characterization
            this.ReportActivity("Set calibration method to " + portType + "...");
            if (dutIs4Port)
            { VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR4); }
            else
            { VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR); }

            //checking the setup is done correctly
            this.ReportActivity("Checking Calibration method...");
            Rendalor_MS46000x.CalibrationMethod methChk = VNA.GetCorrectionCalibrationMethod(1);
            // Reads the method back and compares it with the one matching dutIs4Port; a mismatch
            // cancels the run.
            if (methChk != (dutIs4Port ? Rendalor_MS46000x.CalibrationMethod.SMAR4 : Rendalor_MS46000x.CalibrationMethod.SMAR))
            {
                this.ReportActivity("Failed to set DUT SmartCal mode...");
                throw new OperationCanceledException("Failed to set DUT SmartCal mode...");
            }
            base.ProgressBar += 5;

            //Set autosense 
            this.ReportActivity("Set AutoSense to : " + (autoSenseModule == true ? "ON" : "OFF"));
            // AutoSense follows the stimulus flag. Its read-back only reports the state and never
            // fails the run.
            if (autoSenseModule == true)
            { VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.ON); }
            else
            { VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.OFF); }

            this.ReportActivity("Checking AutoSense state...");
            var autoStatusChk = VNA.GetCorrectionEcalAutoOriUseState(1);
            if (autoStatusChk == InstrumentObject.State.OFF)
            { this.ReportActivity("AutoSense turned OFF..."); }
            else
            { this.ReportActivity("AutoSense turned ON..."); }
            base.ProgressBar += 10;

            //Parse port orientation strings and Set the orientation
            Rendalor_MS46000x.EcalPortOrientationType port12orentation;
            Rendalor_MS46000x.EcalPortOrientationType port34orentation;
            // The TryParse results are ignored. An unparsable name leaves the variable at the
            // enum's default value, which is then sent and also used in the check below.
            Enum.TryParse(characTime, out port12orentation);
            Enum.TryParse(fileName, out port34orentation);
            if (dutIs4Port)
            {
                this.ReportActivity("Set Autobot module orientation to : " + port12orentation.ToString() + "," + port34orentation.ToString());
                VNA.SetCorrectionEcalPortOrientation4PortCal(1, port12orentation, port34orentation);
            }
            else
            {
                this.ReportActivity("Set Autobot module orientation to : " + port12orentation.ToString());
                VNA.SetCorrectionEcalPortOrientation2PortCal(1, port12orentation);
            }

            //Checking port orientation set correctly
            this.ReportActivity("Checking DUT port orientation...");
            string port12OrentationStringCheck = string.Empty;
            if (dutIs4Port)
            {
                port12OrentationStringCheck = VNA.GetCorrectionEcalPortOrientation4PortCal(1);
                // The four-port check uses Contains, so the reply only needs to include the joined
                // pair; the two-port check below needs an exact enum match.
                if (port12OrentationStringCheck.Contains(port12orentation.ToString() + "," + port34orentation.ToString()) == true)
                { this.ReportActivity("Reported DUT module orientation..." + port12OrentationStringCheck.ToString()); }
                else
                {
                    throw new ArgumentException("Incorrect DUT port orientation :  " + port12OrentationStringCheck.ToString() + Environment.NewLine +
                                               "Expected values : " + port12orentation.ToString() + "," + port34orentation.ToString());
                }
            }

            else
            {
                Rendalor_MS46000x.EcalPortOrientationType port12OrentationStringCheck2 = VNA.GetCorrectionEcalPortOrientation2PortCal(1);
                if (port12OrentationStringCheck2.Equals(port12orentation) == true)
                { this.ReportActivity("Reported DUT module orientation..." + port12OrentationStringCheck2.ToString()); }
                else
                {
                    throw new ArgumentException("Incorrect DUT port orientation :  " + port12OrentationStringCheck2.ToString() + Environment.NewLine +
                                               "Expected values : " + port12orentation.ToString());
                }
            }
            base.ProgressBar += 10;

            //force IF Gain low for A/D processing- allows the higher powers without automatic low IFGain error
            this.ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
            VNA.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);
            Thread.Sleep(500);

            //Begin characterization
            this.ReportActivity("Begin DUT Characterization..." + Environment.NewLine +
                                "Please note that the Characterization takes " + waitTimeForCharacterization.ToString() + " minutes to complete.");
            // After a 5 s pause GetECalStatus polls until a code arrives or
            // waitTimeForCharacterization minutes pass. Any result other than 0 is thrown with its
            // message and ends the run as an error.
            VNA.SetCorrectionEcalBeginCharacterization(1);

            Thread.Sleep(5000);
            string exitMessage = "";
            this.ReportActivity("Check ECAL status...");
            int ecalState = GetECalStatus(VNA, waitTimeForCharacterization, ref exitMessage);

            //did it pass/fail?
            if (ecalState != 0)
            { throw new ArgumentException(exitMessage); }
            base.ProgressBar += 10;

            //a catalog request is performed on the expected dest dir
            if (DirectoryExists(VNA, measCalFileLocation) == false)
            {
                throw new OperationCanceledException("Check directory path (" + measCalFileLocation + ") on the device failed. Exit test...");
            }

            string characterizationFileAndPath = Path.Combine(measCalFileLocation, measurementDatFileName);
            this.ReportActivity("Saving Calibration data to file on internal disk. Location and file name = " + characterizationFileAndPath);
            VNA.SaveCalibrationFile(characterizationFileAndPath);

            //verify state file is stored on vna internal disk
            this.ReportActivity("Checking Calibration Status...");
            // calState is reused from the recall check and now holds the state after the save,
            // which decides pass or fail.
            calState = VNA.GetCorrectionsCalibrationState(1);
            base.ProgressBar += 10;
            this.ReportActivity("Returned Calibration Status = " + calState.ToString().Remove(0, 1));

            //Save Fail/Pass results to DB
            string measurementFileName = string.Empty;
            if (calState == InstrumentObject.State.ON)
            {
                functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
                measurementFileName = "Pass";
            }
            else
            {
                functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
                measurementFileName = "Fail";
            }
            base.ProgressBar += 5;
            DataTable measurementRecords = null;

            //prepare the local measurement directory
            string measurementFilePath = string.Empty;
            // The local folder is created if missing. If it exists, every .acd file in it is
            // deleted first, not only those of this module.
            if (!Directory.Exists(measurementDatFileLocation))
            {
                this.ReportActivity(measurementDatFileLocation.ToString() + " Directory not found..." + Environment.NewLine +
                                    "Creating " + measurementDatFileLocation.ToString() + " Directory...");
                Directory.CreateDirectory(measurementDatFileLocation);
            }
            else
            {
                DirectoryInfo dirInfo = new DirectoryInfo(measurementDatFileLocation);
                foreach (FileInfo oldFile in dirInfo.GetFiles("*.acd"))
                {
                    oldFile.Delete();
                }
            }
            base.ProgressBar += 5;

            //copy the characterization file from the device to the measurement directory
            characterizationFileAndPath = Path.Combine(measCalFileLocation, measurementDatFileName);
            measurementFilePath = Path.Combine(measurementDatFileLocation, measurementDatFileName);
            // Copies the instrument file to the PC. The PC path is then passed to
            // SaveResultsIntoDatabase as the file to store, together with the analyzer serial.
            VNA.GetFileTransfer(VNA, characterizationFileAndPath, measurementFilePath, true);

            this.ReportActivity("Storing Characterization data to measurement file...");
            // base.measurementFileName is the inherited member, separate from the local Pass/Fail
            // string of the same name; an existing file at that inherited path is deleted before
            // the save.
            if (File.Exists(base.measurementFileName) == true)
            { File.Delete(base.measurementFileName); }

            //finally save the results to the db
            this.ReportActivity("Save measurement file to database...");
            SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode),
                                    Convert.ToDouble(functionReturnCode),
                                    measurementFileName,
                                    Convert.ToDouble(0),
                                    "VNA s/n:" + VNA.SerialNumber.ToString(),
                                    measurementFilePath,
                                    ref measurementRecords,
                                    false);

        }
        //handles the 'abort' from the user
        catch (ThreadAbortException)
        {
            // Abort and error paths skip the local copy and the database record. The finally block
            // still closes through TurnOffVnaAndClose rather than the helper the calibration
            // methods use.
            functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        }
        catch (Exception e)
        {
            ReportError(e.Message);
            functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
        }
        finally
        {
            //return VNA to continuous sweep mode and close session
            TurnOffVnaAndClose(ref VNA, 1);
            ProgressBar = 100;
        }

        //return the status appropriately
        return (int)functionReturnCode;
    }

    /// <summary>
    /// Run 1port characterization
    /// </summary>
    /// <returns></returns>
    public int AutoBot_Characterization_1Port()
    {
        // Runs the same steps as AutoBot_Characterization with the same stimulus indexes and
        // checks. Only the activity and error texts differ, and it still branches on dutIs4Port
        // from the module's model text.
        GenericTestClass.ReturnCode functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        Rendalor_MS46000x VNA = null;
        try
        {
            base.ProgressBar = 1;

            //Retrieve values from specification database table
            DataRow specRow = base.GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter");
            //verify the specification is defined on the server
            if (specRow == null)
            { throw new NullReferenceException("Failed to get test specifications from Database"); }

            //Set the stimulus parameters for the test
            string[] stimulus = Strings.Split(specRow["Stimulas"].ToString(), ",");
            string measCalFileLocation = Convert.ToString(stimulus[2].Trim());
            string measurementDatFileLocation = Convert.ToString(stimulus[3].Trim());
            string measurementDatFileName = Convert.ToString(stimulus[4].Trim());
            string localKitFilesLocation = Convert.ToString(stimulus[5].Trim());
            string termCalCalFileName = Convert.ToString(stimulus[6].Trim());
            string characTime = Convert.ToString(stimulus[7].Trim());
            string fileName = Convert.ToString(stimulus[8].Trim());
            int waitTimeForCharacterization = Convert.ToInt32(stimulus[9].Trim()); //minutes
            bool autoSenseModule = Convert.ToBoolean(stimulus[10].Trim());
            int validationTimeMins = Convert.ToInt32(stimulus[11].Trim());

            //check if last list of cal steps were completed in desired time period ###############
            //Time is in minutes
            base.ProgressBar = 5;

            //set port type message
            string portMessage = "2Port";
            if (termCalCalFileName.ToUpper(locale).Contains("4PORT"))
            { portMessage = "4Port"; }

            // As in the 2-port characterization, a stamp older than validationTimeMins cancels the
            // run before the prompt or any analyzer access.
            if (ValidateXtermCalibrationDate(validationTimeMins, portMessage) == true)
            {
                throw new OperationCanceledException("Requires a VNA term calibration");
            }

            //Verify tool will not be used without permission
            if ((ShowTestPrompt(Convert.ToUInt32(1), MsgBoxStyle.OkCancel)) == MsgBoxResult.Cancel)
            { throw new OperationCanceledException(); }

            VNA = (Rendalor_MS46000x)VectorNetworkAnalyzerFactory.GetVectorNetworkAnalyzers(assets, 1)[0];

            ReportActivity("Opening DUT session...");
            VNA.OpenSession(120000, false, true, true);

            ReportActivity("Resetting DUT to default setup...");
            VNA.Preset(false);
            base.ProgressBar += 5;

            //this section gets model information. fills in the rest of filenames and prepares to check devices
            string[] modelData = null;
            //gets smart cal file information
            if (VNA.GetAutobotModelConnectorOptionAndSerialNumber(1, ref modelData) == false)
            {
                throw new OperationCanceledException("No AutoBot instrument detected..." + Environment.NewLine +
                                                     "Please check communications.." + Environment.NewLine + "1) Check if the device (USB) is connected to VNA." + Environment.NewLine +
                                                     "Please recheck connections and re-start the VNA applicaton");
            }
            //build the characterization file name
            string dutModel = modelData[0].ToString() + "_" + modelData[1].ToString() + measurementDatFileName;
            measurementDatFileName = modelData[0].ToString() + "_" + modelData[1].ToString() + measurementDatFileName + VNA.SerialNumber.ToString() + "_Characterization.acd";
            // Decided from the model text, so a four-port module takes the four-port orientation
            // path even in this method.
            bool dutIs4Port = modelData[0].Contains("MN254");
            base.ProgressBar += 10;

            //check if directory exists
            if (DirectoryExists(VNA, measCalFileLocation) == false)
            {
                //this directory does not exist and needs to be created
                ReportActivity(measCalFileLocation.ToString() + " Directory not found on VNA..." + Environment.NewLine + "Creating " + measCalFileLocation.ToString() + " Directory...");
                VNA.MakeDirectory(measCalFileLocation, false);
            }

            //delete existing characterization files of this product type
            string fileNameRequstFilter = Path.Combine(measCalFileLocation, dutModel + "*.acd");
            ReportActivity("Deleting existing characterization file: " + measurementDatFileName + " if present...");
            VNA.ClearError();
            // Wildcard delete of every .acd starting with dutModel; only an error naming the new
            // file cancels the run.
            VNA.DeleteFile(fileNameRequstFilter);
            string lastErrorMessage = VNA.GetSystemError();
            if (lastErrorMessage.Contains(measurementDatFileName))
            {
                throw new OperationCanceledException("Previous calibration file could not be deleted please check: " + measurementDatFileName + Environment.NewLine +
                                                      "Manually delete this file and verify the folder is not write protected.");
            }
            base.ProgressBar += 10;

            //recall the term calibration and verify it is applied
            this.ReportActivity("Setting DUT for Autobot Characterization...");
            string termCalTranferLocation = (Path.Combine(localKitFilesLocation, termCalCalFileName));
            VNA.RecallCalibrationFile(termCalTranferLocation);
            base.ProgressBar += 5;

            string portType = dutIs4Port ? "SMARtcal4" : "SMARtcal";
            string portCalConfig = dutIs4Port ? "X" : "12";
            ReportActivity(("Checking " + portCalConfig + " Term Calibration Status..."));
            InstrumentObject.State calState = VNA.GetCorrectionsCalibrationState(1);
            if (calState == InstrumentObject.State.ON)
            {
                ReportActivity("Successfully recalled " + portCalConfig + " term calibrated instrument state from location: "
                                                                  + termCalTranferLocation + "..." + Environment.NewLine + portCalConfig + " Term Calibration is applied.");
            }
            else
            {
                ShowExecMessage("DUT reported calibration state as OFF. Please make sure the " + portCalConfig + " term calibration has been run on this instrument", MsgBoxStyle.OkOnly, 0);
                throw new OperationCanceledException("Calibration is not applied please run " + portCalConfig + " term calibration on this instrument");
            }
            base.ProgressBar += 5;

            // Setting DUT for Autobot characterization
            this.ReportActivity("Set calibration method to " + portType + "...");
            if (dutIs4Port)
            { VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR4); }
            else
            { VNA.SetCorrectionCalibrationMethod(1, Rendalor_MS46000x.CalibrationMethod.SMAR); }

            //checking the setup is done correctly
            this.ReportActivity("Checking Calibration method...");
            Rendalor_MS46000x.CalibrationMethod methChk = VNA.GetCorrectionCalibrationMethod(1);
            if (methChk != (dutIs4Port ? Rendalor_MS46000x.CalibrationMethod.SMAR4 : Rendalor_MS46000x.CalibrationMethod.SMAR))
            {
                this.ReportActivity("Failed to set AutoBot SmartCal mode...");
                throw new OperationCanceledException("Failed to set AutoBot SmartCal mode...");
            }
            base.ProgressBar += 5;

            //Set autosense 
            this.ReportActivity("Set AutoSense to : " + (autoSenseModule == true ? "ON" : "OFF"));
            if (autoSenseModule == true)
            { VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.ON); }
            else
            { VNA.SetCorrectionEcalAutoOriUseState(1, InstrumentObject.State.OFF); }

            this.ReportActivity("Checking AutoSense state...");
            var autoStatusChk = VNA.GetCorrectionEcalAutoOriUseState(1);
            if (autoStatusChk == InstrumentObject.State.OFF)
            { this.ReportActivity("AutoSense turned OFF..."); }
            else
            { this.ReportActivity("AutoSense turned ON..."); }
            base.ProgressBar += 10;

            //Parse port orientation strings and Set the orientation
            Rendalor_MS46000x.EcalPortOrientationType port12orentation;
            Rendalor_MS46000x.EcalPortOrientationType port34orentation;
            // An orientation name that fails to parse leaves the enum's default value, which is
            // then sent and checked.
            Enum.TryParse(characTime, out port12orentation);
            Enum.TryParse(fileName, out port34orentation);
            if (dutIs4Port)
            {
                this.ReportActivity("Set Autobot module orientation to : " + port12orentation.ToString() + "," + port34orentation.ToString());
                VNA.SetCorrectionEcalPortOrientation4PortCal(1, port12orentation, port34orentation);
            }
            else
            {
                this.ReportActivity("Set Autobot module orientation to : " + port12orentation.ToString());
                VNA.SetCorrectionEcalPortOrientation2PortCal(1, port12orentation);
            }

            //Checking port orientation set correctly
            this.ReportActivity("Checking Autobot port orientation...");
            string port12OrentationStringCheck = string.Empty;
            if (dutIs4Port)
            {
                port12OrentationStringCheck = VNA.GetCorrectionEcalPortOrientation4PortCal(1);
                if (port12OrentationStringCheck.Contains(port12orentation.ToString() + "," + port34orentation.ToString()) == true)
                { this.ReportActivity("Reported Autobot module orientation..." + port12OrentationStringCheck.ToString()); }
                else
                {
                    throw new ArgumentException("Incorrect Autobot port orientation :  " + port12OrentationStringCheck.ToString() + Environment.NewLine +
                                               "Expected values : " + port12orentation.ToString() + "," + port34orentation.ToString());
                }
            }

            else
            {
                Rendalor_MS46000x.EcalPortOrientationType port12OrentationStringCheck2 = VNA.GetCorrectionEcalPortOrientation2PortCal(1);
                if (port12OrentationStringCheck2.Equals(port12orentation) == true)
                { this.ReportActivity("Reported Autobot module orientation..." + port12OrentationStringCheck2.ToString()); }
                else
                {
                    throw new ArgumentException("Incorrect Autobot port orientation :  " + port12OrentationStringCheck2.ToString() + Environment.NewLine +
                                               "Expected values : " + port12orentation.ToString());
                }
            }
            base.ProgressBar += 10;

            //force IF Gain low for A/D processing- allows the higher powers without automatic low IFGain error
            this.ReportActivity("RF Ranging set to normal low which forces IF Gain to low...");
            VNA.SetRfRangingState(Rendalor_MS46000x.RFRangingState.NORMALLOW);
            Thread.Sleep(500);

            //Begin characterization
            this.ReportActivity("Begin Autobot Characterization..." + Environment.NewLine +
                                "Please note that the Characterization takes " + waitTimeForCharacterization.ToString() + " minutes to complete.");
            VNA.SetCorrectionEcalBeginCharacterization(1);

            Thread.Sleep(5000);
            string exitMessage = "";
            this.ReportActivity("Check ECAL status...");
            // Any status other than 0, including the -1 left after a timeout, is thrown as an
            // error with GetECalStatus's message.
            int ecalState = GetECalStatus(VNA, waitTimeForCharacterization, ref exitMessage);

            //did it pass/fail?
            if (ecalState != 0)
            { throw new ArgumentException(exitMessage); }
            base.ProgressBar += 10;

            //a catalog request is performed on the expected dest dir
            if (DirectoryExists(VNA, measCalFileLocation) == false)
            {
                throw new OperationCanceledException("Check directory path (" + measCalFileLocation + ") on the device failed. Exit test...");
            }

            string characterizationFileAndPath = Path.Combine(measCalFileLocation, measurementDatFileName);
            this.ReportActivity("Saving Calibration data to file on internal disk. Location and file name = " + characterizationFileAndPath);
            VNA.SaveCalibrationFile(characterizationFileAndPath);

            //verify state file is stored on vna internal disk
            this.ReportActivity("Checking Calibration Status...");
            calState = VNA.GetCorrectionsCalibrationState(1);
            base.ProgressBar += 10;
            this.ReportActivity("Returned Calibration Status = " + calState.ToString().Remove(0, 1));

            //Save Fail/Pass results to DB
            string measurementFileName = string.Empty;
            if (calState == InstrumentObject.State.ON)
            {
                functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_PASS;
                measurementFileName = "Pass";
            }
            else
            {
                functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_FAIL;
                measurementFileName = "Fail";
            }
            base.ProgressBar += 5;
            DataTable measurementRecords = null;

            //prepare the local measurement directory
            string measurementFilePath = string.Empty;
            if (!Directory.Exists(measurementDatFileLocation))
            {
                this.ReportActivity(measurementDatFileLocation.ToString() + " Directory not found..." + Environment.NewLine +
                                    "Creating " + measurementDatFileLocation.ToString() + " Directory...");
                Directory.CreateDirectory(measurementDatFileLocation);
            }
            else
            {
                DirectoryInfo dirInfo = new DirectoryInfo(measurementDatFileLocation);
                // Clears every .acd in the local folder before the new file is copied in.
                foreach (FileInfo oldFile in dirInfo.GetFiles("*.acd"))
                {
                    oldFile.Delete();
                }
            }
            base.ProgressBar += 5;

            //copy the characterization file from the device to the measurement directory
            characterizationFileAndPath = Path.Combine(measCalFileLocation, measurementDatFileName);
            measurementFilePath = Path.Combine(measurementDatFileLocation, measurementDatFileName);
            VNA.GetFileTransfer(VNA, characterizationFileAndPath, measurementFilePath, true);

            this.ReportActivity("Storing Characterization data to measurement file...");
            // Refers to the inherited file member, not the local Pass/Fail string declared above.
            if (File.Exists(base.measurementFileName) == true)
            { File.Delete(base.measurementFileName); }

            //finally save the results to the db
            this.ReportActivity("Save measurement file to database...");
            SaveResultsIntoDatabase(Convert.ToBoolean(functionReturnCode),
                                    Convert.ToDouble(functionReturnCode),
                                    measurementFileName,
                                    Convert.ToDouble(0),
                                    "VNA s/n:" + VNA.SerialNumber.ToString(),
                                    measurementFilePath,
                                    ref measurementRecords,
                                    false);

        }
        //handles the 'abort' from the user
        catch (ThreadAbortException)
        {
            // As in the 2-port characterization, no copy and no database record are made on abort
            // or error.
            functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ABORTED;
        }
        catch (Exception e)
        {
            ReportError(e.Message);
            functionReturnCode = GenericTestClass.ReturnCode.TS_RETURN_STATUS_ERROR;
        }
        finally
        {
            //return VNA to sweepmode close session
            TurnOffVnaAndClose(ref VNA, 1);
            ProgressBar = 100;
        }

        //return the status appropriately
        return (int)functionReturnCode;
    }

    #endregion

    /// <summary>
    /// Monitor ECAL status with a timeout to avoid waiting forver when running DYN CAL SCHEME Data Collection test
    /// </summary>
    /// <param name="device"></param>
    /// <param name="waitTimeInMins"></param>
    /// <param name="msg"></param>
    /// <returns></returns>
    public int GetECalStatus(Rendalor_MS46000x device, int waitTimeInMins, ref string msg)
    {

        // Starts at -1, the only value the loop treats as still running, so any other code,
        // including other negative values, ends the wait at once.
        int sucessCode = -1;
        DateTime startTime = DateTime.Now;
        DateTime pauseTime = DateTime.Now;
        // Fixed deadline. startTime is later reused inside the loop to hold the current time.
        var endTime = startTime.AddMinutes(waitTimeInMins);

        try
        {
            //progress message report
            Stopwatch activityWatch = new Stopwatch();
            activityWatch.Start();
            pauseTime = DateTime.Now;
            int percInt = 5; //progressPercentage to report on
            // Whole minutes between progress messages, 5 % of the limit with integer truncation:
            // 60 gives 3, 30 gives 1, and anything under 20 gives 0, so a message follows every
            // poll once any time has passed.
            int activityInt = (waitTimeInMins * percInt) / 100;

            // Loops until the deadline passes or the status differs from -1. A timeout leaves -1,
            // which the switch below reports as a failure.
            do
            {
                startTime = System.DateTime.Now;
                // Both spans come out negative. Duration() turns them into the time remaining
                // until endTime and the time elapsed since pauseTime for the progress message.
                TimeSpan remainingTime = startTime.Subtract(endTime);
                TimeSpan ActivityCount = pauseTime.Subtract(startTime);
                TimeSpan ts = activityWatch.Elapsed;

                // The instrument is polled with no delay between calls.
                sucessCode = device.GetCorrectionEcalStatus(1);

                //what % done have we completed
                if (ts.TotalMinutes > activityInt)
                {
                    base.ReportActivity(" Time elapsed in mins : " + ActivityCount.Duration().TotalMinutes.ToString(locale) + 
                                  " Time remaining in mins : " + remainingTime.Duration().TotalMinutes.ToString(locale) + " of " + waitTimeInMins.ToString());

                    activityWatch.Restart();
                }

            } while (endTime > startTime && sucessCode == -1);

            msg = "";
            //code defined from firmware. 0 and 12 align with documenation but we expect this list to grow
            switch (sucessCode)
            {
                case 0:
                    //Process completed successfully
                    msg = "Successfully completed characterization of DUT.";
                    break;
                case 12:
                    //Process was aborted
                    msg = "Aborted characterization of DUT.";
                    break;
                default:
                    //all unknown errors lumped here
                    msg = "Failed to complete characterization of DUT.";
                    break;
            }
            this.ReportActivity(msg);
        }

        //handles the 'abort' signal
        catch (ThreadAbortException)
        {
            // Sends the instrument abort and marks the result with -2. On .NET Framework the
            // runtime raises ThreadAbortException again at the end of this handler unless the
            // abort is reset, so the caller may never receive the value.
            device.SetCorrectionEcalAbortCal(1);
            sucessCode = -2;  //Return -2 since test is aborted
        }
        catch (Exception e)
        {
            ReportError(e.Message);
            // -3 for any other exception. The characterization callers throw on every non-zero
            // result, so -1, -2 and -3 all end their run.
            sucessCode = -3;   //return -3 for errors
        }

        return sucessCode;

    }

    /// <summary>
    /// function to validate Vna XtermCal
    /// </summary>
    /// <returns></returns>
    public bool ValidateXtermCalibrationDate(int termCalValidationTimeInMins, string portMessage)
    {
      // The file name comes from portMessage, for example ManualXTermCal_2PortCalDate.txt in
      // ATEDataFolder; SetXtermCalibrationDate writes the same name.
      string dataFileName = System.IO.Path.Combine(ATEDataFolder, @"ManualXTermCal_" + portMessage + "CalDate.txt");
      StreamReader dataFile = null;
      // Defaults to true, so a missing file or a read or parse failure means a calibration is
      // required.
      bool calNeeded = true;

      ReportActivity("Reading the VNA ManualXTermCal_" + portMessage + " calibration date time stamp from the file " + dataFileName.ToString());

      try
      {
        if (System.IO.File.Exists(dataFileName))
        {
          dataFile = File.OpenText(dataFileName);
          // Parsed with locale, matching how SetXtermCalibrationDate writes Now.ToString(locale);
          // the whole file content must be one date.
          DateTime calDate = Convert.ToDateTime(dataFile.ReadToEnd(), locale);
          DateTime currentDateTime = System.DateTime.Now;
          TimeSpan ts = calDate.Subtract(currentDateTime);
          // The difference is taken as an absolute value, so a stamp in the future counts the same
          // as one equally far in the past. Example: a stamp 90 minutes old with a 60-minute limit
          // gives true, 45 minutes old gives false, and a limit of 0 always gives true.
          TimeSpan timeDifference = new TimeSpan(Math.Abs(ts.Ticks));
          //if time late then validation time
          calNeeded = (timeDifference.TotalMinutes >= termCalValidationTimeInMins);
          ReportActivity("Time elapsed from last ManualXTermCal_" + portMessage + " calibration in mins : " + ts.Duration().TotalMinutes.ToString(locale) +
                          System.Environment.NewLine + "A ManualXTermCal_" + portMessage + " calibration is required : " + (calNeeded ? "YES" :"NO") );
        }
      }
      catch (Exception e)
      {
        // Failures are logged only as activity, not as errors, and calNeeded keeps its default of
        // true.
        ReportActivity("Error reading date time stamp of last vna ManualXTermCal_" + portMessage + " calibration : " + e.Message);
      }
      finally
      {
        if (dataFile != null)
        {
          // The reader is closed on every path, including after a parse failure.
          dataFile.Close();
          dataFile = null;
        }
      }
      return calNeeded; //Return whether a new calibration is needed
    }

    /// <summary>
    /// function to update Vna XtermCal file with new time
    /// </summary>
    /// <returns></returns>
    public bool SetXtermCalibrationDate(string portMessage)
    {
      // Returns false only if creating or writing the file throws; FullXTermCalManualS1pCalDev
      // turns that result into an error.
      bool setStatus = true;

      ReportActivity("Saving current cal date on local PC for XTermCal_" + portMessage + "...");
      string dataFileName = System.IO.Path.Combine(ATEDataFolder, @"ManualXTermCal_" + portMessage + "CalDate.txt");
      StreamWriter dataFile = null;
      try
      {
        // CreateText overwrites any existing stamp, so the file always holds only the latest time.
        dataFile = File.CreateText(dataFileName);
        // Written with locale so that ValidateXtermCalibrationDate can parse it with the same
        // culture.
        dataFile.Write(System.DateTime.Now.ToString(locale));
      }
      catch (Exception e)
      {
        setStatus = false;
        ReportError("Error saving date time stamp of XTermCal_" + portMessage + "..."  + e.Message);
      }
      finally
      {
        if (dataFile != null)
        {
          // Closing flushes the writer's buffer, so the stamp reaches the file only once this
          // runs.
          dataFile.Close();
          dataFile = null;
        }
      }

      return setStatus;
    }
  }
}
