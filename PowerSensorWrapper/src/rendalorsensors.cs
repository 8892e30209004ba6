/*
 * Wraps one native instrument session, held as a handle, and forwards each operation to an
 * exported function of a native library through the nested PInvoke class. Every public method
 * passes the same HandleRef and hands the returned status to TestForError. A negative status
 * becomes an ExternalException whose message comes from GetError, and a zero or positive status
 * goes back to the caller. A session is opened by a constructor, used through the configure,
 * measure, query and typed attribute methods, and closed once by Dispose or, failing that, by the
 * finalizer. The attribute methods cast an enum value to the integer attribute id that the native
 * Get/SetAttribute functions expect.
 */
namespace PowerSensorWrapper
{
    /// <summary>
    /// Serializable, but the handle field below is NonSerialized, so a deserialized instance
    /// carries a default HandleRef with a zero pointer rather than a live session.
    /// </summary>
    [System.Serializable]
    public class rendalorsensors : System.IDisposable
    {
        /// <summary>
        /// HandleRef pairs the native pointer with this wrapper, which keeps the wrapper reachable
        /// until each native call returns, so the finalizer cannot close the session while a call
        /// is still using it.
        /// </summary>
        [System.NonSerialized]
        private System.Runtime.InteropServices.HandleRef _handle;

        /// <summary>
        /// Runs only when Dispose was never called, because Dispose suppresses finalization; it
        /// takes the same guarded path, so a session is never closed twice.
        /// </summary>
        ~rendalorsensors()
        {
            Dispose(false);
        }

        /// <summary>
        /// Starts true so that a constructor that throws before its last line leaves _disposed
        /// true, and the finalizer then skips close; each constructor sets it false only after the
        /// handle is stored and, where checked, the init status has passed.
        /// </summary>
        private bool _disposed = true;

        /// <summary>
        /// Adopts an existing native handle without calling init and without any check; from here
        /// on this wrapper owns it and closes it on Dispose, so the caller must not close the same
        /// pointer separately.
        /// </summary>
        public rendalorsensors(System.IntPtr Instrument_Handle)
        {
            _handle = new System.Runtime.InteropServices.HandleRef(this, Instrument_Handle);
            _disposed = false;
        }

        /// <summary>
        /// Opens a new session with init; ID_Query and Reset_Device reach the library as 1 for true
        /// and 0 for false through Convert.ToUInt16.
        /// </summary>
        public rendalorsensors(string Resource_Name, bool ID_Query, bool Reset_Device)
        {
            System.IntPtr Instrument_Handle;
            int error = PInvoke.init(Resource_Name, System.Convert.ToUInt16(ID_Query), System.Convert.ToUInt16(Reset_Device), out Instrument_Handle);
            // The handle from init is wrapped before the status is checked, so ThrowError can pass
            // this session to GetError when it builds the exception message.
            _handle = new System.Runtime.InteropServices.HandleRef(this, Instrument_Handle);
            // A negative status throws here while _disposed is still true, so neither Dispose nor
            // the finalizer will call close on whatever handle init wrote.
            PInvoke.TestForError(_handle, error);
            _disposed = false;
        }

        /// <summary>
        /// Same flow as the three-argument constructor, but calls InitWithOptions and passes
        /// Option_String to the library unchanged as a default ANSI-marshalled string.
        /// </summary>
        public rendalorsensors(string Resource_Name, bool ID_Query, bool Reset_Device, string Option_String)
        {
            System.IntPtr Instrument_Handle;
            int error = PInvoke.InitWithOptions(Resource_Name, System.Convert.ToUInt16(ID_Query), System.Convert.ToUInt16(Reset_Device), Option_String, out Instrument_Handle);
            _handle = new System.Runtime.InteropServices.HandleRef(this, Instrument_Handle);
            // Checked in the same order as above: wrap first, then test, then mark the object
            // live.
            PInvoke.TestForError(_handle, error);
            _disposed = false;
        }

        /// <summary>
        /// Raw session pointer; it reads IntPtr.Zero after Dispose, and the caller must not close
        /// it while this wrapper still owns it.
        /// </summary>
        public System.IntPtr Handle
        {
            get { return _handle.Handle; }
        }

