using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;
namespace InstrumentDrivers
{
    public partial class nornelia : IDisposable
    {
        /// <summary>
        /// End diagnostic mode.
        /// </summary>
        public int EndDiagnosticMode()
        {
            int success;
            // The status is checked before it is returned, so a caller that ignores the return
            // value still goes through the driver's error check on every call in this class.
            success = PInvoke.EndDiagnosticMode(_handle);
            // This check comes after the native call and before the return. Callers can rely on
            // the returned code having gone through it.
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the number of errors in the error queue.
        /// </summary>
        /// <param name="Error_Count">A variable to store the number of errors in the error queue. Integer value.</param>
        public int GetErrorCount(out int Error_Count)
        {
            int success;
            // Error_Count is filled by the driver. It is read before ClearErrorQueue or
            // GetErrorOldest runs, so it can differ from the queue length by the time the caller
            // reads the errors.
            success = PInvoke.GetErrorCount(_handle, out Error_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the oldest error in the error queue and then removes it from the queue.
        /// </summary>
        /// <param name="Error">A variable to store the error. String type.</param>
        public int GetErrorOldest(StringBuilder Error)
        {
            int success;
            // The driver writes the message into the caller's StringBuilder. Its capacity must
            // hold the longest message, because the driver sees only the buffer and not its size.
            // The read also removes the error, so a second call returns the next one, not the same
            // one.
            success = PInvoke.GetErrorOldest(_handle, Error);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Clears all the errors in the error queue.
        /// </summary>
        public int ClearErrorQueue()
        {
            int success;
            // This empties the queue. Counts read earlier through GetErrorCount no longer describe
            // it.
            success = PInvoke.ClearErrorQueue(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the specified number of queued errors.
        /// </summary>
        /// <param name="Data">Returned error messages.</param>
        /// <param name="Count">Number of error messages to return.</param>
        /// <param name="Return_Count">A variable to store the number of errors in the error queue. Integer value.</param>
        public int GetErrorQueue(StringBuilder Data, int Count, out int Return_Count)
        {
            int success;
        // Count tells the driver how many messages to return into Data. Data's capacity must be
        // large enough for that many, and Return_Count reports how many were actually written.
        success = PInvoke.GetErrorQueue(_handle, Data, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the memory board and VNA PCB revision numbers.
        /// </summary>
        /// <param name="Idn">A string variable to store the boards revision. String type.</param>
        public int GetExtendedIdentification(StringBuilder Idn)
        {
            int success;
            // No size is passed with Idn, so its capacity must cover the whole revision string
            // before the call.
            success = PInvoke.GetExtendedIdentification(_handle, Idn);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the memory board and VNA PCB revision numbers.
        /// </summary>
        /// <param name="Idn">A string variable to store the boards revision and serial number revision. String type.</param>
        public int GetExtendedIdentificationAndSerialNumber(StringBuilder Idn)
        {
            int success;
            // This fills the same kind of buffer as GetExtendedIdentification, but the reply also
            // carries the serial number, so it needs a larger capacity.
            success = PInvoke.GetExtendedIdentificationAndSerialNumber(_handle, Idn);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the freq. counter GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 17. Integer type.</param>
        public int GetFCounterGPIBAddress(out int Gpib_Add)
        {
            int success;
            // The documented range is 1 to 30, with a default of 17. The value comes from the
            // driver unchanged.
            success = PInvoke.GetFCounterGPIBAddress(_handle, out Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the freq. counter GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 17. Integer type.</param>
        public int SetFCounterGPIBAddress(int Gpib_Add)
        {
            int success;
            // Gpib_Add is passed through unchecked. A value outside 1 to 30 is left for the driver
            // to reject through its status code.
            success = PInvoke.SetFCounterGPIBAddress(_handle, Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the help line number.
        /// </summary>
        /// <param name="Str_Val">A substring to be found within a database record. String type.</param>
        /// <param name="Line">One line of the specified field. String type.</param>
        /// <param name="Count">The number of strings that can be placed in the buffer.</param>
        /// <param name="Return_Count">The number of strings in the buffer.</param>
        public int FindHelpLine(string Str_Val, StringBuilder Line, int Count, out int Return_Count)
        {
            int success;
            // Str_Val is the search text. Count is the number of strings Line can take, and
            // Return_Count is how many the driver put there. Line's capacity has to agree with
            // Count.
            success = PInvoke.FindHelpLine(_handle, Str_Val, Line, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the GPIB Address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 16. Integer type.</param>
        public int GetGPIBAddress(out int Gpib_Add)
        {
            int success;
            // The documented default here is 16. That differs from the frequency counter's and the
            // test set's 17, so the addresses stay distinct.
            success = PInvoke.GetGPIBAddress(_handle, out Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the GPIB Address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 16. Integer type.</param>
        public int SetGPIBAddress(int Gpib_Add)
        {
            int success;
            // No range check is done here. The documented limits are 1 to 30.
            success = PInvoke.SetGPIBAddress(_handle, Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the specified line.
        /// </summary>
        /// <param name="Str_Val">A substring to be found within a database record. String type.</param>
        /// <param name="Line">One line of the specified field. String type.</param>
        /// <param name="Count">The number of strings that can be placed in the buffer, which is specified in the String_Array_Size parameter later in the command line.</param>
        /// <param name="Return_Count">The number of strings in the buffer.</param>
        public int GetHelpField(string Str_Val, StringBuilder Line, int Count, out int Return_Count)
        {
            int success;
            // This uses the same buffer rules as FindHelpLine: Count must not exceed what Line can
            // hold.
            success = PInvoke.GetHelpField(_handle, Str_Val, Line, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF path auto gain mode.
        /// </summary>
        /// <param name="State">IF auto gain mode. Boolean type.</param>
        public int GetIFAutoGainState(out int State)
        {
            int success;
            // State is an int that stands for a boolean, with 0 for off and non-zero for on.
            success = PInvoke.GetIFAutoGainState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF path auto gain mode.
        /// </summary>
        /// <param name="State">IF auto gain mode. Boolean type.</param>
        public int SetIFAutoGainState(int State)
        {
            int success;
            // State goes to the driver as an int, so callers pass 0 or 1, not a bool.
            success = PInvoke.SetIFAutoGainState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates IF calibration.
        /// </summary>
        public int PerformIFCalibration()
        {
            int success;
            // This only starts the calibration. Use GetLastCalibrationStatus or
            // GetOperationCompleteFlag to find out whether it finished.
            success = PInvoke.PerformIFCalibration(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF path calibration frequency.
        /// </summary>
        /// <param name="Frequency">Frequency value. 1-30 MHz default value is 15000000. Integer type.</param>
        public int GetIFCalibrationIFFrequency(out int Frequency)
        {
            int success;
            // Frequency is in Hz. The documented range is 1 to 30 MHz, with a default of 15000000,
            // which is 15 MHz.
            success = PInvoke.GetIFCalibrationIFFrequency(_handle, out Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF path calibration frequency.
        /// </summary>
        /// <param name="Frequency">Frequency value. 1-30 MHz default value is 15000000. Integer type.</param>
        public int SetIFCalibrationIFFrequency(int Frequency)
        {
            int success;
            // The value is in Hz, not MHz. For example, 15 MHz is passed as 15000000, and passing
            // 15 would fall far below the range.
            success = PInvoke.SetIFCalibrationIFFrequency(_handle, Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF path manual gain value.
        /// </summary>
        /// <param name="Gain">IF path manual gain .Integer type.</param>
        public int GetIFGain(out int Gain)
        {
            int success;
            // This is the manual gain. It applies when IF auto gain is off, which is set through
            // SetIFAutoGainState.
            success = PInvoke.GetIFGain(_handle, out Gain);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF path manual gain value.
        /// </summary>
        /// <param name="Gain">IF path manual gain .Integer type.</param>
        public int SetIFGain(int Gain)
        {
            int success;
            success = PInvoke.SetIFGain(_handle, Gain);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF path gain attenuator state(ON/OFF).
        /// </summary>
        /// <param name="Att">The IF gain attenuator. Integer type.</param>
        /// <param name="State">Gain attenuator State. String type.</param>
        public int GetIFGainAttenuatorState(int Att, out int State)
        {
            int success;
            // Att picks which IF attenuator is queried. State comes back as an int flag, even
            // though the parameter text says string.
            success = PInvoke.GetIFGainAttenuatorState(_handle, Att, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF path gain attenuator state(ON/OFF).
        /// </summary>
        /// <param name="Att">The IF gain attenuator. Integer type.</param>
        /// <param name="State">Gain attenuator State. String type.</param>
        public int SetIFGainAttenuatorState(int Att, int State)
        {
            int success;
            // State is sent as an int on/off flag for the attenuator chosen by Att.
            success = PInvoke.SetIFGainAttenuatorState(_handle, Att, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF bandwidth.
        /// </summary>
        /// <param name="Band">IF bandwidth parameter. 10-10000 Hz or 200-20000 Hz for 20026 model. Integer type.</param>
        public int GetIFMUXband(out int Band)
        {
            int success;
            // Band is in Hz. The documented range is 10 to 10000, or 200 to 20000 on the 20026
            // model.
            success = PInvoke.GetIFMUXband(_handle, out Band);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF bandwidth.
        /// </summary>
        /// <param name="Band">IF bandwidth parameter. 10-10000 Hz or 200-20000 Hz for 20026 model. Integer type.</param>
        public int SetIFMUXband(int Band)
        {
            int success;
            // The same value can be valid on one model and out of range on another. For example,
            // 100 Hz fits 10 to 10000 but is below 200 on the 20026 model.
            success = PInvoke.SetIFMUXband(_handle, Band);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF measurement path state.
        /// </summary>
        /// <param name="State"> The IF measurement path state. String type.</param>
        public int GetIFMeasPathState(out int State)
        {
            int success;
            // The state comes back as an int code, even though the parameter text says string.
            success = PInvoke.GetIFMeasPathState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF measurement path state.
        /// </summary>
        /// <param name="State"> The IF measurement path state. String type.</param>
        public int SetIFMeasPathState(int State)
        {
            int success;
            success = PInvoke.SetIFMeasPathState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IF attenuator range.
        /// </summary>
        /// <param name="Att">The IF attenuator. Integer type.</param>
        /// <param name="Range">The IF attenuator range. Real type.</param>
        public int GetIFRange(int Att, out double Range)
        {
            int success;
            // Range is a double. Att selects the attenuator in the same way as in the
            // gain-attenuator calls.
            success = PInvoke.GetIFRange(_handle, Att, out Range);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the IF attenuator range.
        /// </summary>
        /// <param name="Att">The IF attenuator. Integer type.</param>
        /// <param name="Range">The IF attenuator range. Real type.</param>
        public int SetIFRange(int Att, double Range)
        {
            int success;
            success = PInvoke.SetIFRange(_handle, Att, Range);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the instrument identification.
        /// </summary>
        /// <param name="Idn">A string variable to store the instrument identification. String type.</param>
        public int GetIdentificationNumber(StringBuilder Idn)
        {
            int success;
            // Idn's capacity must hold the full identification reply, because no length goes with
            // it.
            success = PInvoke.GetIdentificationNumber(_handle, Idn);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the instrument identification.
        /// </summary>
        /// <param name="Idn">A string variable to store the instrument identification. String type.</param>
        public int GetIdentificationString(StringBuilder Idn)
        {
            int success;
            success = PInvoke.GetIdentificationString(_handle, Idn);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Inputs receiver calibration data which can be acquired from the query command :CALCulate:STRing:RECeiver:CALibration<n>? .
        /// </summary>
        /// <param name="Data">The factory/user calibration Data from the serial number of the module to be calibrated. ASCII type.</param>
        /// <param name="Count">Buffer size to hold.Integer type.</param>
        public int InputReceiverCalibrationData(string Data, int Count)
        {
            int success;
            // Count gives the driver the length of Data. It should match the data returned by
            // GetReceiverCalibrationData for the same module.
            success = PInvoke.InputReceiverCalibrationData(_handle, Data, Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates full PWM LO level calibration.
        /// </summary>
        public int PerformLOLevelCalFullPWMBoth()
        {
            int success;
            // This starts the calibration for both channels. The ChA and ChB variants below cover
            // one channel and one level each.
            success = PInvoke.PerformLOLevelCalFullPWMBoth(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates PWM LO level high cal for channel a only
        /// </summary>
        public int PerformLOLevelCalHighPWMChA()
        {
            int success;
            success = PInvoke.PerformLOLevelCalHighPWMChA(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates PWM LO level high cal for channel b only
        /// </summary>
        public int PerformLOLevelCalHighPWMChB()
        {
            int success;
            success = PInvoke.PerformLOLevelCalHighPWMChB(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates PWM LO level low cal for channel a only
        /// </summary>
        public int PerformLOLevelCalLowPWMChA()
        {
            int success;
            success = PInvoke.PerformLOLevelCalLowPWMChA(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Initiates PWM LO level low cal for channel b only
        /// </summary>
        public int PerformLOLevelCalLowPWMChB()
        {
            int success;
            success = PInvoke.PerformLOLevelCalLowPWMChB(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the results of the previously executed module calibration since the last reset.
        /// </summary>
        /// <param name="Status">Returns the results of the previously executed source or receiver calibration since the last reset.</param>
        public int GetLastCalibrationStatus(out int Status)
        {
            int success;
            // This reports the last source or receiver calibration since the last reset. After Rst
            // or Reboot it no longer describes calibrations run before them.
            success = PInvoke.GetLastCalibrationStatus(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the latch diagnostic register read bits.
        /// </summary>
        /// <param name="Value">Bit number. Integer type.</param>
        /// <param name="Val">A value of the specified bit. 0 or 1. Integer type.</param>
        public int LatchDiagnosticRead(int Value, out int Val)
        {
            int success;
            // Value is a bit number, documented as 0 to 31, and Val comes back as 0 or 1.
            success = PInvoke.LatchDiagnosticRead(_handle, Value, out Val);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the latch diagnostic register read bits.
        /// </summary>
        /// <param name="Value">Bit number. 0-31. Integer type.</param>
        /// <param name="Val">A value of the specified bit. 0-1. Integer type.</param>
        public int LatchDiagnosticWrite(int Value, int Val)
        {
            int success;
            // Val is a single bit, so only 0 and 1 are documented. Value chooses which of the 32
            // bits is written.
            success = PInvoke.LatchDiagnosticWrite(_handle, Value, Val);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the calibration mnemonics.
        /// </summary>
        /// <param name="List">One line of the specified field. String type.</param>
        /// <param name="Count">The number of strings that can be placed in the buffer.</param>
        /// <param name="Return_Count">The number of strings in the buffer.</param>
        public int GetMnemonicsList(StringBuilder List, int Count, out int Return_Count)
        {
            int success;
            // Count is the number of strings List can take. Return_Count gives the number the
            // driver wrote.
            success = PInvoke.GetMnemonicsList(_handle, List, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the next calibration step string.
        /// </summary>
        /// <param name="Step">Returns the next calibration step string. ASCII type.</param>
        public int GetNextCalibrationStepString(StringBuilder Step)
        {
            int success;
            // No size goes with Step, so the StringBuilder must be large enough for the step text.
            success = PInvoke.GetNextCalibrationStepString(_handle, Step);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets a number of ports
        /// </summary>
        /// <param name="Port">A number of port. Intege type.</param>
        public int GetNumberOfPort(out int Port)
        {
            int success;
            success = PInvoke.GetNumberOfPort(_handle, out Port);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Inserts '1' into the output queue when all pending commands have completed.
        /// </summary>
        /// <param name="Opc">Operation complete. Boolean type.</param>
        public int GetOperationCompleteFlag(out int Opc)
        {
            int success;
            // The driver puts 1 in the output queue once the pending commands complete. Opc reads
            // that flag.
            success = PInvoke.GetOperationCompleteFlag(_handle, out Opc);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Queries the receiver state for a specific receiver parameter on a specified port.
        /// </summary>
        /// <param name="Param">The receiver parameter. Integer type.</param>
        /// <param name="State">Returns the state for a receiver parameter. Boolean type.</param>
        public int GetParamReceiverCalState(int Param, out int State)
        {
            int success;
            // Param chooses the receiver parameter whose calibration state is read into State.
            success = PInvoke.GetParamReceiverCalState(_handle, Param, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the power meter GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 13. Integer type.</param>
        public int GetPowerMeterGPIBAddress(out int Gpib_Add)
        {
            int success;
            // The documented default is 13, within the range 1 to 30.
            success = PInvoke.GetPowerMeterGPIBAddress(_handle, out Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the power meter GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 13. Integer type.</param>
        public int SetPowerMeterGPIBAddress(int Gpib_Add)
        {
            int success;
            success = PInvoke.SetPowerMeterGPIBAddress(_handle, Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets a specified file path of a power up file.
        /// </summary>
        ///<param name="Chafile">A specified file path to be opened at next power up. 80 max. characters. ASCII type.</param>
        public int GetPowerUpFilePath(StringBuilder Chafile)
        {
            int success;
            // The path is at most 80 characters, so a StringBuilder with a capacity of at least 81
            // leaves room for a terminator.
            success = PInvoke.GetPowerUpFilePath(_handle, Chafile);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Specifies a file path of a power up file.
        /// </summary>
        ///<param name="Chafile">A specified file path to be opened at next power up. 80 max. characters. ASCII type.</param>
        public int SetPowerUpFilePath(string Chafile)
        {
            int success;
            // The path takes effect at the next power up, not at once. It is limited to 80
            // characters.
            success = PInvoke.SetPowerUpFilePath(_handle, Chafile);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets a file load type at power up.
        /// </summary>
        ///<param name="Reset_Type">Power up file load type. String type.</param>
        public int GetPowerUpResetType(out int Reset_Type)
        {
            int success;
            // Reset_Type is an int code, even though the parameter text says string.
            success = PInvoke.GetPowerUpResetType(_handle, out Reset_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets a file load type at power up.
        /// </summary>
        ///<param name="Reset_Type">Power up file load type. String type.</param>
        public int SetPowerUpResetType(int Reset_Type)
        {
            int success;
            success = PInvoke.SetPowerUpResetType(_handle, Reset_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the preset file path.
        /// </summary>
        ///<param name="Chafile">User defined file path to find and load user setup at preset. 80 max. characters. ASCII type.</param>
        public int GetPresetFilePath(StringBuilder Chafile)
        {
            int success;
            // This is the file loaded at preset. It is limited to 80 characters, the same as the
            // power-up path.
            success = PInvoke.GetPresetFilePath(_handle, Chafile);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the preset file path.
        /// </summary>
        ///<param name="Chafile">User defined file path to find and load user setup at preset. 80 max. characters. ASCII type.</param>
        public int SetPresetFilePath(string Chafile)
        {
            int success;
            success = PInvoke.SetPresetFilePath(_handle, Chafile);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the preset type.
        /// </summary>
        ///<param name="Preset_Type">Preset file can be user defined or a factory preset or no action(useful for legacy command compatibility). String type.</param>
        public int GetPresetType(out int Preset_Type)
        {
            int success;
            // The code picks between a user file, the factory preset, or no action.
            success = PInvoke.GetPresetType(_handle, out Preset_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the preset type.
        /// </summary>
        ///<param name="Preset_Type">Preset file can be user defined or a factory preset or no action(useful for legacy command compatibility). String type.</param>
        public int SetPresetType(int Preset_Type)
        {
            int success;
            success = PInvoke.SetPresetType(_handle, Preset_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF calibration state.
        /// </summary>
        ///<param name="State">RF cal state. Boolean type.</param>
        public int GetRFCalibrationState(out int State)
        {
            int success;
            success = PInvoke.GetRFCalibrationState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF calibration state.
        /// </summary>
        ///<param name="State">RF cal state. Boolean type.</param>
        public int SetRFCalibrationState(int State)
        {
            int success;
            success = PInvoke.SetRFCalibrationState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Executes RF deck self-test.
        /// </summary>
        public int PerformRFDeckSelfTest(out int Status)
        {
            int success;
            // Status holds the test result. The returned value only covers whether the call itself
            // worked.
            success = PInvoke.PerformRFDeckSelfTest(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Reboots an instrument.
        /// </summary>
        public int Reboot()
        {
            int success;
            // After a reboot, the settings and the last calibration status read before it may no
            // longer hold.
            success = PInvoke.Reboot(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the receiver calibration on a specified port.
        /// </summary>
        /// <param name="Param">Receiver parameter. String type.</param>
        /// <param name="Port">The alternate name of the physical port on the PNA. Integer type.</param>
        public int PerformReceiverCalibration(int Param, int Port)
        {
            int success;
            // Param chooses the receiver parameter and Port the physical test port.
            success = PInvoke.PerformReceiverCalibration(_handle, Param, Port);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Retrieves all the calibration data for the current module.
        /// </summary>
        /// <param name="Data">Returns all of the receiver calibration data from the serial number of the module. String type.</param>
        /// <param name="Count">Passes in the buffer size. Integer type.</param>
        /// <param name="Return_Count">The actual number of bytes completely used in the buffer. Out parameter.</param>
        public int GetReceiverCalibrationData(StringBuilder Data, int Count, out int Return_Count)
        {
            int success;
            // Count is the size of the Data buffer. Return_Count is the number of bytes the driver
            // actually used, which is the length to save for InputReceiverCalibrationData.
            success = PInvoke.GetReceiverCalibrationData(_handle, Data, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables receiver factory calibration.
        /// </summary>
        ///<param name="State">The receiver factory cal state. Boolean type.</param>
        public int GetReceiverFactoryCalState(out int State)
        {
            int success;
            // This reads the state only, even though the summary says enable or disable.
            success = PInvoke.GetReceiverFactoryCalState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables receiver factory calibration.
        /// </summary>
        ///<param name="State">The receiver factory cal state. Boolean type.</param>
        public int SetReceiverFactoryCalState(int State)
        {
            int success;
            success = PInvoke.SetReceiverFactoryCalState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables a receiver parameter.
        /// </summary>
        /// <param name="Param">The receiver parameter. ASCII type.</param>
        /// <param name="State">The state for a specified receiver parameter. Boolean type.</param>
        public int GetReceiverParamState(int Param, out int State)
        {
            int success;
            // This reads the state of the parameter chosen by Param.
            success = PInvoke.GetReceiverParamState(_handle, Param, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables a receiver parameter.
        /// </summary>
        /// <param name="Param">The receiver parameter. ASCII type.</param>
        /// <param name="State">The state for a specified receiver parameter. Boolean type.</param>
        public int SetReceiverParamState(int Param, int State)
        {
            int success;
            success = PInvoke.SetReceiverParamState(_handle, Param, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets a source attenuator step size value on a specified port.
        /// </summary>
        /// <param name="Port">The alternate name of the physical port on the PNA. Integer type.</param>
        /// <param name="Attenuation">An attenuation value of the alternate name of the physical port on the PNA. Real type.</param>
        public int GetReferenceAttenuation(int Port,out double Attenuation)
        {
            int success;
            // Attenuation is a double, and Port picks the port.
            success = PInvoke.GetReferenceAttenuation(_handle, Port, out Attenuation);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets a source attenuator step size value on a specified port.
        /// </summary>
        /// <param name="Port">The alternate name of the physical port on the PNA. Integer type.</param>
        /// <param name="Attenuation">An attenuation value of the alternate name of the physical port on the PNA. Real type.</param>
        public int SetReferenceAttenuation(int Port, double Attenuation)
        {
            int success;
            success = PInvoke.SetReferenceAttenuation(_handle, Port, Attenuation);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the active language for the remote interface.
        /// </summary>
        ///<param name="Langage">The active langage for the remote interface. ASCII type.</param>
        public int GetRemoteLangage(out int Langage)
        {
            int success;
            // Language is an int code for the remote language.
            success = PInvoke.GetRemoteLangage(_handle, out Langage);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the remote langage.
        /// </summary>
        /// <param name="Langage">The active langage for the remote interface. ASCII type.</param>
        public int SetRemoteLangage(int Langage)
        {
            int success;
            success = PInvoke.SetRemoteLangage(_handle, Langage);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Resets an instrument with user settings, timeout defaults, and others.
        /// </summary>
        public int Rst()
        {
            int success;
            // This wrapper is named Rst but calls the driver's Reset entry point.
            success = PInvoke.Reset(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF power state.
        /// </summary>
        /// <param name="State">RF power state. Boolean type.</param>
        public int GetRetraceRF(out int State)
        {
            int success;
            success = PInvoke.GetRetraceRF(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF power state.
        /// </summary>
        /// <param name="State">RF power state. Boolean type.</param>
        public int SetRetraceRF(int State)
        {
            int success;
            success = PInvoke.SetRetraceRF(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the SQM calibration.
        /// </summary>
        public int PerformSQMCalibration()
        {
            int success;
            success = PInvoke.PerformSQMCalibration(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the self-test.
        /// </summary>
        /// <param name="Status">Returns the self-test results.</param>
        public int PerformSelfTest(out int Status)
        {
            int success;
            // Status holds the test outcome. The return value is only the call status.
            success = PInvoke.PerformSelfTest(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the built-in instrument self-test.
        /// </summary>
        /// <param name="Status">Returns the self-test results.</param>
        public int SelfTest(out int Status)
        {
            int success;
            // This is a different driver entry point from PerformSelfTest. Both return their
            // result through Status.
            success = PInvoke.SelfTest(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns a string of current test results.
        /// </summary>
        /// <param name="Data">The self-test results string. ASCII type.</param>
        /// <param name="Count">Buffer size to hold. Integer type.</param>
        /// <param name="Return_Count">Returns number of bytes written to the buffer. Out parameter.</param>
        public int GetSelfTestResults(StringBuilder Data, int Count, out int Return_Count)
        {
            int success;
            // Count is the size of Data. Return_Count is the number of bytes written.
            success = PInvoke.GetSelfTestResults(_handle, Data, Count, out Return_Count);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the mask in the Service Request Enable register.
        /// </summary>
        ///<param name="Status">Value of the Service Request Enable register. Integer value.</param>
        public int GetServiceRequestEnable(out int Status)
        {
            int success;
            // Status is the register's bit mask.
            success = PInvoke.GetServiceRequestEnable(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the mask in the Service Request Enable register.
        /// </summary>
        ///<param name="Status">Value of the Service Request Enable register. Integer value.</param>
        public int SetServiceRequestEnable(int Status)
        {
            int success;
            // The whole mask is replaced, not ORed with the current one. To change one bit, read
            // the mask first and write it back with that bit changed.
            success = PInvoke.SetServiceRequestEnable(_handle, Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Shuts down an instrument.
        /// </summary>
        public int ShutDown()
        {
            int success;
            // After this, later calls on the handle cannot reach the instrument until it powers
            // back on.
            success = PInvoke.ShutDown(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the self-test of the source port crossed during a full two-port calibration.
        /// </summary>
        /// <param name="Status">Returns the self-test of the source port results.</param>
        public int PerformSourceSelfTest(out int Status)
        {
            int success;
            success = PInvoke.PerformSourceSelfTest(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Performs the pertune calibration.
        /// </summary>
        public int PerformSrcPertuneCalibration()
        {
            int success;
            success = PInvoke.PerformSrcPertuneCalibration(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// This low-level function sets the value of the Standard Event register (see IEEE-488.2 specification for coding information).
        /// </summary>
        ///<param name="Status">The register value. Integer value.</param>
        public int SetStandardEventStatus(int Status)
        {
            int success;
            // The value follows the IEEE-488.2 coding of the Standard Event register.
            success = PInvoke.SetStandardEventStatus(_handle, Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// This low-level function queries the bit mask enabling the corresponding events of the Standard Event register group (see IEEE-488.2 specification for coding information).
        /// </summary>
        ///<param name="Status">The register value. Integer value.</param>
        public int GetStandardEventStatusEnable(out int Status)
        {
            int success;
            success = PInvoke.GetStandardEventStatusEnable(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the value of the event register portion of the Standard Event register group. In addition, reading this register clears the register contents.
        /// </summary>
        ///<param name="Status">Event register value. Integer value.</param>
        public int GetStandardEventStatusRegister(out int Status)
        {
            int success;
            // Reading this register clears it, so a second read loses the events from the first.
            success = PInvoke.GetStandardEventStatusRegister(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Starts the measureless module diagnostic test.
        /// </summary>
        public int StartDianosticMode()
        {
            int success;
            // Use EndDiagnosticMode to leave this mode.
            success = PInvoke.StartDianosticMode(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Clears event registers in all register groups.
        /// </summary>
        public int ClearStatus()
        {
            int success;
            // This clears the event registers. Values from GetStandardEventStatusRegister no
            // longer apply after it.
            success = PInvoke.ClearStatus(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns the value of the Status Byte Register.
        /// </summary>
        ///<param name="Status">Event register value. Integer value.</param>
        public int GetStatusByte(out int Status)
        {
            int success;
            success = PInvoke.GetStatusByte(_handle, out Status);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the maximum number of sweep points.
        /// </summary>
        ///<param name="Points">Maximum number of points. Integer value.</param>
        public int GetSweepMaxPoints(out int Points)
        {
            int success;
            success = PInvoke.GetSweepMaxPoints(_handle, out Points);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the maximum number of sweep points.
        /// </summary>
        ///<param name="Points">Maximum number of points. Integer value.</param>
        public int SetSweepMaxPoints(int Points)
        {
            int success;
            // This sets the upper limit on the number of sweep points.
            success = PInvoke.SetSweepMaxPoints(_handle, Points);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Resets the analyzer to default settings and performs other functions based on power-up, pre-set file selections.
        /// </summary>
        public int SystemPreset()
        {
            int success;
            // What this does depends on the power-up and preset file settings, such as
            // SetPresetType and SetPresetFilePath.
            success = PInvoke.SystemPreset(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Presets VNA but it doesn't reset the calibration.
        /// </summary>
        public int SystemPresetZero()
        {
            int success;
            // This differs from SystemPreset because the calibration is kept.
            success = PInvoke.SystemPresetZero(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IP Address.
        /// </summary>
        /// <param name="Tcpip_Add">Port TCP/IP address. ASCII type.</param>
        public int GetTCPIPAddress(StringBuilder Tcpip_Add)
        {
            int success;
            // No length is passed with the address strings, so each StringBuilder must be large
            // enough for its text.
            success = PInvoke.GetTCPIPAddress(_handle, Tcpip_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IP gateway Address.
        /// </summary>
        /// <param name="Tcpip_Gateway">Port gateway TCP/IP address. ASCII type.</param>
        public int GetTCPIPAddressGateway(StringBuilder Tcpip_Gateway)
        {
            int success;
            success = PInvoke.GetTCPIPAddressGateway(_handle, Tcpip_Gateway);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the MAC Address.
        /// </summary>
        /// <param name="Tcpip_Mac_Addr">MAC address of LAN card in instrument.Read only.Display only if set to static. ASCII type.</param>
        public int GetTCPIPMACAddress(StringBuilder Tcpip_Mac_Addr)
        {
            int success;
            success = PInvoke.GetTCPIPMACAddress(_handle, Tcpip_Mac_Addr);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the IP mask Address.
        /// </summary>
        /// <param name="Tcpip_Mask">Port mask TCP/IP address. ASCII type.</param>
        public int GetTCPIPMask(StringBuilder Tcpip_Mask)
        {
            int success;
            success = PInvoke.GetTCPIPMask(_handle, Tcpip_Mask);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the port address.
        /// </summary>
        /// <param name="Port">TCP/IP Port address. 0-65535 default value is 5025. Integer type.</param>
        public int GetTCPIPPort(out int Port)
        {
            int success;
            // The documented range is 0 to 65535, with a default of 5025.
            success = PInvoke.GetTCPIPPort(_handle, out Port);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the port address.
        /// </summary>
        /// <param name="Port">TCP/IP Port address. 0-65535 default value is 5025. Integer type.</param>
        public int SetTCPIPPort(int Port)
        {
            int success;
            // The new port may change how later connections reach the instrument.
            success = PInvoke.SetTCPIPPort(_handle, Port);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the Port attenuation.
        /// </summary>
        /// <param name="Port">The alternate name of the physical port on the PNA. Integer type.</param>
        /// <param name="Attenuation">Returns attenuation. Real type.</param>
        public int GetTestAttenuation(int Port, out double Attenuation)
        {
            int success;
            success = PInvoke.GetTestAttenuation(_handle, Port, out Attenuation);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the Port attenuation.
        /// </summary>
        /// <param name="Port">The alternate name of the physical port on the PNA. Integer type.</param>
        /// <param name="Attenuation">The attenuator value in dB. Real type.</param>
        public int SetTestAttenuation(int Port, double Attenuation)
        {
            int success;
            // Attenuation is in dB, and Port picks the port.
            success = PInvoke.SetTestAttenuation(_handle, Port, Attenuation);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the test set GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 17. Integer value.</param>
        public int GetTestsetGPIBAddress(out int Gpib_Add)
        {
            int success;
            // The documented default is 17, the same as the frequency counter's default, so one of
            // them may need a different address.
            success = PInvoke.GetTestsetGPIBAddress(_handle, out Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the test set GPIB address.
        /// </summary>
        /// <param name="Gpib_Add">GPIB address value. 1-30 default value is 17. Integer value.</param>
        public int SetTestsetGPIBAddress(int Gpib_Add)
        {
            int success;
            success = PInvoke.SetTestsetGPIBAddress(_handle, Gpib_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Starts trigger.
        /// </summary>
        public int Trigg()
        {
            int success;
            success = PInvoke.Trigg(_handle);
            // Trigg starts a trigger. Use Wait or GetOperationCompleteFlag to find out when it has
            // finished.
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the Troubleshooting Mode.
        /// </summary>
        ///<param name="Ts_Mode">‘ON’ turns on the clock and data signal sync for troubleshooting and ‘OFF’ turns it off. Boolean type.</param>
        public int GetTroubleShootingMode(out int Ts_Mode)
        {
            int success;
            success = PInvoke.GetTroubleShootingMode(_handle, out Ts_Mode);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the Troubleshooting Mode.
        /// </summary>
        ///<param name="Ts_Mode">‘ON’ turns on the clock and data signal sync for troubleshooting and ‘OFF’ turns it off. Boolean type.</param>
        public int SetTroubleShootingMode(int Ts_Mode)
        {
            int success;
            success = PInvoke.SetTroubleShootingMode(_handle, Ts_Mode);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the address of the connected USB device.
        /// </summary>
        /// <param name="Usb_Add">Address of the connected USB device. This value is only valid on analyzers that offer USB-based instrument control. ASCII type.</param>
        public int GetUSBAddress(StringBuilder Usb_Add)
        {
            int success;
            // The value is only valid on analyzers with USB-based control.
            success = PInvoke.GetUSBAddress(_handle, Usb_Add);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Retrieves the firmware revision of the VNA DSP. ASCII type.
        /// </summary>
        /// <param name="Revision">The firmware revision of the VNA DSP. Returns string of bytes in the buffer. ASCII type.</param>
        public int GetVNADSPSoftwareVersion(StringBuilder Revision)
        {
            int success;
            success = PInvoke.GetVNADSPSoftwareVersion(_handle, Revision);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Turns VNA on/off.
        /// </summary>
        public int SetVNAOff()
        {
            int success;
            // No state argument is passed, so this call only turns the VNA off.
            success = PInvoke.SetVNAOff(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Retrieves the firmware revision of the remote module software. ASCII type.
        /// </summary>
        /// <param name="Version">The firmware revision of the remote moudle software. Returns string of bytes in the buffer. ASCII type.</param>
        public int GetVNASoftwareVersion(StringBuilder Version)
        {
            int success;
            success = PInvoke.GetVNASoftwareVersion(_handle, Version);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// This command prevents the analyzer from executing switching or additional commands until the previous switching has completed. As a result, this command halts the instruments SCPI interface until the operation is complete.
        /// </summary>
        public int Wait()
        {
            int success;
            // The SCPI interface is blocked until the switching finishes, so this call can take a
            // while.
            success = PInvoke.Wait(_handle);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables the automatic source DUT upper-power protection.
        /// </summary>
        /// <param name="State">Automatic RF source DUT upper-power protection state. Set to ON to enable upper-power protection. Boolean type.</param>
        public int GetAutomaticDUTProtection(out int State)
        {
            int success;
            // This only reads the state, even though the summary says enable or disable.
            success = PInvoke.GetAutomaticDUTProtection(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables the automatic source DUT upper-power protection.
        /// </summary>
        /// <param name="State">Automatic RF source DUT upper-power protection state. Set to ON to enable upper-power protection. Boolean type.</param>
        public int SetAutomaticDUTProtection(int State)
        {
            int success;
            success = PInvoke.SetAutomaticDUTProtection(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the bias tees hold state.
        /// </summary>
        /// <param name="State">The bias tees hold state. Boolean type.</param>
        public int GetBiasTeesHoldState(out int State)
        {
            int success;
            success = PInvoke.GetBiasTeesHoldState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the bias tees hold state.
        /// </summary>
        /// <param name="State">The bias tees hold state. Boolean type.</param>
        public int SetBiasTeesHoldState(int State)
        {
            int success;
            success = PInvoke.SetBiasTeesHoldState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF power state of the module when performing a test set control soft key function such as port mapping.
        /// </summary>
        ///<param name="State">RF power state. Boolean type.</param>
        public int GetRFOutputHoldState(out int State)
        {
            int success;
            success = PInvoke.GetRFOutputHoldState(_handle, out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF power state for module when performing test set control functions such as port mapping.
        /// </summary>
        ///<param name="State">RF power state. Boolean type.</param>
        public int SetRFOutputHoldState(int State)
        {
            int success;
            success = PInvoke.SetRFOutputHoldState(_handle, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Returns a value whether or not broadband mode is enabled or disabled for the specifiedin channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="State">Broadband mode state. Boolean value.</param>
        public int GetTestsetBroadband(int Channel,out int State)
        {
            int success;
            // Channel picks the channel. Broadband mode comes back as an int flag.
            success = PInvoke.GetTestsetBroadband(_handle , Channel ,out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables broadband mode in the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="State">Broadband mode state. Boolean value.</param>
        public int SetTestsetBroadband(int Channel, int State)
        {
            int success;
            success = PInvoke.SetTestsetBroadband(_handle, Channel, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the LO divisor factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Divisor">LO divisor value. Integer value.</param>
        public int GetTestsetLODivisor(int Channel,out int Divisor)
        {
            int success;
            // The divisor and multiplier apply together on a channel. For example, a multiplier of
            // 2 and a divisor of 1 doubles the frequency.
            success = PInvoke.GetTestsetLODivisor(_handle , Channel ,out Divisor);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the LO divisor factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Divisor">LO divisor value. Integer value.</param>
        public int SetTestsetLODivisor(int Channel, int Divisor)
        {
            int success;
            success = PInvoke.SetTestsetLODivisor(_handle, Channel, Divisor);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the LO multiplier factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Multiplier">LO multiplier value. Integer value.</param>
        public int GetTestsetLOMultiplier(int Channel,out int Multiplier)
        {
            int success;
            success = PInvoke.GetTestsetLOMultiplier(_handle , Channel ,out Multiplier);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the LO multiplier factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Multiplier">LO multiplier value. Integer value.</param>
        public int SetTestsetLOMultiplier(int Channel, int Multiplier)
        {
            int success;
            success = PInvoke.SetTestsetLOMultiplier(_handle, Channel, Multiplier);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF divisor factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Divisor">RF divisor value. Integer value.</param>
        public int GetTestsetRFDivisor(int Channel,out int Divisor)
        {
            int success;
            success = PInvoke.GetTestsetRFDivisor(_handle , Channel ,out Divisor);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF divisor factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Divisor">RF divisor value. Integer value.</param>
        public int SetTestsetRFDivisor(int Channel, int Divisor)
        {
            int success;
            success = PInvoke.SetTestsetRFDivisor(_handle, Channel, Divisor);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF multiplier factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Multiplier">RF multiplier value. Integer value.</param>
        public int GetTestsetRFMultiplier(int Channel,out int Multiplier)
        {
            int success;
            success = PInvoke.GetTestsetRFMultiplier(_handle , Channel ,out Multiplier);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF multiplier factor of the specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Multiplier">RF multiplier value. Integer value.</param>
        public int SetTestsetRFMultiplier(int Channel, int Multiplier)
        {
            int success;
            success = PInvoke.SetTestsetRFMultiplier(_handle, Channel, Multiplier);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF start frequency of a specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Frequency">RF start frequency in Hz. Real value.</param>
        public int GetTestsetStartFrequency(int Channel,out double Frequency)
        {
            int success;
            // Frequency is a double in Hz.
            success = PInvoke.GetTestsetStartFrequency(_handle, Channel ,out Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF start frequency of a specified channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Frequency">RF start frequency in Hz. Real value.</param>
        public int SetTestsetStartFrequency(int Channel, double Frequency)
        {
            int success;
            success = PInvoke.SetTestsetStartFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the state of the test set control in the current channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="State">Test set control state. Boolean value.</param>
        public int GetTestsetState(int Channel,out int State)
        {
            int success;
            success = PInvoke.GetTestsetState(_handle , Channel ,out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Enables or disables test set control in the current channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="State">Test set control state. Boolean value.</param>
        public int SetTestsetState(int Channel, int State)
        {
            int success;
            success = PInvoke.SetTestsetState(_handle, Channel, State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the RF stop frequency of a channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Frequency">RF stop frequency in Hz. Real value.</param>
        public int GetTestsetStopFrequency(int Channel,out double Frequency)
        {
            int success;
            success = PInvoke.GetTestsetStopFrequency(_handle, Channel ,out Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the RF stop frequency for a channel.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Frequency">RF stop frequency in Hz. Real value.</param>
        public int SetTestsetStopFrequency(int Channel, double Frequency)
        {
            int success;
            // The stop frequency is in Hz and is set for each channel, alongside the start
            // frequency.
            success = PInvoke.SetTestsetStopFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the waveguide comb generator drive state of a specified channel.
        /// </summary>
        ///<param name="Channel">The Channel numbers is displayed as str(n) for an active measurement channel number. ASCII type.</param>
        ///<param name="State">:WGu enables the waveguide comb generator drive. :NONEnables the normal drive of the test port. ASCII type.</param>
        public int GetTestsetWaveguide(int Channel,out int State)
        {
            int success;
            // State is an int code for waveguide or normal drive, even though the parameter text
            // says ASCII.
            success = PInvoke.GetTestsetWaveguide(_handle , Channel ,out State);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the waveguide comb generator drive state for a specified channel.
        /// </summary>
        ///<param name="Channel">The Channel numbers is displayed as str(n) for an active measurement channel number. ASCII type.</param>
        ///<param name="Waveguide">:WGu enables the waveguide comb generator drive. :NONEnables the normal drive of the test port. ASCII type.</param>
        public int SetTestsetWaveguide(int Channel,int Waveguide)
        {
            int success;
            success = PInvoke.SetTestsetWaveguide(_handle, Channel, Waveguide);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the active trace number.
        /// </summary>
        ///<param name="Channel">The Channel numbers is displayed for an active measurement channel number. Integer value.</param>
        ///<param name="Trace">Trace number of the active measurement that you want to be made active. Integer value.</param>
        public int GetActiveTrace(int Channel,out int Trace)
        {
            int success;
            // Channel picks which channel's active trace is read.
            success = PInvoke.GetActiveTrace(_handle , Channel , out Trace);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the active trace number.
        /// </summary>
        ///<param name="Channel">The Channel numbers is displayed for an active measurement channel number. Integer value.</param>
        ///<param name="Trace">Trace number of the active measurement that you want to be made active. Integer value.</param>
        public int SetActiveTrace(int Channel,int Trace)
        {
            int success;
            success = PInvoke.SetActiveTrace(_handle , Channel , Trace);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the state AND balance device type for a measurement channel and trace number.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Balance_Type">Balance parameter type. ASCII type.</param>
        public int GetBalanceDeviceType(int Channel, int Trace, out int Balance_Type)
        {
            int success;
            // Trace refers to the trace chosen through SetActiveTrace, so set that trace first.
            success = PInvoke.GetBalanceDeviceType(_handle, Channel, Trace, out Balance_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the state AND balance device type for a measurement channel and trace number.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Balance_Type">Balance parameter type. ASCII type.</param>
        public int SetBalanceDeviceType(int Channel, int Trace, int Balance_Type)
        {
            int success;
            success = PInvoke.SetBalanceDeviceType(_handle, Channel, Trace, Balance_Type);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the drive port mixed-mode format for balanced devices using calibration mnemonics.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Format">Drive port mixed-mode format. ASCII type.</param>
        public int GetD1S0MixedModeFormat(int Channel, int Trace, out int Format)
        {
            int success;
            // Format is an int code for the mixed-mode format.
            success = PInvoke.GetD1S0MixedModeFormat(_handle, Channel, Trace, out Format);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the drive port mixed-mode format for balanced devices using calibration mnemonics.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Format">Receive or drive port mixed-mode format. ASCII type.</param>
        public int SetD1S0MixedModeFormat(int Channel, int Trace, int Format)
        {
            int success;
            success = PInvoke.SetD1S0MixedModeFormat(_handle, Channel, Trace, Format);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the receive port single-ended topology using the numeric source and receiver values from a trace’s s-parameters.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Topology">Single-ended receive port topology. ASCII type.</param>
        public int GetD1S0Topology(int Channel, int Trace, out int Topology)
        {
            int success;
            // Topology is an int code for the single-ended receive port.
            success = PInvoke.GetD1S0Topology(_handle, Channel, Trace, out Topology);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the receive port single-ended topology using the numeric source and receiver values from a trace’s s-parameters.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Topology">Single-ended topology. ASCII type.</param>
        public int SetD1S0Topology(int Channel, int Trace, int Topology)
        {
            int success;
            success = PInvoke.SetD1S0Topology(_handle, Channel, Trace, Topology);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the port response using the disabled format.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Format">Response using disabled format. ASCII type.</param>
        public int GetD1S1MixedModeFormat(int Channel, int Trace, out int Format)
        {
            int success;
            success = PInvoke.GetD1S1MixedModeFormat(_handle, Channel, Trace, out Format);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Sets the port response using the disabled format.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Format">Response using disabled format. ASCII type.</param>
        public int SetD1S1MixedModeFormat(int Channel, int Trace, int Format)
        {
            int success;
            success = PInvoke.SetD1S1MixedModeFormat(_handle, Channel, Trace, Format);
            PInvoke.TestForError(_handle, success);
            return success;
        }
        /// <summary>
        /// Gets the port response to use the disabled topology.
        /// </summary>
        ///<param name="Channel">Specified channel number. Integer value.</param>
        ///<param name="Trace">Trace number is subordinate to the previously chosen a active trace. Integer value.</param>
        ///<param name="Topology">Response with disabled topology. ASCII type.</param>
        public int GetD1S1Topology(int Channel, int Trace, out int Topology)
        {
            int success;
            success = PInvoke.GetD1S1Topology(_handle, Channel, Trace, out Topology);
            PInvoke.TestForError(_handle, success);
            return success;
        }

    }
}