        /// <summary>
        /// Like every operation below, this makes one native call with the shared handle, throws
        /// through TestForError on a negative status, and otherwise returns the status, so a caller
        /// only ever sees 0 or a positive code. Mode is a raw int and is not range-checked here.
        /// </summary>
        public int ConfigureAcquisitionMode(string Channel_Name, int Mode)
        {
            int error = PInvoke.ConfigureAcquisitionMode(_handle, Channel_Name, Mode);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Applies to the whole session: no channel name is passed, unlike most configure calls.
        /// </summary>
        public int ConfigureUnits(int Units)
        {
            int error = PInvoke.ConfigureUnits(_handle, Units);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Passes the operator code and both channel names unchanged and in this order; the wrapper
        /// does not check that the names differ or that the operator suits them.
        /// </summary>
        public int ConfigureMeasurement(int Math_Operator, string Channel_Name_One, string Channel_Name_Two)
        {
            int error = PInvoke.ConfigureMeasurement(_handle, Math_Operator, Channel_Name_One, Channel_Name_Two);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// The bool becomes ushort 1 or 0, the same conversion every bool parameter in this class
        /// uses before crossing into native code.
        /// </summary>
        public int ConfigureRangeAutoEnabled(string Channel_Name, bool Range_Auto_Enabled)
        {
            int error = PInvoke.ConfigureRangeAutoEnabled(_handle, Channel_Name, System.Convert.ToUInt16(Range_Auto_Enabled));
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same bool-to-ushort conversion as ConfigureRangeAutoEnabled, with the channel name
        /// marshalled as an ANSI string.
        /// </summary>
        public int ConfigureAveragingAutoEnabled(string Channel_Name, bool Averaging_Auto_Enabled)
        {
            int error = PInvoke.ConfigureAveragingAutoEnabled(_handle, Channel_Name, System.Convert.ToUInt16(Averaging_Auto_Enabled));
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Frequency is forwarded as a double with no unit conversion or validation in the wrapper.
        /// </summary>
        public int ConfigureCorrectionFrequency(string Channel_Name, double Frequency)
        {
            int error = PInvoke.ConfigureCorrectionFrequency(_handle, Channel_Name, Frequency);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Offset is forwarded unchanged; the wrapper does not compare it with any configured
        /// range.
        /// </summary>
        public int ConfigureOffset(string Channel_Name, double Offset)
        {
            int error = PInvoke.ConfigureOffset(_handle, Channel_Name, Offset);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Lower and upper bounds are sent in that order; nothing here checks that Range_Lower is
        /// below Range_Upper, so a rejected pair only shows up as a negative status and an
        /// exception.
        /// </summary>
        public int ConfigureRange(string Channel_Name, double Range_Lower, double Range_Upper)
        {
            int error = PInvoke.ConfigureRange(_handle, Channel_Name, Range_Lower, Range_Upper);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Averaging_Count goes through as an int; if the library refuses zero, negative or
        /// oversized counts, the refusal arrives as a negative status and throws.
        /// </summary>
        public int ConfigureAveragingCount(string Channel_Name, int Averaging_Count)
        {
            int error = PInvoke.ConfigureAveragingCount(_handle, Channel_Name, Averaging_Count);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Correction is sent even when Correction_Enabled is false; the wrapper leaves it to the
        /// library how the value is used.
        /// </summary>
        public int ConfigureDutyCycleCorrection(string Channel_Name, bool Correction_Enabled, double Correction)
        {
            int error = PInvoke.ConfigureDutyCycleCorrection(_handle, Channel_Name, System.Convert.ToUInt16(Correction_Enabled), Correction);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Name must be allocated by the caller, whose capacity the marshaller uses for the native
        /// buffer; Buffer_Size is passed separately and is not compared with Name.Capacity, so the
        /// two should agree, e.g. new StringBuilder(256) together with Buffer_Size 256.
        /// </summary>
        public int GetChannelName(int Index, int Buffer_Size, System.Text.StringBuilder Name)
        {
            int error = PInvoke.GetChannelName(_handle, Index, Buffer_Size, Name);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Trigger_Source is a raw int code forwarded as given.
        /// </summary>
        public int ConfigureTriggerSource(int Trigger_Source)
        {
            int error = PInvoke.ConfigureTriggerSource(_handle, Trigger_Source);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Source_Channel_Name and the Slope code are forwarded unchanged.
        /// </summary>
        public int ConfigureInternalTrigger(string Source_Channel_Name, int Slope)
        {
            int error = PInvoke.ConfigureInternalTrigger(_handle, Source_Channel_Name, Slope);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Session-wide level: no channel argument is sent.
        /// </summary>
        public int ConfigureInternalTriggerLevel(double Trigger_Level)
        {
            int error = PInvoke.ConfigureInternalTriggerLevel(_handle, Trigger_Level);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same shape as ConfigureInternalTrigger but bound to the external-trigger entry point.
        /// </summary>
        public int ConfigureExternalTrigger(string Source_Channel_Name, int Slope)
        {
            int error = PInvoke.ConfigureExternalTrigger(_handle, Source_Channel_Name, Slope);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// The enabled flag becomes 1 or 0, and the delay time is sent whether or not the flag is
        /// set.
        /// </summary>
        public int ConfigureTriggerDelay(bool Trigger_Delay_Enabled, double Trigger_Delay_Time)
        {
            int error = PInvoke.ConfigureTriggerDelay(_handle, System.Convert.ToUInt16(Trigger_Delay_Enabled), Trigger_Delay_Time);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// The immunity factor is sent even when the flag is false, just as the delay time is in
        /// ConfigureTriggerDelay.
        /// </summary>
        public int ConfigureTriggerNoiseImmunity(bool Trigger_Immunity_Enabled, int Trigger_Immunity_Factor)
        {
            int error = PInvoke.ConfigureTriggerNoiseImmunity(_handle, System.Convert.ToUInt16(Trigger_Immunity_Enabled), Trigger_Immunity_Factor);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Slot_Count and Slot_Width are forwarded as given; their product is not computed or
        /// checked here.
        /// </summary>
        public int ConfigureTimeSlot(string Channel_Name, int Slot_Count, double Slot_Width)
        {
            int error = PInvoke.ConfigureTimeSlot(_handle, Channel_Name, Slot_Count, Slot_Width);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Both exclusion times are sent even when Exclusion_Enabled is false, start time first.
        /// </summary>
        public int ConfigureTimeSlotExclusion(string Channel_Name, bool Exclusion_Enabled, double Exclusion_Time_For_Slot_Start, double Exclusion_Time_For_Slot_End)
        {
            int error = PInvoke.ConfigureTimeSlotExclusion(_handle, Channel_Name, System.Convert.ToUInt16(Exclusion_Enabled), Exclusion_Time_For_Slot_Start, Exclusion_Time_For_Slot_End);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Record length is a double and point count an int; neither is validated, and the point
        /// count is independent of any buffer later passed to ReadScopeData or FetchScopeData.
        /// </summary>
        public int ConfigureScope(string Channel_Name, double Scope_Record_Length, int Points_Per_Record)
        {
            int error = PInvoke.ConfigureScope(_handle, Channel_Name, Scope_Record_Length, Points_Per_Record);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Gate start and end times are forwarded in that order with the flag as 1 or 0.
        /// </summary>
        public int ConfigureScopeGate(string Channel_Name, bool Gate_Enabled, double Gate_Start_Time, double Gate_End_Time)
        {
            int error = PInvoke.ConfigureScopeGate(_handle, Channel_Name, System.Convert.ToUInt16(Gate_Enabled), Gate_Start_Time, Gate_End_Time);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same argument order as ConfigureScopeGate, bound to the fence entry point.
        /// </summary>
        public int ConfigureScopeFence(string Channel_Name, bool Fence_Enabled, double Fence_Start_Time, double Fence_End_Time)
        {
            int error = PInvoke.ConfigureScopeFence(_handle, Channel_Name, System.Convert.ToUInt16(Fence_Enabled), Fence_Start_Time, Fence_End_Time);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Acts on one named channel; IsZeroComplete returns a status code through its out
        /// parameter that the caller can poll.
        /// </summary>
        public int Zero(string Channel_Name)
        {
            int error = PInvoke.Zero(_handle, Channel_Name);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Session-wide variant of Zero with no channel argument.
        /// </summary>
        public int ZeroAllChannels()
        {
            int error = PInvoke.ZeroAllChannels(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Zero_Status holds whatever int the library writes; the wrapper does not interpret it,
        /// and when the call throws the value never reaches the caller.
        /// </summary>
        public int IsZeroComplete(out int Zero_Status)
        {
            int error = PInvoke.IsZeroComplete(_handle, out Zero_Status);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Max_Time_Millisecond is forwarded as the wait limit; if the library reports a timeout as
        /// a negative status, it surfaces as an ExternalException rather than a special return
        /// value.
        /// </summary>
        public int Read(int Max_Time_Millisecond, out double Result)
        {
            int error = PInvoke.Read(_handle, Max_Time_Millisecond, out Result);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Slot_Data is marshalled In/Out, so what the library writes lands in the caller's array.
        /// Slot_Data_Size is passed as given rather than taken from Slot_Data.Length, so it should
        /// not exceed the array length, and callers should treat Actual_Points, not the array
        /// length, as the count of results.
        /// </summary>
        public int ReadTimeSlotData(string Channel_Name, int Slot_Data_Size, int Max_Time_Millisecond, double[] Slot_Data, out int Actual_Points)
        {
            int error = PInvoke.ReadTimeSlotData(_handle, Channel_Name, Slot_Data_Size, Max_Time_Millisecond, Slot_Data, out Actual_Points);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same buffer rules as ReadTimeSlotData: Record_Buffer_Size is not derived from
        /// Record_Buffer.Length, and Actual_Points gives the number of results.
        /// </summary>
        public int ReadScopeData(string Channel_Name, int Record_Buffer_Size, int Max_Time_Millisecond, double[] Record_Buffer, out int Actual_Points)
        {
            int error = PInvoke.ReadScopeData(_handle, Channel_Name, Record_Buffer_Size, Max_Time_Millisecond, Record_Buffer, out Actual_Points);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Initiate, IsMeasurementComplete and Fetch each make one native call; unlike Read, none
        /// of them takes a timeout, so any waiting between them is up to the caller.
        /// </summary>
        public int Initiate()
        {
            int error = PInvoke.Initiate(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Measurement_Status is a raw int from the library, returned without interpretation.
        /// </summary>
        public int IsMeasurementComplete(out int Measurement_Status)
        {
            int error = PInvoke.IsMeasurementComplete(_handle, out Measurement_Status);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Reading is valid only when no exception was thrown; a negative status throws before the
        /// caller sees it.
        /// </summary>
        public int Fetch(out double Reading)
        {
            int error = PInvoke.Fetch(_handle, out Reading);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Takes a measurement value supplied by the caller, not one stored in the wrapper, and
        /// returns the library's range code in Range_Type.
        /// </summary>
        public int QueryResultRangeType(double Measurement_Value, out int Range_Type)
        {
            int error = PInvoke.QueryResultRangeType(_handle, Measurement_Value, out Range_Type);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Sends a single abort call; the wrapper holds no acquisition state of its own to reset.
        /// </summary>
        public int Abort()
        {
            int error = PInvoke.Abort(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Single call with only the handle; no channel or level is involved.
        /// </summary>
        public int SendSoftwareTrigger()
        {
            int error = PInvoke.SendSoftwareTrigger(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same buffer rules as ReadTimeSlotData but without a timeout argument.
        /// </summary>
        public int FetchTimeSlotData(string Channel_Name, int Slot_Data_Size, double[] Buffer_Data, out int Actual_Points)
        {
            int error = PInvoke.FetchTimeSlotData(_handle, Channel_Name, Slot_Data_Size, Buffer_Data, out Actual_Points);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same buffer rules as ReadScopeData but without a timeout; the count comes back in
        /// Actual_Data_Points.
        /// </summary>
        public int FetchScopeData(string Channel_Name, int Record_Buffer_Size, double[] Record_Buffer, out int Actual_Data_Points)
        {
            int error = PInvoke.FetchScopeData(_handle, Channel_Name, Record_Buffer_Size, Record_Buffer, out Actual_Data_Points);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// The wrapper caches no attribute values, so values read earlier through the Get methods
        /// are not refreshed here and must be read again if needed.
        /// </summary>
        public int reset()
        {
            int error = PInvoke.reset(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Single native call; like reset, it changes no state inside the wrapper.
        /// </summary>
        public int ResetWithDefaults()
        {
            int error = PInvoke.ResetWithDefaults(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Single native call with only the handle.
        /// </summary>
        public int Disable()
        {
            int error = PInvoke.Disable(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Self_Test_Message is passed without a size, so its capacity must already be large
        /// enough; Self_Test_Result is a short, unlike the int status codes returned elsewhere.
        /// </summary>
        public int self_test(out short Self_Test_Result, System.Text.StringBuilder Self_Test_Message)
        {
            int error = PInvoke.self_test(_handle, out Self_Test_Result, Self_Test_Message);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Neither StringBuilder has a size argument, so each needs enough capacity before the
        /// call.
        /// </summary>
        public int revision_query(System.Text.StringBuilder Instrument_Driver_Revision, System.Text.StringBuilder Firmware_Revision)
        {
            int error = PInvoke.revision_query(_handle, Instrument_Driver_Revision, Firmware_Revision);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// The query's own status is checked too, so a failing query throws instead of returning
        /// Error_Code; a non-negative return means Error_Code and Error_Message hold the library's
        /// answer.
        /// </summary>
        public int error_query(out int Error_Code, System.Text.StringBuilder Error_Message)
        {
            int error = PInvoke.error_query(_handle, out Error_Code, Error_Message);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Only the handle is passed; the wrapper holds no attribute cache of its own to clear.
        /// </summary>
        public int InvalidateAllAttributes()
        {
            int error = PInvoke.InvalidateAllAttributes(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Buffer_Size travels separately from Coercion_Record's capacity, as in GetChannelName,
        /// and a positive return is passed back unchanged for the caller to interpret.
        /// </summary>
        public int GetNextCoercionRecord(int Buffer_Size, System.Text.StringBuilder Coercion_Record)
        {
            int error = PInvoke.GetNextCoercionRecord(_handle, Buffer_Size, Coercion_Record);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Same buffer contract as GetNextCoercionRecord.
        /// </summary>
        public int GetNextInterchangeWarning(int Buffer_Size, System.Text.StringBuilder Interchange_Warning)
        {
            int error = PInvoke.GetNextInterchangeWarning(_handle, Buffer_Size, Interchange_Warning);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Single call with only the handle.
        /// </summary>
        public int ClearInterchangeWarnings()
        {
            int error = PInvoke.ClearInterchangeWarnings(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Single call with only the handle.
        /// </summary>
        public int ResetInterchangeCheck()
        {
            int error = PInvoke.ResetInterchangeCheck(_handle);
            PInvoke.TestForError(_handle, error);
            return error;
        }

        /// <summary>
        /// Closes the session, then suppresses the finalizer so close is not attempted again from
        /// the finalizer thread.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The explicit and finalizer paths run the same branch; _disposed makes close run at most
        /// once per instance.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (!_disposed)
            {
                // close's status is not passed to TestForError, so disposal does not throw even if
                // close reports a failure.
                PInvoke.close(_handle);
                // Replacing the HandleRef zeroes the pointer and drops the reference to this
                // object, so Handle then reads IntPtr.Zero and any later method passes a zero
                // handle to the library.
                _handle = new System.Runtime.InteropServices.HandleRef(null, System.IntPtr.Zero);
            }
            // Set outside the if so that repeated Dispose calls, or a finalizer after a failed
            // constructor, remain no-ops.
            _disposed = true;
        }

        // return the attribute value
        public int GetInt32(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel)
        {
            // The enum value is cast to the native attribute id; val is returned only when the
            // status is non-negative, because TestForError throws first otherwise.
            int val;
            PInvoke.TestForError(_handle, PInvoke.GetAttributeViInt32(_handle, repeatedCapabilityOrChannel, (int)propertyId, out val));
            return val;
        }
        // return the attribute value
        public int GetInt32(rendalorsensorsProperties propertyId)
        {
            // Forwards an empty channel string to the two-argument overload; the same pattern
            // holds for every single-argument Get and Set below.
            return GetInt32(propertyId, "");
        }
        // return the attribute value
        public double GetDouble(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel)
        {
            double val;
            // Same flow as GetInt32, using the ViReal64 entry point.
            PInvoke.TestForError(_handle, PInvoke.GetAttributeViReal64(_handle, repeatedCapabilityOrChannel, (int)propertyId, out val));
            return val;
        }
        // return the attribute value
        public double GetDouble(rendalorsensorsProperties propertyId)
        {
            // Delegates with an empty channel string.
            return GetDouble(propertyId, "");
        }
        // return the attribute value
        public string GetString(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel)
        {
            // The first attempt uses a fixed 512-character buffer, and its size is passed as
            // Buffer_Size.
            const int bufferSize = 512;
            System.Text.StringBuilder val = new System.Text.StringBuilder(bufferSize);
            int error = PInvoke.GetAttributeViString(_handle, repeatedCapabilityOrChannel, (int)propertyId, bufferSize, val);
            // Negative status throws directly through ThrowError.
            if (error < 0)
            {
                PInvoke.ThrowError(_handle, error);
            }
            else if (error > 0)
            {
                // The code treats a positive status as the buffer size needed and retries once
                // with that size: a status of 700 raises Capacity to 700 and the second call
                // passes 700; the second status is only tested for being negative, so there is no
                // further retry.
                val.Capacity = error;
                PInvoke.TestForError(_handle, PInvoke.GetAttributeViString(_handle, repeatedCapabilityOrChannel, (int)propertyId, error, val));
            }
            // When the first call returns 0, the 512-character buffer already holds the value and
            // is returned as is.
            return val.ToString();
        }
        // return the attribute value
        public string GetString(rendalorsensorsProperties propertyId)
        {
            // Delegates with an empty channel string.
            return GetString(propertyId, "");
        }

        public bool GetBoolean(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel)
        {
            ushort val;
            // The native boolean comes back as a ushort.
            PInvoke.TestForError(_handle, PInvoke.GetAttributeViBoolean(_handle, repeatedCapabilityOrChannel, (int)propertyId, out val));
            // Convert.ToBoolean maps 0 to false and any other value to true.
            return System.Convert.ToBoolean(val);
        }

        // return the attribute value
        public bool GetBoolean(rendalorsensorsProperties propertyId)
        {
            // Delegates with an empty channel string.
            return GetBoolean(propertyId, "");
        }

        public void SetInt32(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel, int val)
        {
            // Setters return nothing: a negative status throws, and a positive status is
            // discarded.
            PInvoke.TestForError(_handle, PInvoke.SetAttributeViInt32(_handle, repeatedCapabilityOrChannel, (int)propertyId, val));
        }

        public void SetInt32(rendalorsensorsProperties propertyId, int val)
        {
            // Delegates with an empty channel string.
            SetInt32(propertyId, "", val);
        }

        public void SetDouble(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel, double val)
        {
            // Same flow as SetInt32 with the ViReal64 entry point.
            PInvoke.TestForError(_handle, PInvoke.SetAttributeViReal64(_handle, repeatedCapabilityOrChannel, (int)propertyId, val));
        }

        public void SetDouble(rendalorsensorsProperties propertyId, double val)
        {
            SetDouble(propertyId, "", val);
        }

        public void SetString(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel, string val)
        {
            // The value is marshalled as an ANSI string with no length argument.
            PInvoke.TestForError(_handle, PInvoke.SetAttributeViString(_handle, repeatedCapabilityOrChannel, (int)propertyId, val));
        }

        public void SetString(rendalorsensorsProperties propertyId, string val)
        {
            SetString(propertyId, "", val);
        }

        public void SetBoolean(rendalorsensorsProperties propertyId, string repeatedCapabilityOrChannel, bool val)
        {
            // The bool is sent as ushort 1 or 0, matching how GetBoolean reads it back.
            PInvoke.TestForError(_handle, PInvoke.SetAttributeViBoolean(_handle, repeatedCapabilityOrChannel, (int)propertyId, System.Convert.ToUInt16(val)));
        }

        public void SetBoolean(rendalorsensorsProperties propertyId, bool val)
        {
            SetBoolean(propertyId, "", val);
        }

        /// <summary>
        /// Holds the native entry points and the two error helpers; it is private, so only this
        /// wrapper calls into the library.
        /// </summary>
        private class PInvoke
        {
            /// <summary>
            /// Every import binds by an explicit EntryPoint with the StdCall convention; string
            /// parameters use default ANSI marshalling, and bool values cross as ushort.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_init", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int init(string Resource_Name, ushort ID_Query, ushort Reset_Device, out System.IntPtr Instrument_Handle);

            /// <summary>
            /// Same as init with one extra ANSI string inserted before the out handle.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_InitWithOptions", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitWithOptions(string Resource_Name, ushort ID_Query, ushort Reset_Device, string Option_String, out System.IntPtr Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureAcquisitionMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureAcquisitionMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Mode);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureUnits", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureUnits(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Units);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureMeasurement", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureMeasurement(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Math_Operator, string Channel_Name_One, string Channel_Name_Two);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureRangeAutoEnabled", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureRangeAutoEnabled(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Range_Auto_Enabled);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureAveragingAutoEnabled", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureAveragingAutoEnabled(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Averaging_Auto_Enabled);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureCorrectionFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureCorrectionFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, double Frequency);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, double Offset);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, double Range_Lower, double Range_Upper);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureAveragingCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureAveragingCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Averaging_Count);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureDutyCycleCorrection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureDutyCycleCorrection(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Correction_Enabled, double Correction);

            /// <summary>
            /// StringBuilder is marshalled as a writable buffer of its current capacity.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetChannelName", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelName(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Index, int Buffer_Size, System.Text.StringBuilder Name);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureTriggerSource", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureTriggerSource(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trigger_Source);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureInternalTrigger", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureInternalTrigger(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_Channel_Name, int Slope);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureInternalTriggerLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureInternalTriggerLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, double Trigger_Level);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureExternalTrigger", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureExternalTrigger(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_Channel_Name, int Slope);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureTriggerDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureTriggerDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, ushort Trigger_Delay_Enabled, double Trigger_Delay_Time);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureTriggerNoiseImmunity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureTriggerNoiseImmunity(System.Runtime.InteropServices.HandleRef Instrument_Handle, ushort Trigger_Immunity_Enabled, int Trigger_Immunity_Factor);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureTimeSlot", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureTimeSlot(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Slot_Count, double Slot_Width);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureTimeSlotExclusion", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureTimeSlotExclusion(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Exclusion_Enabled, double Exclusion_Time_For_Slot_Start, double Exclusion_Time_For_Slot_End);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureScope", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureScope(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, double Scope_Record_Length, int Points_Per_Record);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureScopeGate", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureScopeGate(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Gate_Enabled, double Gate_Start_Time, double Gate_End_Time);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ConfigureScopeFence", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ConfigureScopeFence(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, ushort Fence_Enabled, double Fence_Start_Time, double Fence_End_Time);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Zero", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Zero(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ZeroAllChannels", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ZeroAllChannels(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_IsZeroComplete", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int IsZeroComplete(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Zero_Status);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Read", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Read(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Max_Time_Millisecond, out double Result);

            /// <summary>
            /// In and Out together make the array's contents flow both ways, so values the library
            /// writes reach the managed array.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ReadTimeSlotData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ReadTimeSlotData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Slot_Data_Size, int Max_Time_Millisecond, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()]
            double[] Slot_Data, out int Actual_Points);

            /// <summary>
            /// Same In/Out array marshalling as ReadTimeSlotData.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ReadScopeData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ReadScopeData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Record_Buffer_Size, int Max_Time_Millisecond, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()]
            double[] Record_Buffer, out int Actual_Points);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Initiate", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Initiate(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_IsMeasurementComplete", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int IsMeasurementComplete(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Measurement_Status);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Fetch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Fetch(System.Runtime.InteropServices.HandleRef Instrument_Handle, out double Reading);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_QueryResultRangeType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int QueryResultRangeType(System.Runtime.InteropServices.HandleRef Instrument_Handle, double Measurement_Value, out int Range_Type);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Abort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Abort(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SendSoftwareTrigger", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SendSoftwareTrigger(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            /// <summary>
            /// Same In/Out array marshalling, with no timeout argument.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_FetchTimeSlotData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int FetchTimeSlotData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Slot_Data_Size, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()]
            double[] Buffer_Data, out int Actual_Points);

            /// <summary>
            /// Same In/Out array marshalling as FetchTimeSlotData.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_FetchScopeData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int FetchScopeData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Record_Buffer_Size, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()]
            double[] Record_Buffer, out int Actual_Data_Points);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_reset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int reset(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ResetWithDefaults", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ResetWithDefaults(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_Disable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Disable(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            /// <summary>
            /// Result is marshalled as a 16-bit short out value.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_self_test", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int self_test(System.Runtime.InteropServices.HandleRef Instrument_Handle, out short Self_Test_Result, System.Text.StringBuilder Self_Test_Message);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_revision_query", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int revision_query(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Instrument_Driver_Revision, System.Text.StringBuilder Firmware_Revision);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_error_query", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int error_query(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Error_Code, System.Text.StringBuilder Error_Message);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_InvalidateAllAttributes", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InvalidateAllAttributes(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetNextCoercionRecord", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNextCoercionRecord(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Buffer_Size, System.Text.StringBuilder Coercion_Record);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetNextInterchangeWarning", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNextInterchangeWarning(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Buffer_Size, System.Text.StringBuilder Interchange_Warning);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ClearInterchangeWarnings", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearInterchangeWarnings(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_ResetInterchangeCheck", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ResetInterchangeCheck(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            /// <summary>
            /// Called only from Dispose(bool), whose guard keeps it to once per instance.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_close", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int close(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            /// <summary>
            /// Takes an error code and fills Error_Message_2; no size argument is passed, so the
            /// builder's capacity must suffice.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_error_message", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int error_message(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Error_Code, System.Text.StringBuilder Error_Message_2);

            /// <summary>
            /// Attribute getters and setters share one shape: handle, channel string, integer
            /// attribute id, then a typed value.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetAttributeViInt32", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAttributeViInt32(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, out int Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetAttributeViReal64", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAttributeViReal64(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, out double Attribute_Value);

            /// <summary>
            /// Its return is read by GetString as either an error (negative) or a required buffer
            /// size (positive).
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetAttributeViString", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAttributeViString(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, int Buffer_Size, System.Text.StringBuilder Attribute_Value);

            /// <summary>
            /// ViBoolean values cross as ushort in both directions.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetAttributeViBoolean", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAttributeViBoolean(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, out ushort Attribute_Value);

            /// <summary>
            /// Session-typed attribute values cross as HandleRef.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetAttributeViSession", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAttributeViSession(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, out System.Runtime.InteropServices.HandleRef Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SetAttributeViInt32", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAttributeViInt32(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, int Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SetAttributeViReal64", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAttributeViReal64(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, double Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SetAttributeViString", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAttributeViString(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, string Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SetAttributeViBoolean", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAttributeViBoolean(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, ushort Attribute_Value);

            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_SetAttributeViSession", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAttributeViSession(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Channel_Name, int Attribute_ID, System.Runtime.InteropServices.HandleRef Attribute_Value);

            /// <summary>
            /// ThrowError calls this twice: first with size 0 and a null buffer to learn the
            /// length, then with a buffer of that capacity.
            /// </summary>
            [System.Runtime.InteropServices.DllImport("rendalorsensors_32.dll", EntryPoint = "rendalorsensors_GetError", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetError(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Error_Code, int Buffer_Size, System.Text.StringBuilder Description);

            /// <summary>
            /// Returns the status unchanged when it is zero or positive so callers can pass
            /// positive codes on; a negative status never returns, because ThrowError always
            /// throws.
            /// </summary>
            public static int TestForError(System.Runtime.InteropServices.HandleRef handle, int status)
            {
                if (status < 0)
                {
                    ThrowError(handle, status);
                }
                return status;
            }

            /// <summary>
            /// Builds the exception text from GetError for the same handle, so it works even while
            /// the constructors are still checking init.
            /// </summary>
            public static int ThrowError(System.Runtime.InteropServices.HandleRef handle, int code)
            {
                int errorCode;
                // A size query: with Buffer_Size 0 and no buffer, the return value is taken as the
                // needed length.
                int bufferSize = GetError(handle, out errorCode, 0, null);
                System.Text.StringBuilder buffer = new System.Text.StringBuilder();
                // A negative size skips the second call, leaving the message empty.
                if (bufferSize >= 0)
                {
                    buffer.Capacity = bufferSize;
                    GetError(handle, out errorCode, bufferSize, buffer);
                }
                // The exception's ErrorCode is the status passed in as code, not the errorCode
                // written by GetError, and the message is whatever GetError filled; the int return
                // type is never reached.
                throw new System.Runtime.InteropServices.ExternalException(buffer.ToString(), code);
            }
        }
    }
}
