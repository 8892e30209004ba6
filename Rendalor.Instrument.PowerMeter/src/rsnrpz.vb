' File    : rsnrpz.vb
' Purpose : Visual Basic wrapper around rsnrpz_32.dll

Partial Public Class rsnrpz
    Implements IDisposable
    ''' <summary>
    ''' Every native call receives this handle, as the first argument everywhere except
    ''' long_distance_setup. A HandleRef keeps the object it wraps reachable until the native call
    ''' returns.
    ''' </summary>
    Private _handle As System.Runtime.InteropServices.HandleRef
    Private _disposed As Boolean = False
    ''' <summary>
    '''   Returns the instrument session handle.  Use this if you need to make PInvoke calls directly.
    ''' </summary>
    Public ReadOnly Property Handle() As IntPtr
        Get
            ' Only the raw pointer leaves here. Unlike the HandleRef kept in the field, an IntPtr
            ' keeps nothing reachable, so keep a reference to this wrapper for as long as direct
            ' calls use the value.
            Return _handle.Handle
        End Get
    End Property
    ''' <summary>
    ''' Resource_Name is marshalled as an ANSI string. ID_Query and Reset_Device are narrowed to
    ''' 16-bit flags.
    ''' </summary>
    Public Function long_distance_setup(ByVal Resource_Name As String, ByVal ID_Query As Boolean, ByVal Reset_Device As Boolean) As Integer
        Dim statusValue As Integer
        ' Here the session handle is the last argument and is passed by reference, so the call can
        ' replace _handle. The TestForError below then looks up the error text using _handle as
        ' the call left it. Both Booleans go to the driver as 1 or 0.
        statusValue = PInvoke.long_distance_setup(Resource_Name, System.Convert.ToUInt16(ID_Query), System.Convert.ToUInt16(Reset_Device), _handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' No Channel argument is passed. The call is addressed by the session handle alone.
    ''' </summary>
    Public Function chans_abort() As Integer
        Dim statusValue As Integer
        ' The driver gets only the session handle, so whatever it stops applies to the whole
        ' session. chan_abort further down narrows this to one Channel.
        statusValue = PInvoke.chans_abort(_handle)
        ' Every wrapper has this shape: native call, then TestForError, then return the status. A
        ' negative status leaves as ExternalException, so code after the call runs only on zero or
        ' positive results.
        PInvoke.TestForError(_handle, statusValue)
        ' A caller that needs to tell a warning from plain success compares this value with zero,
        ' because positive statuses come back here rather than as exceptions.
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the channel count through the caller's own Integer. The native side also takes a
    ''' 32-bit integer, so no local copy or conversion is needed, unlike the Boolean outputs further
    ''' down.
    ''' </summary>
    Public Function chans_getCount(ByRef Count As Integer) As Integer
        Dim statusValue As Integer
        ' Numeric ByRef outputs go straight through to the driver. The caller's variable may
        ' therefore already hold a driver value when TestForError throws.
        statusValue = PInvoke.chans_getCount(_handle, Count)
        PInvoke.TestForError(_handle, statusValue)
        ' Reached with Count already written by the driver. The returned status tells whether the
        ' driver added a warning to a good result.
        Return statusValue
    End Function
    ''' <summary>
    ''' Starts the whole session with no Channel argument. chan_initiate takes a channel number for
    ''' the single-channel form, and a negative status throws before the Return in both.
    ''' </summary>
    Public Function chans_initiate() As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chans_initiate(_handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Zeroes the session with no Channel argument, while chan_zero and chan_zeroAdvanced below
    ''' name a channel. Only a status comes back. chans_isZeroingComplete reads a completion flag
    ''' through the same handle without a channel.
    ''' </summary>
    Public Function chans_zero() As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chans_zero(_handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Returns the status and hands the flag back through the ByRef Boolean. A caller polling in a
    ''' loop reads the flag after each call and stops once it turns True, with any negative status
    ''' ending the loop through the exception.
    ''' </summary>
    Public Function chans_isZeroingComplete(ByRef Zeroing_Completed As Boolean) As Integer
        Dim statusValue As Integer
        ' The local is 16 bits wide to match the native UInt16 slot. Passed ByRef, a Boolean would
        ' by default marshal as a 4-byte value, which does not match the 2 bytes the driver
        ' writes.
        Dim Zeroing_Completed_asShort As UShort
        statusValue = PInvoke.chans_isZeroingComplete(_handle, Zeroing_Completed_asShort)
        ' The conversion runs before the status check, so the ByRef argument is set even when
        ' TestForError then throws. Any nonzero 16-bit value reads as True, zero as False. The
        ' local starts at zero, so a value the driver leaves untouched reads as False.
        Zeroing_Completed = System.Convert.ToBoolean(Zeroing_Completed_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Same shape as chans_isZeroingComplete: no channel, a 16-bit local filled by the driver, then
    ''' a Boolean for the caller. The status return still has to be checked for a positive warning
    ''' code.
    ''' </summary>
    Public Function chans_isMeasurementComplete(ByRef Measurement_Completed As Boolean) As Integer
        Dim statusValue As Integer
        Dim Measurement_Completed_asShort As UShort
        statusValue = PInvoke.chans_isMeasurementComplete(_handle, Measurement_Completed_asShort)
        ' Nonzero means True. The ByRef is set before TestForError runs.
        Measurement_Completed = System.Convert.ToBoolean(Measurement_Completed_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Channel and Measurement_Mode are plain 32-bit Integers with no range check in this wrapper.
    ''' An unsupported mode number therefore reaches the caller only as a negative status, which
    ''' means as ExternalException.
    ''' </summary>
    Public Function chan_mode(ByVal Channel As Integer, ByVal Measurement_Mode As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_mode(_handle, Channel, Measurement_Mode)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets start and stop in one native call, so both values pass one status check. The two single
    ''' setters below each do their own check and can fail independently of each other.
    ''' </summary>
    Public Function timing_configureExclude(ByVal Channel As Integer, ByVal Exclude_Start As Double, ByVal Exclude_Stop As Double) As Integer
        Dim statusValue As Integer
        ' The order is start, then stop. Marshalling is positional, so arguments swapped at a call
        ' site would send each value into the other's slot without any error from this wrapper.
        statusValue = PInvoke.timing_configureExclude(_handle, Channel, Exclude_Start, Exclude_Stop)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the start value. The stop value the driver holds is not part of this call, so
    ''' this wrapper leaves it as it is.
    ''' </summary>
    Public Function timing_setTimingExcludeStart(ByVal Channel As Integer, ByVal Exclude_Start As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timing_setTimingExcludeStart(_handle, Channel, Exclude_Start)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Exclude_Start goes ByRef as a pointer to the caller's Double, so the driver writes the
    ''' result straight into the caller's variable with no local in between.
    ''' </summary>
    Public Function timing_getTimingExcludeStart(ByVal Channel As Integer, ByRef Exclude_Start As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timing_getTimingExcludeStart(_handle, Channel, Exclude_Start)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Counterpart of timing_setTimingExcludeStart for the stop value. The start value is not sent.
    ''' </summary>
    Public Function timing_setTimingExcludeStop(ByVal Channel As Integer, ByVal Exclude_Stop As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timing_setTimingExcludeStop(_handle, Channel, Exclude_Stop)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' As with timing_getTimingExcludeStart, the Double is written through the caller's reference
    ''' before TestForError runs.
    ''' </summary>
    Public Function timing_getTimingExcludeStop(ByVal Channel As Integer, ByRef Exclude_Stop As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timing_getTimingExcludeStop(_handle, Channel, Exclude_Stop)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Bandwidth is an Integer here, not a Double, so it is a code or index that the driver
    ''' interprets. bandwidth_getBwList returns the driver's list as text.
    ''' </summary>
    Public Function bandwidth_setBw(ByVal Channel As Integer, ByVal Bandwidth As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.bandwidth_setBw(_handle, Channel, Bandwidth)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The Integer output needs no conversion. On a negative status the exception propagates, and
    ''' Bandwidth then holds whatever the driver wrote, if anything.
    ''' </summary>
    Public Function bandwidth_getBw(ByVal Channel As Integer, ByRef Bandwidth As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.bandwidth_getBw(_handle, Channel, Bandwidth)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' After a zero or positive status, Bandwidth_List.ToString() gives the text the driver wrote.
    ''' For example, a builder made with New StringBuilder(512) and passed with Buffer_Size 512
    ''' keeps the two bounds equal.
    ''' </summary>
    Public Function bandwidth_getBwList(ByVal Channel As Integer, ByVal Buffer_Size As Integer, ByVal Bandwidth_List As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' The marshaller sizes the native buffer from the builder's capacity, not from
        ' Buffer_Size. Create Bandwidth_List with a capacity of at least Buffer_Size characters.
        statusValue = PInvoke.bandwidth_getBwList(_handle, Channel, Buffer_Size, Bandwidth_List)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' One of three averaging set-ups in this class. This one takes a Resolution,
    ''' avg_configureAvgNSRatio takes a noise ratio and a time limit, and avg_configureAvgManual
    ''' takes a fixed Count.
    ''' </summary>
    Public Function avg_configureAvgAuto(ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_configureAvgAuto(_handle, Channel, Resolution)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Both Doubles go in one call, in the order noise ratio then time limit.
    ''' avg_setAutoNoiseSignalRatio and avg_setAutoMaxMeasuringTime each send one of them alone.
    ''' </summary>
    Public Function avg_configureAvgNSRatio(ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double, ByVal Upper_Time_Limit As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_configureAvgNSRatio(_handle, Channel, Maximum_Noise_Ratio, Upper_Time_Limit)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Count goes by value as a 32-bit Integer. avg_setCount sends the same kind of value through
    ''' its own entry point.
    ''' </summary>
    Public Function avg_configureAvgManual(ByVal Channel As Integer, ByVal Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_configureAvgManual(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Passes True as 1 and False as 0, so no other flag value can reach the driver through this
    ''' wrapper.
    ''' </summary>
    Public Function avg_setAutoEnabled(ByVal Channel As Integer, ByVal Auto_Enabled As Boolean) As Integer
        Dim statusValue As Integer
        ' Convert.ToUInt16 sends True as 1 and False as 0, matching the 16-bit flag the native
        ' signature declares.
        statusValue = PInvoke.avg_setAutoEnabled(_handle, Channel, System.Convert.ToUInt16(Auto_Enabled))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads back the flag that avg_setAutoEnabled sets. A driver value of 2 would read as True
    ''' just like 1, because the conversion tests only for nonzero.
    ''' </summary>
    Public Function avg_getAutoEnabled(ByVal Channel As Integer, ByRef Auto_Enabled As Boolean) As Integer
        Dim statusValue As Integer
        ' A fresh local is made on each call, so no flag value from an earlier call can carry over
        ' into this one.
        Dim Auto_Enabled_asShort As UShort
        statusValue = PInvoke.avg_getAutoEnabled(_handle, Channel, Auto_Enabled_asShort)
        ' Set before the status check, so Auto_Enabled is written even when the call throws.
        ' Nonzero reads as True.
        Auto_Enabled = System.Convert.ToBoolean(Auto_Enabled_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Upper_Time_Limit is a Double sent by value. avg_configureAvgNSRatio sends the same-named
    ''' value together with the noise ratio.
    ''' </summary>
    Public Function avg_setAutoMaxMeasuringTime(ByVal Channel As Integer, ByVal Upper_Time_Limit As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setAutoMaxMeasuringTime(_handle, Channel, Upper_Time_Limit)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The time limit is written through the caller's reference. No local copy sits between the
    ''' driver and the caller.
    ''' </summary>
    Public Function avg_getAutoMaxMeasuringTime(ByVal Channel As Integer, ByRef Upper_Time_Limit As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getAutoMaxMeasuringTime(_handle, Channel, Upper_Time_Limit)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets only the noise ratio. avg_configureAvgNSRatio sends it together with Upper_Time_Limit
    ''' in a single call with a single status.
    ''' </summary>
    Public Function avg_setAutoNoiseSignalRatio(ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setAutoNoiseSignalRatio(_handle, Channel, Maximum_Noise_Ratio)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The Double output goes straight to the driver by reference.
    ''' </summary>
    Public Function avg_getAutoNoiseSignalRatio(ByVal Channel As Integer, ByRef Maximum_Noise_Ratio As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getAutoNoiseSignalRatio(_handle, Channel, Maximum_Noise_Ratio)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Resolution is an Integer code, the same type that avg_configureAvgAuto takes.
    ''' </summary>
    Public Function avg_setAutoResolution(ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setAutoResolution(_handle, Channel, Resolution)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the Integer back through the caller's reference, with no conversion.
    ''' </summary>
    Public Function avg_getAutoResolution(ByVal Channel As Integer, ByRef Resolution As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getAutoResolution(_handle, Channel, Resolution)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Method is an Integer code forwarded unchanged, so only the driver knows which numbers are
    ''' valid.
    ''' </summary>
    Public Function avg_setAutoType(ByVal Channel As Integer, ByVal Method As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setAutoType(_handle, Channel, Method)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Returns the code through the caller's Integer. scope_getAutoType reads the same kind of code
    ''' for the scope.
    ''' </summary>
    Public Function avg_getAutoType(ByVal Channel As Integer, ByRef Method As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getAutoType(_handle, Channel, Method)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the count by value. This wrapper checks it against no limit, so a count the driver
    ''' rejects shows up only as an exception.
    ''' </summary>
    Public Function avg_setCount(ByVal Channel As Integer, ByVal Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setCount(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The count comes back through the caller's Integer.
    ''' </summary>
    Public Function avg_getCount(ByVal Channel As Integer, ByRef Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getCount(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Turns averaging on or off for one channel, and avg_getEnabled reads the flag back. Only 1 or
    ''' 0 can be sent.
    ''' </summary>
    Public Function avg_setEnabled(ByVal Channel As Integer, ByVal Averaging As Boolean) As Integer
        Dim statusValue As Integer
        ' The Boolean is narrowed to 1 or 0 for the 16-bit native flag.
        statusValue = PInvoke.avg_setEnabled(_handle, Channel, System.Convert.ToUInt16(Averaging))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Like the other Boolean getters in this class, it fills a 16-bit local and then converts it
    ''' for the caller.
    ''' </summary>
    Public Function avg_getEnabled(ByVal Channel As Integer, ByRef Averaging As Boolean) As Integer
        Dim statusValue As Integer
        Dim Averaging_asShort As UShort
        statusValue = PInvoke.avg_getEnabled(_handle, Channel, Averaging_asShort)
        ' Nonzero means True. The conversion precedes TestForError, so Averaging is assigned on
        ' failure too.
        Averaging = System.Convert.ToBoolean(Averaging_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Timeslot is an Integer index forwarded unchanged. tslot_configureTimeSlot below sets how
    ''' many time slots there are.
    ''' </summary>
    Public Function avg_setSlot(ByVal Channel As Integer, ByVal Timeslot As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setSlot(_handle, Channel, Timeslot)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the index back by reference.
    ''' </summary>
    Public Function avg_getSlot(ByVal Channel As Integer, ByRef Timeslot As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getSlot(_handle, Channel, Timeslot)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Terminal_Control is an Integer code. scope_setAverageTerminalControl takes the same kind of
    ''' code for scope averaging.
    ''' </summary>
    Public Function avg_setTerminalControl(ByVal Channel As Integer, ByVal Terminal_Control As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_setTerminalControl(_handle, Channel, Terminal_Control)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The code is written straight into the caller's Integer.
    ''' </summary>
    Public Function avg_getTerminalControl(ByVal Channel As Integer, ByRef Terminal_Control As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_getTerminalControl(_handle, Channel, Terminal_Control)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle and the Channel, and gets back only the status.
    ''' </summary>
    Public Function avg_reset(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.avg_reset(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Auto_Range becomes 1 or 0 for the driver's 16-bit flag.
    ''' </summary>
    Public Function range_setAutoEnabled(ByVal Channel As Integer, ByVal Auto_Range As Boolean) As Integer
        Dim statusValue As Integer
        ' True goes as 1 and False as 0.
        statusValue = PInvoke.range_setAutoEnabled(_handle, Channel, System.Convert.ToUInt16(Auto_Range))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The 16-bit local is converted to Boolean, so the caller sees True for any nonzero value.
    ''' </summary>
    Public Function range_getAutoEnabled(ByVal Channel As Integer, ByRef Auto_Range As Boolean) As Integer
        Dim statusValue As Integer
        Dim Auto_Range_asShort As UShort
        statusValue = PInvoke.range_getAutoEnabled(_handle, Channel, Auto_Range_asShort)
        ' Nonzero means True. It is assigned before the status check.
        Auto_Range = System.Convert.ToBoolean(Auto_Range_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Crossover_Level is a Double sent by value.
    ''' </summary>
    Public Function range_setCrossoverLevel(ByVal Channel As Integer, ByVal Crossover_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.range_setCrossoverLevel(_handle, Channel, Crossover_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The Double output is filled through the caller's reference.
    ''' </summary>
    Public Function range_getCrossoverLevel(ByVal Channel As Integer, ByRef Crossover_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.range_getCrossoverLevel(_handle, Channel, Crossover_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Range is an Integer code here, unlike stat_setScaleRange, where Range is a Double. The two
    ''' should not be confused at a call site.
    ''' </summary>
    Public Function range_setRange(ByVal Channel As Integer, ByVal Range As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.range_setRange(_handle, Channel, Range)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the Integer range code back.
    ''' </summary>
    Public Function range_getRange(ByVal Channel As Integer, ByRef Range As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.range_getRange(_handle, Channel, Range)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets the offset value, the offset flag and the S-parameter flag in one call. corr_setOffset,
    ''' corr_setOffsetEnabled and corr_setSParamDeviceEnabled each set one of them alone. Passing
    ''' Nothing for Reserved_2 marshals as a null pointer.
    ''' </summary>
    Public Function corr_configureCorrections(ByVal Channel As Integer, ByVal Offset_State As Boolean, ByVal Offset As Double, ByVal Reserved_1 As Boolean, ByVal Reserved_2 As String, ByVal S_Parameter_Enable As Boolean) As Integer
        Dim statusValue As Integer
        ' Offset_State, Reserved_1 and S_Parameter_Enable each go as 1 or 0. Reserved_2 is
        ' marshalled as an ANSI string.
        statusValue = PInvoke.corr_configureCorrections(_handle, Channel, System.Convert.ToUInt16(Offset_State), Offset, System.Convert.ToUInt16(Reserved_1), Reserved_2, System.Convert.ToUInt16(S_Parameter_Enable))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Frequency is a Double sent by value for the given Channel.
    ''' </summary>
    Public Function chan_setCorrectionFrequency(ByVal Channel As Integer, ByVal Frequency As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setCorrectionFrequency(_handle, Channel, Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The Double comes back through the caller's reference.
    ''' </summary>
    Public Function chan_getCorrectionFrequency(ByVal Channel As Integer, ByRef Frequency As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getCorrectionFrequency(_handle, Channel, Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Frequency_Step is a Double sent by value.
    ''' </summary>
    Public Function chan_setCorrectionFrequencyStep(ByVal Channel As Integer, ByVal Frequency_Step As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setCorrectionFrequencyStep(_handle, Channel, Frequency_Step)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads Frequency_Step back by reference.
    ''' </summary>
    Public Function chan_getCorrectionFrequencyStep(ByVal Channel As Integer, ByRef Frequency_Step As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getCorrectionFrequencyStep(_handle, Channel, Frequency_Step)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Frequency_Spacing is an Integer code, not a Double, unlike the frequency and step above.
    ''' </summary>
    Public Function chan_setCorrectionFrequencySpacing(ByVal Channel As Integer, ByVal Frequency_Spacing As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setCorrectionFrequencySpacing(_handle, Channel, Frequency_Spacing)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the Integer spacing code back.
    ''' </summary>
    Public Function chan_getCorrectionFrequencySpacing(ByVal Channel As Integer, ByRef Frequency_Spacing As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getCorrectionFrequencySpacing(_handle, Channel, Frequency_Spacing)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets only the offset value. corr_setOffsetEnabled sets the flag that goes with it.
    ''' </summary>
    Public Function corr_setOffset(ByVal Channel As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Offset is written through the caller's reference.
    ''' </summary>
    Public Function corr_getOffset(ByVal Channel As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_getOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Offset_State becomes 1 or 0 for the 16-bit native flag.
    ''' </summary>
    Public Function corr_setOffsetEnabled(ByVal Channel As Integer, ByVal Offset_State As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setOffsetEnabled(_handle, Channel, System.Convert.ToUInt16(Offset_State))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the offset flag through a 16-bit local.
    ''' </summary>
    Public Function corr_getOffsetEnabled(ByVal Channel As Integer, ByRef Offset_State As Boolean) As Integer
        Dim statusValue As Integer
        Dim Offset_State_asShort As UShort
        statusValue = PInvoke.corr_getOffsetEnabled(_handle, Channel, Offset_State_asShort)
        ' Nonzero means True. Offset_State is written before TestForError.
        Offset_State = System.Convert.ToBoolean(Offset_State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' S_Parameter_Enable goes to the driver as 1 or 0.
    ''' </summary>
    Public Function corr_setSParamDeviceEnabled(ByVal Channel As Integer, ByVal S_Parameter_Enable As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setSParamDeviceEnabled(_handle, Channel, System.Convert.ToUInt16(S_Parameter_Enable))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The output here is named S_Parameter_Correction and the setter's input S_Parameter_Enable,
    ''' but both travel as the same 16-bit flag.
    ''' </summary>
    Public Function corr_getSParamDeviceEnabled(ByVal Channel As Integer, ByRef S_Parameter_Correction As Boolean) As Integer
        Dim statusValue As Integer
        Dim S_Parameter_Correction_asShort As UShort
        statusValue = PInvoke.corr_getSParamDeviceEnabled(_handle, Channel, S_Parameter_Correction_asShort)
        ' Nonzero means True. It is assigned even when the call then throws.
        S_Parameter_Correction = System.Convert.ToBoolean(S_Parameter_Correction_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' S_Parameter is an Integer selecting a device. corr_getSParamDevList returns the driver's
    ''' list as text.
    ''' </summary>
    Public Function corr_setSParamDevice(ByVal Channel As Integer, ByVal S_Parameter As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setSParamDevice(_handle, Channel, S_Parameter)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the selected Integer back.
    ''' </summary>
    Public Function corr_getSParamDevice(ByVal Channel As Integer, ByRef S_Parameter As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_getSParamDevice(_handle, Channel, S_Parameter)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' After a zero or positive status, S_Parameter_Device_List.ToString() holds the text the
    ''' driver wrote.
    ''' </summary>
    Public Function corr_getSParamDevList(ByVal Channel As Integer, ByVal Buffer_Size As Integer, ByVal S_Parameter_Device_List As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Buffer_Size is passed separately from the builder. S_Parameter_Device_List needs a
        ' capacity of at least that many characters.
        statusValue = PInvoke.corr_getSParamDevList(_handle, Channel, Buffer_Size, S_Parameter_Device_List)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets the flag, magnitude and phase together. The three single setters below each send one of
    ''' them.
    ''' </summary>
    Public Function chan_configureSourceGammaCorr(ByVal Channel As Integer, ByVal Source_Gamma_Correction As Boolean, ByVal Magnitude As Double, ByVal Phase As Double) As Integer
        Dim statusValue As Integer
        ' The Boolean goes as 1 or 0. Magnitude and Phase are forwarded unchanged in the same
        ' call.
        statusValue = PInvoke.chan_configureSourceGammaCorr(_handle, Channel, System.Convert.ToUInt16(Source_Gamma_Correction), Magnitude, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the magnitude alone, as a Double by value.
    ''' </summary>
    Public Function chan_setSourceGammaMagnitude(ByVal Channel As Integer, ByVal Magnitude As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setSourceGammaMagnitude(_handle, Channel, Magnitude)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The magnitude comes back by reference.
    ''' </summary>
    Public Function chan_getSourceGammaMagnitude(ByVal Channel As Integer, ByRef Magnitude As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getSourceGammaMagnitude(_handle, Channel, Magnitude)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the phase alone, as a Double by value.
    ''' </summary>
    Public Function chan_setSourceGammaPhase(ByVal Channel As Integer, ByVal Phase As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setSourceGammaPhase(_handle, Channel, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The phase comes back by reference.
    ''' </summary>
    Public Function chan_getSourceGammaPhase(ByVal Channel As Integer, ByRef Phase As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getSourceGammaPhase(_handle, Channel, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag only. The magnitude and phase the driver already holds are not part of this
    ''' call.
    ''' </summary>
    Public Function chan_setSourceGammaCorrEnabled(ByVal Channel As Integer, ByVal Source_Gamma_Correction As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setSourceGammaCorrEnabled(_handle, Channel, System.Convert.ToUInt16(Source_Gamma_Correction))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Uses a 16-bit local, converted to Boolean before the status check.
    ''' </summary>
    Public Function chan_getSourceGammaCorrEnabled(ByVal Channel As Integer, ByRef Source_Gamma_Correction As Boolean) As Integer
        Dim statusValue As Integer
        Dim Source_Gamma_Correction_asShort As UShort
        statusValue = PInvoke.chan_getSourceGammaCorrEnabled(_handle, Channel, Source_Gamma_Correction_asShort)
        ' Nonzero means True. It is set before the status check.
        Source_Gamma_Correction = System.Convert.ToBoolean(Source_Gamma_Correction_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Unlike chan_configureSourceGammaCorr there is no enable flag here, only magnitude and phase.
    ''' </summary>
    Public Function chan_configureReflectGammaCorr(ByVal Channel As Integer, ByVal Magnitude As Double, ByVal Phase As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_configureReflectGammaCorr(_handle, Channel, Magnitude, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the magnitude only.
    ''' </summary>
    Public Function chan_setReflectionGammaMagn(ByVal Channel As Integer, ByVal Magnitude As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setReflectionGammaMagn(_handle, Channel, Magnitude)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the magnitude back by reference.
    ''' </summary>
    Public Function chan_getReflectionGammaMagn(ByVal Channel As Integer, ByRef Magnitude As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getReflectionGammaMagn(_handle, Channel, Magnitude)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the phase only.
    ''' </summary>
    Public Function chan_setReflectionGammaPhase(ByVal Channel As Integer, ByVal Phase As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setReflectionGammaPhase(_handle, Channel, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the phase back by reference.
    ''' </summary>
    Public Function chan_getReflectionGammaPhase(ByVal Channel As Integer, ByRef Phase As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getReflectionGammaPhase(_handle, Channel, Phase)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Uncertainty is not an argument of chan_configureReflectGammaCorr, so among these wrappers
    ''' this setter is the way to send it.
    ''' </summary>
    Public Function chan_setReflectionGammaUncertainty(ByVal Channel As Integer, ByVal Uncertainty As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setReflectionGammaUncertainty(_handle, Channel, Uncertainty)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the uncertainty back by reference.
    ''' </summary>
    Public Function chan_getReflectionGammaUncertainty(ByVal Channel As Integer, ByRef Uncertainty As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getReflectionGammaUncertainty(_handle, Channel, Uncertainty)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets the flag and the value together. corr_setDutyCycle and corr_setDutyCycleEnabled set
    ''' them one at a time.
    ''' </summary>
    Public Function corr_configureDutyCycle(ByVal Channel As Integer, ByVal Duty_Cycle_State As Boolean, ByVal Duty_Cycle As Double) As Integer
        Dim statusValue As Integer
        ' Duty_Cycle_State goes as 1 or 0, alongside the Duty_Cycle value.
        statusValue = PInvoke.corr_configureDutyCycle(_handle, Channel, System.Convert.ToUInt16(Duty_Cycle_State), Duty_Cycle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the Double value. The flag is not part of this call.
    ''' </summary>
    Public Function corr_setDutyCycle(ByVal Channel As Integer, ByVal Duty_Cycle As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setDutyCycle(_handle, Channel, Duty_Cycle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The Double comes back by reference.
    ''' </summary>
    Public Function corr_getDutyCycle(ByVal Channel As Integer, ByRef Duty_Cycle As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_getDutyCycle(_handle, Channel, Duty_Cycle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag only, as 1 or 0.
    ''' </summary>
    Public Function corr_setDutyCycleEnabled(ByVal Channel As Integer, ByVal Duty_Cycle_State As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.corr_setDutyCycleEnabled(_handle, Channel, System.Convert.ToUInt16(Duty_Cycle_State))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the flag through a 16-bit local.
    ''' </summary>
    Public Function corr_getDutyCycleEnabled(ByVal Channel As Integer, ByRef Duty_Cycle_State As Boolean) As Integer
        Dim statusValue As Integer
        Dim Duty_Cycle_State_asShort As UShort
        statusValue = PInvoke.corr_getDutyCycleEnabled(_handle, Channel, Duty_Cycle_State_asShort)
        ' Nonzero means True. Duty_Cycle_State is written before TestForError.
        Duty_Cycle_State = System.Convert.ToBoolean(Duty_Cycle_State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' ContAv_Aperture is a Double sent by value.
    ''' </summary>
    Public Function chan_setContAvAperture(ByVal Channel As Integer, ByVal ContAv_Aperture As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setContAvAperture(_handle, Channel, ContAv_Aperture)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the aperture back by reference.
    ''' </summary>
    Public Function chan_getContAvAperture(ByVal Channel As Integer, ByRef ContAv_Aperture As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getContAvAperture(_handle, Channel, ContAv_Aperture)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the smoothing flag as 1 or 0.
    ''' </summary>
    Public Function chan_setContAvSmoothingEnabled(ByVal Channel As Integer, ByVal ContAv_Smoothing As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setContAvSmoothingEnabled(_handle, Channel, System.Convert.ToUInt16(ContAv_Smoothing))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function chan_getContAvSmoothingEnabled(ByVal Channel As Integer, ByRef ContAv_Smoothing As Boolean) As Integer
        Dim statusValue As Integer
        Dim ContAv_Smoothing_asShort As UShort
        statusValue = PInvoke.chan_getContAvSmoothingEnabled(_handle, Channel, ContAv_Smoothing_asShort)
        ' Nonzero means True. It is assigned before the status check.
        ContAv_Smoothing = System.Convert.ToBoolean(ContAv_Smoothing_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the buffered-mode flag as 1 or 0. chan_setContAvBufferSize sets the size separately.
    ''' </summary>
    Public Function chan_setContAvBufferedEnabled(ByVal Channel As Integer, ByVal ContAv_Buffered_Mode As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setContAvBufferedEnabled(_handle, Channel, System.Convert.ToUInt16(ContAv_Buffered_Mode))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function chan_getContAvBufferedEnabled(ByVal Channel As Integer, ByRef ContAv_Buffered_Mode As Boolean) As Integer
        Dim statusValue As Integer
        Dim ContAv_Buffered_Mode_asShort As UShort
        statusValue = PInvoke.chan_getContAvBufferedEnabled(_handle, Channel, ContAv_Buffered_Mode_asShort)
        ' Nonzero means True. It is set before TestForError runs.
        ContAv_Buffered_Mode = System.Convert.ToBoolean(ContAv_Buffered_Mode_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Buffer_Size here is a setting sent to the driver, not the length of a managed buffer, unlike
    ''' the Buffer_Size arguments of the text readers.
    ''' </summary>
    Public Function chan_setContAvBufferSize(ByVal Channel As Integer, ByVal Buffer_Size As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setContAvBufferSize(_handle, Channel, Buffer_Size)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the Integer setting back by reference.
    ''' </summary>
    Public Function chan_getContAvBufferSize(ByVal Channel As Integer, ByRef Buffer_Size As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getContAvBufferSize(_handle, Channel, Buffer_Size)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The driver writes the count into the caller's Integer.
    ''' </summary>
    Public Function chan_getContAvBufferCount(ByVal Channel As Integer, ByRef Buffer_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getContAvBufferCount(_handle, Channel, Buffer_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Same argument layout as chan_info: an ANSI type string selects what is asked for, and
    ''' Array_Size bounds the reply text.
    ''' </summary>
    Public Function chan_getContAvBufferInfo(ByVal Channel As Integer, ByVal Info_Type As String, ByVal Array_Size As Integer, ByVal Info As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Info_Type goes in as an ANSI string, the Visual Basic DllImport default. Info must be
        ' created with a capacity of at least Array_Size.
        statusValue = PInvoke.chan_getContAvBufferInfo(_handle, Channel, Info_Type, Array_Size, Info)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Drop_out_Tolerance is a Double sent by value.
    ''' </summary>
    Public Function chan_setBurstDropoutTolerance(ByVal Channel As Integer, ByVal Drop_out_Tolerance As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setBurstDropoutTolerance(_handle, Channel, Drop_out_Tolerance)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the tolerance back by reference.
    ''' </summary>
    Public Function chan_getBurstDropoutTolerance(ByVal Channel As Integer, ByRef Drop_out_Tolerance As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getBurstDropoutTolerance(_handle, Channel, Drop_out_Tolerance)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the chopper flag as 1 or 0.
    ''' </summary>
    Public Function chan_setBurstChopperEnabled(ByVal Channel As Integer, ByVal BurstAv_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setBurstChopperEnabled(_handle, Channel, System.Convert.ToUInt16(BurstAv_Chopper))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function chan_getBurstChopperEnabled(ByVal Channel As Integer, ByRef BurstAv_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        Dim BurstAv_Chopper_asShort As UShort
        statusValue = PInvoke.chan_getBurstChopperEnabled(_handle, Channel, BurstAv_Chopper_asShort)
        ' Nonzero means True. It is written even when the call throws.
        BurstAv_Chopper = System.Convert.ToBoolean(BurstAv_Chopper_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets offset, time and frequency for one gate in a single call. The timegate setters below
    ''' each send one value for the gate that Select_Gate names.
    ''' </summary>
    Public Function timegate_configureTimeGate(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double, ByVal Time As Double, ByVal Frequency As Double) As Integer
        Dim statusValue As Integer
        ' Select_Gate picks which gate of the channel the three values apply to.
        statusValue = PInvoke.timegate_configureTimeGate(_handle, Channel, Select_Gate, Offset, Time, Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Select_Gate comes before the value, so it names the gate that the Offset applies to.
    ''' </summary>
    Public Function timegate_setOffsetTime(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setOffsetTime(_handle, Channel, Select_Gate, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Select_Gate is an input and Offset the output, so only Offset is passed by reference.
    ''' </summary>
    Public Function timegate_getOffsetTime(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_getOffsetTime(_handle, Channel, Select_Gate, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets only the selected gate's time.
    ''' </summary>
    Public Function timegate_setTime(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setTime(_handle, Channel, Select_Gate, Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the selected gate's time by reference.
    ''' </summary>
    Public Function timegate_getTime(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_getTime(_handle, Channel, Select_Gate, Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sets only the selected gate's frequency.
    ''' </summary>
    Public Function timegate_setFrequency(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Frequency As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setFrequency(_handle, Channel, Select_Gate, Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the selected gate's frequency by reference.
    ''' </summary>
    Public Function timegate_getFrequency(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Frequency As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_getFrequency(_handle, Channel, Select_Gate, Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid offset for the selected gate, a Double by value.
    ''' </summary>
    Public Function timegate_setMidOffset(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setMidOffset(_handle, Channel, Select_Gate, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid offset back by reference.
    ''' </summary>
    Public Function timegate_getMidOffset(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_getMidOffset(_handle, Channel, Select_Gate, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid length for the selected gate.
    ''' </summary>
    Public Function timegate_setMidLength(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setMidLength(_handle, Channel, Select_Gate, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid length back by reference.
    ''' </summary>
    Public Function timegate_getMidLength(ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_getMidLength(_handle, Channel, Select_Gate, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Takes no Select_Gate, so the chopper flag goes per channel and names no gate.
    ''' </summary>
    Public Function timegate_setChopperEnabled(ByVal Channel As Integer, ByVal Timegate_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.timegate_setChopperEnabled(_handle, Channel, System.Convert.ToUInt16(Timegate_Chopper))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean; no gate is named.
    ''' </summary>
    Public Function timegate_getChopperEnabled(ByVal Channel As Integer, ByRef Timegate_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        Dim Timegate_Chopper_asShort As UShort
        statusValue = PInvoke.timegate_getChopperEnabled(_handle, Channel, Timegate_Chopper_asShort)
        ' Nonzero means True. It is assigned before the status check.
        Timegate_Chopper = System.Convert.ToBoolean(Timegate_Chopper_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends four Doubles in the order offset, time, midamble offset, midamble length. The four
    ''' stat setters below each send one of them.
    ''' </summary>
    Public Function stat_confTimegate(ByVal Channel As Integer, ByVal Offset As Double, ByVal Time As Double, ByVal Midamble_Offset As Double, ByVal Midamble_Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_confTimegate(_handle, Channel, Offset, Time, Midamble_Offset, Midamble_Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reference_Level and Range are Doubles, while Points is an Integer. No width goes in here;
    ''' stat_getScaleWidth reads one back.
    ''' </summary>
    Public Function stat_confScale(ByVal Channel As Integer, ByVal Reference_Level As Double, ByVal Range As Double, ByVal Points As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_confScale(_handle, Channel, Reference_Level, Range, Points)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the offset alone, a Double by value.
    ''' </summary>
    Public Function stat_setOffsetTime(ByVal Channel As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setOffsetTime(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the offset back by reference.
    ''' </summary>
    Public Function stat_getOffsetTime(ByVal Channel As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getOffsetTime(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the time alone.
    ''' </summary>
    Public Function stat_setTime(ByVal Channel As Integer, ByVal Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setTime(_handle, Channel, Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the time back by reference.
    ''' </summary>
    Public Function stat_getTime(ByVal Channel As Integer, ByRef Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getTime(_handle, Channel, Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid offset alone.
    ''' </summary>
    Public Function stat_setMidOffset(ByVal Channel As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setMidOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid offset back by reference.
    ''' </summary>
    Public Function stat_getMidOffset(ByVal Channel As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getMidOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid length alone.
    ''' </summary>
    Public Function stat_setMidLength(ByVal Channel As Integer, ByVal Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setMidLength(_handle, Channel, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid length back by reference.
    ''' </summary>
    Public Function stat_getMidLength(ByVal Channel As Integer, ByRef Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getMidLength(_handle, Channel, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the reference level alone.
    ''' </summary>
    Public Function stat_setScaleRefLevel(ByVal Channel As Integer, ByVal Reference_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setScaleRefLevel(_handle, Channel, Reference_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the reference level back by reference.
    ''' </summary>
    Public Function stat_getScaleRefLevel(ByVal Channel As Integer, ByRef Reference_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getScaleRefLevel(_handle, Channel, Reference_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Range here is a Double, unlike the Integer code that range_setRange takes.
    ''' </summary>
    Public Function stat_setScaleRange(ByVal Channel As Integer, ByVal Range As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setScaleRange(_handle, Channel, Range)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the Double range back by reference.
    ''' </summary>
    Public Function stat_getScaleRange(ByVal Channel As Integer, ByRef Range As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getScaleRange(_handle, Channel, Range)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Points is an Integer, sent by value.
    ''' </summary>
    Public Function stat_setScalePoints(ByVal Channel As Integer, ByVal Points As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_setScalePoints(_handle, Channel, Points)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the point count back by reference.
    ''' </summary>
    Public Function stat_getScalePoints(ByVal Channel As Integer, ByRef Points As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getScalePoints(_handle, Channel, Points)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Width is output only. stat_confScale takes no width argument, so among these wrappers this
    ''' value is read, never set.
    ''' </summary>
    Public Function stat_getScaleWidth(ByVal Channel As Integer, ByRef Width As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.stat_getScaleWidth(_handle, Channel, Width)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Time_Slot_Count is an Integer and Width a Double. The setters below send each alone.
    ''' </summary>
    Public Function tslot_configureTimeSlot(ByVal Channel As Integer, ByVal Time_Slot_Count As Integer, ByVal Width As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_configureTimeSlot(_handle, Channel, Time_Slot_Count, Width)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the slot count.
    ''' </summary>
    Public Function tslot_setTimeSlotCount(ByVal Channel As Integer, ByVal Time_Slot_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_setTimeSlotCount(_handle, Channel, Time_Slot_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the slot count back by reference.
    ''' </summary>
    Public Function tslot_getTimeSlotCount(ByVal Channel As Integer, ByRef Time_Slot_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_getTimeSlotCount(_handle, Channel, Time_Slot_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the width, a Double.
    ''' </summary>
    Public Function tslot_setTimeSlotWidth(ByVal Channel As Integer, ByVal Width As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_setTimeSlotWidth(_handle, Channel, Width)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the width back by reference.
    ''' </summary>
    Public Function tslot_getTimeSlotWidth(ByVal Channel As Integer, ByRef Width As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_getTimeSlotWidth(_handle, Channel, Width)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid offset for the time slots.
    ''' </summary>
    Public Function tslot_setTimeSlotMidOffset(ByVal Channel As Integer, ByVal Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_setTimeSlotMidOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid offset back by reference.
    ''' </summary>
    Public Function tslot_getTimeSlotMidOffset(ByVal Channel As Integer, ByRef Offset As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_getTimeSlotMidOffset(_handle, Channel, Offset)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the mid length for the time slots.
    ''' </summary>
    Public Function tslot_setTimeSlotMidLength(ByVal Channel As Integer, ByVal Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_setTimeSlotMidLength(_handle, Channel, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the mid length back by reference.
    ''' </summary>
    Public Function tslot_getTimeSlotMidLength(ByVal Channel As Integer, ByRef Length As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_getTimeSlotMidLength(_handle, Channel, Length)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the chopper flag as 1 or 0.
    ''' </summary>
    Public Function tslot_setTimeSlotChopperEnabled(ByVal Channel As Integer, ByVal Time_Slot_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.tslot_setTimeSlotChopperEnabled(_handle, Channel, System.Convert.ToUInt16(Time_Slot_Chopper))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function tslot_getTimeSlotChopperEnabled(ByVal Channel As Integer, ByRef Time_Slot_Chopper As Boolean) As Integer
        Dim statusValue As Integer
        Dim Time_Slot_Chopper_asShort As UShort
        statusValue = PInvoke.tslot_getTimeSlotChopperEnabled(_handle, Channel, Time_Slot_Chopper_asShort)
        ' Nonzero means True. It is set before TestForError.
        Time_Slot_Chopper = System.Convert.ToBoolean(Time_Slot_Chopper_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends points, time, offset and the realtime flag in one call. scope_setPoints,
    ''' scope_setTime, scope_setOffsetTime and scope_setRealtimeEnabled each send one of them.
    ''' </summary>
    Public Function scope_configureScope(ByVal Channel As Integer, ByVal Scope_Points As Integer, ByVal Scope_Time As Double, ByVal Offset_Time As Double, ByVal Realtime As Boolean) As Integer
        Dim statusValue As Integer
        ' Realtime is the only Boolean here and goes as 1 or 0. The other three settings are
        ' forwarded unchanged.
        statusValue = PInvoke.scope_configureScope(_handle, Channel, Scope_Points, Scope_Time, Offset_Time, System.Convert.ToUInt16(Realtime))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Takes no Channel argument: the handle alone goes to the driver, and only the status comes
    ''' back.
    ''' </summary>
    Public Function scope_fastZero() As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_fastZero(_handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the averaging flag as 1 or 0.
    ''' </summary>
    Public Function scope_setAverageEnabled(ByVal Channel As Integer, ByVal Scope_Averaging As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAverageEnabled(_handle, Channel, System.Convert.ToUInt16(Scope_Averaging))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_getAverageEnabled(ByVal Channel As Integer, ByRef Scope_Averaging As Boolean) As Integer
        Dim statusValue As Integer
        Dim Scope_Averaging_asShort As UShort
        statusValue = PInvoke.scope_getAverageEnabled(_handle, Channel, Scope_Averaging_asShort)
        ' Nonzero means True. It is written before the status check.
        Scope_Averaging = System.Convert.ToBoolean(Scope_Averaging_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Count is an Integer sent by value.
    ''' </summary>
    Public Function scope_setAverageCount(ByVal Channel As Integer, ByVal Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAverageCount(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the count back by reference.
    ''' </summary>
    Public Function scope_getAverageCount(ByVal Channel As Integer, ByRef Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAverageCount(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Terminal_Control is an Integer code, the same type avg_setTerminalControl takes.
    ''' </summary>
    Public Function scope_setAverageTerminalControl(ByVal Channel As Integer, ByVal Terminal_Control As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAverageTerminalControl(_handle, Channel, Terminal_Control)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the code back by reference.
    ''' </summary>
    Public Function scope_getAverageTerminalControl(ByVal Channel As Integer, ByRef Terminal_Control As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAverageTerminalControl(_handle, Channel, Terminal_Control)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the offset time, a Double by value.
    ''' </summary>
    Public Function scope_setOffsetTime(ByVal Channel As Integer, ByVal Offset_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setOffsetTime(_handle, Channel, Offset_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the offset time back by reference.
    ''' </summary>
    Public Function scope_getOffsetTime(ByVal Channel As Integer, ByRef Offset_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getOffsetTime(_handle, Channel, Offset_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the point count as an Integer.
    ''' </summary>
    Public Function scope_setPoints(ByVal Channel As Integer, ByVal Scope_Points As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setPoints(_handle, Channel, Scope_Points)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the point count back by reference.
    ''' </summary>
    Public Function scope_getPoints(ByVal Channel As Integer, ByRef Scope_Points As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getPoints(_handle, Channel, Scope_Points)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the realtime flag as 1 or 0. scope_configureScope also sends it, together with the
    ''' other scope settings.
    ''' </summary>
    Public Function scope_setRealtimeEnabled(ByVal Channel As Integer, ByVal Realtime As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setRealtimeEnabled(_handle, Channel, System.Convert.ToUInt16(Realtime))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_getRealtimeEnabled(ByVal Channel As Integer, ByRef Realtime As Boolean) As Integer
        Dim statusValue As Integer
        Dim Realtime_asShort As UShort
        statusValue = PInvoke.scope_getRealtimeEnabled(_handle, Channel, Realtime_asShort)
        ' Nonzero means True. It is assigned even on a failing status.
        Realtime = System.Convert.ToBoolean(Realtime_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the scope time, a Double.
    ''' </summary>
    Public Function scope_setTime(ByVal Channel As Integer, ByVal Scope_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setTime(_handle, Channel, Scope_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the scope time back by reference.
    ''' </summary>
    Public Function scope_getTime(ByVal Channel As Integer, ByRef Scope_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getTime(_handle, Channel, Scope_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0. avg_setAutoEnabled is the averaging counterpart.
    ''' </summary>
    Public Function scope_setAutoEnabled(ByVal Channel As Integer, ByVal Auto_Enabled As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAutoEnabled(_handle, Channel, System.Convert.ToUInt16(Auto_Enabled))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_getAutoEnabled(ByVal Channel As Integer, ByRef Auto_Enabled As Boolean) As Integer
        Dim statusValue As Integer
        Dim Auto_Enabled_asShort As UShort
        statusValue = PInvoke.scope_getAutoEnabled(_handle, Channel, Auto_Enabled_asShort)
        ' Nonzero means True. It is set before TestForError.
        Auto_Enabled = System.Convert.ToBoolean(Auto_Enabled_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Upper_Time_Limit is a Double sent by value.
    ''' </summary>
    Public Function scope_setAutoMaxMeasuringTime(ByVal Channel As Integer, ByVal Upper_Time_Limit As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAutoMaxMeasuringTime(_handle, Channel, Upper_Time_Limit)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the limit back by reference.
    ''' </summary>
    Public Function scope_getAutoMaxMeasuringTime(ByVal Channel As Integer, ByRef Upper_Time_Limit As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAutoMaxMeasuringTime(_handle, Channel, Upper_Time_Limit)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the noise ratio, a Double.
    ''' </summary>
    Public Function scope_setAutoNoiseSignalRatio(ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAutoNoiseSignalRatio(_handle, Channel, Maximum_Noise_Ratio)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the noise ratio back by reference.
    ''' </summary>
    Public Function scope_getAutoNoiseSignalRatio(ByVal Channel As Integer, ByRef Maximum_Noise_Ratio As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAutoNoiseSignalRatio(_handle, Channel, Maximum_Noise_Ratio)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Resolution is an Integer code.
    ''' </summary>
    Public Function scope_setAutoResolution(ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAutoResolution(_handle, Channel, Resolution)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the resolution code back by reference.
    ''' </summary>
    Public Function scope_getAutoResolution(ByVal Channel As Integer, ByRef Resolution As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAutoResolution(_handle, Channel, Resolution)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Method is an Integer code forwarded unchanged.
    ''' </summary>
    Public Function scope_setAutoType(ByVal Channel As Integer, ByVal Method As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setAutoType(_handle, Channel, Method)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the method code back by reference.
    ''' </summary>
    Public Function scope_getAutoType(ByVal Channel As Integer, ByRef Method As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_getAutoType(_handle, Channel, Method)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the sampling flag as 1 or 0.
    ''' </summary>
    Public Function scope_setEquivalentSampling(ByVal Channel As Integer, ByVal Scope_Equivalent_Sampling As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_setEquivalentSampling(_handle, Channel, System.Convert.ToUInt16(Scope_Equivalent_Sampling))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_getEquivalentSampling(ByVal Channel As Integer, ByRef Scope_Equivalent_Sampling As Boolean) As Integer
        Dim statusValue As Integer
        Dim Scope_Equivalent_Sampling_asShort As UShort
        statusValue = PInvoke.scope_getEquivalentSampling(_handle, Channel, Scope_Equivalent_Sampling_asShort)
        ' Nonzero means True. It is assigned before the status check.
        Scope_Equivalent_Sampling = System.Convert.ToBoolean(Scope_Equivalent_Sampling_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the trace-measurement flag as 1 or 0.
    ''' </summary>
    Public Function scope_meas_setMeasEnabled(ByVal Channel As Integer, ByVal Trace_Measurements As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setMeasEnabled(_handle, Channel, System.Convert.ToUInt16(Trace_Measurements))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_meas_getMeasEnabled(ByVal Channel As Integer, ByRef Trace_Measurements As Boolean) As Integer
        Dim statusValue As Integer
        Dim Trace_Measurements_asShort As UShort
        statusValue = PInvoke.scope_meas_getMeasEnabled(_handle, Channel, Trace_Measurements_asShort)
        ' Nonzero means True. It is written before TestForError runs.
        Trace_Measurements = System.Convert.ToBoolean(Trace_Measurements_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Algorithm is an Integer code forwarded unchanged.
    ''' </summary>
    Public Function scope_meas_setMeasAlgorithm(ByVal Channel As Integer, ByVal Algorithm As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setMeasAlgorithm(_handle, Channel, Algorithm)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the algorithm code back by reference.
    ''' </summary>
    Public Function scope_meas_getMeasAlgorithm(ByVal Channel As Integer, ByRef Algorithm As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getMeasAlgorithm(_handle, Channel, Algorithm)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends three Doubles in the order duration, low, high. scope_meas_getPulseReferenceLevels
    ''' returns its levels in a different order: low, high, duration.
    ''' </summary>
    Public Function scope_meas_setLevelThresholds(ByVal Channel As Integer, ByVal Duration_Ref As Double, ByVal Transition_Low_Ref As Double, ByVal Transition_High_Ref As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setLevelThresholds(_handle, Channel, Duration_Ref, Transition_Low_Ref, Transition_High_Ref)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' A pure reader: its three outputs match the inputs of scope_meas_setLevelThresholds in the
    ''' same order.
    ''' </summary>
    Public Function scope_meas_getLevelThresholds(ByVal Channel As Integer, ByRef Duration_Ref As Double, ByRef Transition_Low_Ref As Double, ByRef Transition_High_Ref As Double) As Integer
        Dim statusValue As Integer
        ' All three thresholds come back through their references in one call.
        statusValue = PInvoke.scope_meas_getLevelThresholds(_handle, Channel, Duration_Ref, Transition_Low_Ref, Transition_High_Ref)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the measurement time, a Double.
    ''' </summary>
    Public Function scope_meas_setTime(ByVal Channel As Integer, ByVal Meas_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setTime(_handle, Channel, Meas_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the measurement time back by reference.
    ''' </summary>
    Public Function scope_meas_getTime(ByVal Channel As Integer, ByRef Meas_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getTime(_handle, Channel, Meas_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the offset time, a Double.
    ''' </summary>
    Public Function scope_meas_setOffsetTime(ByVal Channel As Integer, ByVal Offset_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setOffsetTime(_handle, Channel, Offset_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the offset time back by reference.
    ''' </summary>
    Public Function scope_meas_getOffsetTime(ByVal Channel As Integer, ByRef Offset_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getOffsetTime(_handle, Channel, Offset_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Three outputs come back in one call, in the order duty cycle, duration, period, all written
    ''' through the caller's references.
    ''' </summary>
    Public Function scope_meas_getPulseTimes(ByVal Channel As Integer, ByRef Duty_Cycle As Double, ByRef Pulse_Duration As Double, ByRef Pulse_Period As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getPulseTimes(_handle, Channel, Duty_Cycle, Pulse_Duration, Pulse_Period)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Only Slope goes in. The result names are spelled as in the signature, Occurence included,
    ''' and each is a Double by reference.
    ''' </summary>
    Public Function scope_meas_getPulseTransition(ByVal Channel As Integer, ByVal Slope As Integer, ByRef Duration As Double, ByRef Occurence As Double, ByRef Overshoot As Double) As Integer
        Dim statusValue As Integer
        ' Slope is an input. Duration, Occurence and Overshoot are filled by the driver through
        ' their references.
        statusValue = PInvoke.scope_meas_getPulseTransition(_handle, Channel, Slope, Duration, Occurence, Overshoot)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The average and both peaks come back together from one driver call.
    ''' </summary>
    Public Function scope_meas_getPulsePower(ByVal Channel As Integer, ByRef Average As Double, ByRef Min_Peak As Double, ByRef Max_Peak As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getPulsePower(_handle, Channel, Average, Min_Peak, Max_Peak)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The top and base levels come back together by reference.
    ''' </summary>
    Public Function scope_meas_getPulseLevels(ByVal Channel As Integer, ByRef Top_Level As Double, ByRef Base_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getPulseLevels(_handle, Channel, Top_Level, Base_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The order here is low, high, duration, which differs from the duration, low, high order of
    ''' scope_meas_setLevelThresholds.
    ''' </summary>
    Public Function scope_meas_getPulseReferenceLevels(ByVal Channel As Integer, ByRef Low_Ref_Level As Double, ByRef High_Ref_Level As Double, ByRef Duration_Ref_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getPulseReferenceLevels(_handle, Channel, Low_Ref_Level, High_Ref_Level, Duration_Ref_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0. scope_setEquivalentSampling is the scope-level counterpart.
    ''' </summary>
    Public Function scope_meas_setEquivalentSampling(ByVal Channel As Integer, ByVal Scope_Meas_Equiv_Sampling As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_setEquivalentSampling(_handle, Channel, System.Convert.ToUInt16(Scope_Meas_Equiv_Sampling))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function scope_meas_getEquivalentSampling(ByVal Channel As Integer, ByRef Scope_Meas_Equiv_Sampling As Boolean) As Integer
        Dim statusValue As Integer
        Dim Scope_Meas_Equiv_Sampling_asShort As UShort
        statusValue = PInvoke.scope_meas_getEquivalentSampling(_handle, Channel, Scope_Meas_Equiv_Sampling_asShort)
        ' Nonzero means True. It is set even when the call throws.
        Scope_Meas_Equiv_Sampling = System.Convert.ToBoolean(Scope_Meas_Equiv_Sampling_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Output only. The sample period is written into the caller's Double.
    ''' </summary>
    Public Function scope_meas_getSamplePeriod(ByVal Channel As Integer, ByRef Sample_Period As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.scope_meas_getSamplePeriod(_handle, Channel, Sample_Period)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the level and slope together. trigger_setLevel and trigger_setSlope send each alone.
    ''' </summary>
    Public Function trigger_configureInternal(ByVal Channel As Integer, ByVal Trigger_Level As Double, ByVal Trigger_Slope As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_configureInternal(_handle, Channel, Trigger_Level, Trigger_Slope)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the delay, the same Double that trigger_setDelay sends.
    ''' </summary>
    Public Function trigger_configureExternal(ByVal Channel As Integer, ByVal Trigger_Delay As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_configureExternal(_handle, Channel, Trigger_Delay)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle and Channel, and gets back only the status.
    ''' </summary>
    Public Function trigger_immediate(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_immediate(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0.
    ''' </summary>
    Public Function trigger_setAutoDelayEnabled(ByVal Channel As Integer, ByVal Auto_Delay As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setAutoDelayEnabled(_handle, Channel, System.Convert.ToUInt16(Auto_Delay))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function trigger_getAutoDelayEnabled(ByVal Channel As Integer, ByRef Auto_Delay As Boolean) As Integer
        Dim statusValue As Integer
        Dim Auto_Delay_asShort As UShort
        statusValue = PInvoke.trigger_getAutoDelayEnabled(_handle, Channel, Auto_Delay_asShort)
        ' Nonzero means True. It is assigned before the status check.
        Auto_Delay = System.Convert.ToBoolean(Auto_Delay_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0.
    ''' </summary>
    Public Function trigger_setAutoTriggerEnabled(ByVal Channel As Integer, ByVal Auto_Trigger As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setAutoTriggerEnabled(_handle, Channel, System.Convert.ToUInt16(Auto_Trigger))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function trigger_getAutoTriggerEnabled(ByVal Channel As Integer, ByRef Auto_Trigger As Boolean) As Integer
        Dim statusValue As Integer
        Dim Auto_Trigger_asShort As UShort
        statusValue = PInvoke.trigger_getAutoTriggerEnabled(_handle, Channel, Auto_Trigger_asShort)
        ' Nonzero means True. It is written before TestForError.
        Auto_Trigger = System.Convert.ToBoolean(Auto_Trigger_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Trigger_Count is an Integer sent by value.
    ''' </summary>
    Public Function trigger_setCount(ByVal Channel As Integer, ByVal Trigger_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setCount(_handle, Channel, Trigger_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the count back by reference.
    ''' </summary>
    Public Function trigger_getCount(ByVal Channel As Integer, ByRef Trigger_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getCount(_handle, Channel, Trigger_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the delay, a Double.
    ''' </summary>
    Public Function trigger_setDelay(ByVal Channel As Integer, ByVal Trigger_Delay As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setDelay(_handle, Channel, Trigger_Delay)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the delay back by reference.
    ''' </summary>
    Public Function trigger_getDelay(ByVal Channel As Integer, ByRef Trigger_Delay As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getDelay(_handle, Channel, Trigger_Delay)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the holdoff, a Double.
    ''' </summary>
    Public Function trigger_setHoldoff(ByVal Channel As Integer, ByVal Trigger_Holdoff As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setHoldoff(_handle, Channel, Trigger_Holdoff)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the holdoff back by reference.
    ''' </summary>
    Public Function trigger_getHoldoff(ByVal Channel As Integer, ByRef Trigger_Holdoff As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getHoldoff(_handle, Channel, Trigger_Holdoff)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the hysteresis, a Double.
    ''' </summary>
    Public Function trigger_setHysteresis(ByVal Channel As Integer, ByVal Trigger_Hysteresis As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setHysteresis(_handle, Channel, Trigger_Hysteresis)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the hysteresis back by reference.
    ''' </summary>
    Public Function trigger_getHysteresis(ByVal Channel As Integer, ByRef Trigger_Hysteresis As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getHysteresis(_handle, Channel, Trigger_Hysteresis)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the level, a Double.
    ''' </summary>
    Public Function trigger_setLevel(ByVal Channel As Integer, ByVal Trigger_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setLevel(_handle, Channel, Trigger_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the level back by reference.
    ''' </summary>
    Public Function trigger_getLevel(ByVal Channel As Integer, ByRef Trigger_Level As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getLevel(_handle, Channel, Trigger_Level)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Trigger_Slope is an Integer code.
    ''' </summary>
    Public Function trigger_setSlope(ByVal Channel As Integer, ByVal Trigger_Slope As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setSlope(_handle, Channel, Trigger_Slope)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the slope code back by reference.
    ''' </summary>
    Public Function trigger_getSlope(ByVal Channel As Integer, ByRef Trigger_Slope As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getSlope(_handle, Channel, Trigger_Slope)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Trigger_Source is an Integer code.
    ''' </summary>
    Public Function trigger_setSource(ByVal Channel As Integer, ByVal Trigger_Source As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setSource(_handle, Channel, Trigger_Source)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the source code back by reference.
    ''' </summary>
    Public Function trigger_getSource(ByVal Channel As Integer, ByRef Trigger_Source As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getSource(_handle, Channel, Trigger_Source)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the dropout time, a Double.
    ''' </summary>
    Public Function trigger_setDropoutTime(ByVal Channel As Integer, ByVal Dropout_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setDropoutTime(_handle, Channel, Dropout_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the dropout time back by reference.
    ''' </summary>
    Public Function trigger_getDropoutTime(ByVal Channel As Integer, ByRef Dropout_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_getDropoutTime(_handle, Channel, Dropout_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends State as 1 or 0. trigger_setSyncState takes a flag of the same shape.
    ''' </summary>
    Public Function trigger_setMasterState(ByVal Channel As Integer, ByVal State As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setMasterState(_handle, Channel, System.Convert.ToUInt16(State))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function trigger_getMasterState(ByVal Channel As Integer, ByRef State As Boolean) As Integer
        Dim statusValue As Integer
        Dim State_asShort As UShort
        statusValue = PInvoke.trigger_getMasterState(_handle, Channel, State_asShort)
        ' Nonzero means True. It is set before the status check.
        State = System.Convert.ToBoolean(State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends State as 1 or 0.
    ''' </summary>
    Public Function trigger_setSyncState(ByVal Channel As Integer, ByVal State As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.trigger_setSyncState(_handle, Channel, System.Convert.ToUInt16(State))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function trigger_getSyncState(ByVal Channel As Integer, ByRef State As Boolean) As Integer
        Dim statusValue As Integer
        Dim State_asShort As UShort
        statusValue = PInvoke.trigger_getSyncState(_handle, Channel, State_asShort)
        ' Nonzero means True. It is assigned even on a failing status.
        State = System.Convert.ToBoolean(State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The reply text is in Info once the status passes. chan_infosCount and chan_infoHeader give a
    ''' count and numbered headers for the same channel.
    ''' </summary>
    Public Function chan_info(ByVal Channel As Integer, ByVal Info_Type As String, ByVal Array_Size As Integer, ByVal Info As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Info_Type is marshalled as ANSI. Array_Size should not exceed the capacity of Info,
        ' because the native buffer is allocated from that capacity.
        statusValue = PInvoke.chan_info(_handle, Channel, Info_Type, Array_Size, Info)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Parameter_Number picks which header to read. chan_infosCount gives the count those numbers
    ''' range over.
    ''' </summary>
    Public Function chan_infoHeader(ByVal Channel As Integer, ByVal Parameter_Number As Integer, ByVal Array_Size As Integer, ByVal Header As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Header's capacity must be at least Array_Size. Parameter_Number is forwarded unchanged.
        statusValue = PInvoke.chan_infoHeader(_handle, Channel, Parameter_Number, Array_Size, Header)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The count is written into the caller's Integer.
    ''' </summary>
    Public Function chan_infosCount(ByVal Channel As Integer, ByRef Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_infosCount(_handle, Channel, Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The ByRef flag is filled through a 16-bit local and converted, like the other flag outputs.
    ''' </summary>
    Public Function fw_version_check(ByVal Buffer_Size As Integer, ByVal Firmware_Current As System.Text.StringBuilder, ByVal Firmware_Required_Minimum As System.Text.StringBuilder, ByRef Firmware_Okay As Boolean) As Integer
        Dim statusValue As Integer
        Dim Firmware_Okay_asShort As UShort
        ' One Buffer_Size covers both builders, so Firmware_Current and Firmware_Required_Minimum
        ' each need at least that capacity.
        statusValue = PInvoke.fw_version_check(_handle, Buffer_Size, Firmware_Current, Firmware_Required_Minimum, Firmware_Okay_asShort)
        ' Firmware_Okay is set before the status check, so it holds the converted flag even when
        ' the call throws.
        Firmware_Okay = System.Convert.ToBoolean(Firmware_Okay_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the update time, a Double.
    ''' </summary>
    Public Function system_setStatusUpdateTime(ByVal Channel As Integer, ByVal Status_Update_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.system_setStatusUpdateTime(_handle, Channel, Status_Update_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the update time back by reference.
    ''' </summary>
    Public Function system_getStatusUpdateTime(ByVal Channel As Integer, ByRef Status_Update_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.system_getStatusUpdateTime(_handle, Channel, Status_Update_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the result update time, a Double.
    ''' </summary>
    Public Function system_setResultUpdateTime(ByVal Channel As Integer, ByVal Result_Update_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.system_setResultUpdateTime(_handle, Channel, Result_Update_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the result update time back by reference.
    ''' </summary>
    Public Function system_getResultUpdateTime(ByVal Channel As Integer, ByRef Result_Update_Time As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.system_getResultUpdateTime(_handle, Channel, Result_Update_Time)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Calib_Test_2 is an output filled by the driver, even though its name gives no sign of that.
    ''' </summary>
    Public Function calib_test(ByVal Channel As Integer, ByRef Calib_Test_2 As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.calib_test(_handle, Channel, Calib_Test_2)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the deviation back by reference.
    ''' </summary>
    Public Function calib_getTestDeviation(ByVal Channel As Integer, ByRef Test_Deviation As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.calib_getTestDeviation(_handle, Channel, Test_Deviation)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the reference back by reference.
    ''' </summary>
    Public Function calib_getTestReference(ByVal Channel As Integer, ByRef Test_Reference As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.calib_getTestReference(_handle, Channel, Test_Reference)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' This is the per-channel counterpart of chans_abort and passes Channel with the handle.
    ''' </summary>
    Public Function chan_abort(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_abort(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Single-channel form of chans_initiate.
    ''' </summary>
    Public Function chan_initiate(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_initiate(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0.
    ''' </summary>
    Public Function chan_setInitContinuousEnabled(ByVal Channel As Integer, ByVal Continuous_Initiate As Boolean) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setInitContinuousEnabled(_handle, Channel, System.Convert.ToUInt16(Continuous_Initiate))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller.
    ''' </summary>
    Public Function chan_getInitContinuousEnabled(ByVal Channel As Integer, ByRef Continuous_Initiate As Boolean) As Integer
        Dim statusValue As Integer
        Dim Continuous_Initiate_asShort As UShort
        statusValue = PInvoke.chan_getInitContinuousEnabled(_handle, Channel, Continuous_Initiate_asShort)
        ' Nonzero means True. It is written before TestForError.
        Continuous_Initiate = System.Convert.ToBoolean(Continuous_Initiate_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle and Channel.
    ''' </summary>
    Public Function chan_reset(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_reset(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sampling_Frequency is an Integer code, not a Double frequency.
    ''' </summary>
    Public Function chan_setSamplingFrequency(ByVal Channel As Integer, ByVal Sampling_Frequency As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setSamplingFrequency(_handle, Channel, Sampling_Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the code back by reference.
    ''' </summary>
    Public Function chan_getSamplingFrequency(ByVal Channel As Integer, ByRef Sampling_Frequency As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getSamplingFrequency(_handle, Channel, Sampling_Frequency)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Single-channel form of chans_zero. chan_isZeroComplete reads the flag for the same channel.
    ''' </summary>
    Public Function chan_zero(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_zero(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Zeroing is an Integer code that selects the variant, forwarded unchanged.
    ''' </summary>
    Public Function chan_zeroAdvanced(ByVal Channel As Integer, ByVal Zeroing As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_zeroAdvanced(_handle, Channel, Zeroing)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Converts the 16-bit local to Boolean for the caller, so it suits a polling loop after
    ''' chan_zero.
    ''' </summary>
    Public Function chan_isZeroComplete(ByVal Channel As Integer, ByRef Zeroing_Complete As Boolean) As Integer
        Dim statusValue As Integer
        Dim Zeroing_Complete_asShort As UShort
        statusValue = PInvoke.chan_isZeroComplete(_handle, Channel, Zeroing_Complete_asShort)
        ' Nonzero means True. It is set before the status check.
        Zeroing_Complete = System.Convert.ToBoolean(Zeroing_Complete_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Per-channel form of chans_isMeasurementComplete.
    ''' </summary>
    Public Function chan_isMeasurementComplete(ByVal Channel As Integer, ByRef Measurement_Complete As Boolean) As Integer
        Dim statusValue As Integer
        Dim Measurement_Complete_asShort As UShort
        statusValue = PInvoke.chan_isMeasurementComplete(_handle, Channel, Measurement_Complete_asShort)
        ' Nonzero means True. It is assigned before TestForError runs.
        Measurement_Complete = System.Convert.ToBoolean(Measurement_Complete_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' On success, Result.ToString() holds the self-test text.
    ''' </summary>
    Public Function chan_selfTest(ByVal Channel As Integer, ByVal Result As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' No size argument goes with Result. The capacity the caller gives the builder is the only
        ' bound on the text the driver writes.
        statusValue = PInvoke.chan_selfTest(_handle, Channel, Result)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Auxiliary_Value is an Integer sent by value.
    ''' </summary>
    Public Function chan_setAuxiliary(ByVal Channel As Integer, ByVal Auxiliary_Value As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_setAuxiliary(_handle, Channel, Auxiliary_Value)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reads the value back by reference.
    ''' </summary>
    Public Function chan_getAuxiliary(ByVal Channel As Integer, ByRef Auxiliary_Value As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.chan_getAuxiliary(_handle, Channel, Auxiliary_Value)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Waits for a result for up to the given time; meass_fetchMeasurement has no timeout argument.
    ''' On a throw, Measurement may still hold what the driver wrote.
    ''' </summary>
    Public Function meass_readMeasurement(ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double) As Integer
        Dim statusValue As Integer
        ' Timeout__ms_ is forwarded unchanged. Measurement is passed by reference straight to the
        ' driver.
        statusValue = PInvoke.meass_readMeasurement(_handle, Channel, Timeout__ms_, Measurement)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The fetch form takes no timeout, so it asks only for the current result.
    ''' </summary>
    Public Function meass_fetchMeasurement(ByVal Channel As Integer, ByRef Measurement As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.meass_fetchMeasurement(_handle, Channel, Measurement)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Example: with a 100-element array and Buffer_Size 100, at most 100 entries are written, and
    ''' only the first Read_Count of them should be treated as results.
    ''' </summary>
    Public Function meass_readBufferMeasurement(ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, ByVal Measurement_Array As Double(), ByRef Read_Count As Integer) As Integer
        Dim statusValue As Integer
        ' Buffer_Size tells the driver how many entries it may write. The Double array is pinned
        ' and passed by address with no length of its own, so it must hold at least Buffer_Size
        ' entries. Read_Count is the count the driver reports back.
        statusValue = PInvoke.meass_readBufferMeasurement(_handle, Channel, Maximum_Time__ms_, Buffer_Size, Measurement_Array, Read_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Unlike meass_readBufferMeasurement, there is no time limit here, only the array bound.
    ''' </summary>
    Public Function meass_fetchBufferMeasurement(ByVal Channel As Integer, ByVal Array_Size As Integer, ByVal Measurement_Array As Double(), ByRef Read_Count As Integer) As Integer
        Dim statusValue As Integer
        ' Array_Size is the only bound the driver gets on Measurement_Array, so it must not exceed
        ' the array's length.
        statusValue = PInvoke.meass_fetchBufferMeasurement(_handle, Channel, Array_Size, Measurement_Array, Read_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle and Channel.
    ''' </summary>
    Public Function meass_sendSoftwareTrigger(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.meass_sendSoftwareTrigger(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The three results arrive together. Use them only once the call has returned without
    ''' throwing.
    ''' </summary>
    Public Function meass_readMeasurementAux(ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double, ByRef Aux_1 As Double, ByRef Aux_2 As Double) As Integer
        Dim statusValue As Integer
        ' Measurement, Aux_1 and Aux_2 are all passed by reference straight to the driver,
        ' together with Timeout__ms_.
        statusValue = PInvoke.meass_readMeasurementAux(_handle, Channel, Timeout__ms_, Measurement, Aux_1, Aux_2)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' This fetch still takes Timeout__ms_, unlike meass_fetchMeasurement.
    ''' </summary>
    Public Function meass_fetchMeasurementAux(ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double, ByRef Aux_1 As Double, ByRef Aux_2 As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.meass_fetchMeasurementAux(_handle, Channel, Timeout__ms_, Measurement, Aux_1, Aux_2)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Read_Count applies to all three arrays. Entry i of each array belongs to the same reading.
    ''' </summary>
    Public Function meass_readBufferMeasurementAux(ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, ByVal Measurement_Array As Double(), ByVal Aux_1_Array As Double(), ByVal Aux_2_Array As Double(), ByRef Read_Count As Integer) As Integer
        Dim statusValue As Integer
        ' Measurement_Array, Aux_1_Array and Aux_2_Array each receive entries from the driver
        ' under the single Buffer_Size. Each array must be at least that long.
        statusValue = PInvoke.meass_readBufferMeasurementAux(_handle, Channel, Maximum_Time__ms_, Buffer_Size, Measurement_Array, Aux_1_Array, Aux_2_Array, Read_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Same layout as the read form. After the call, Read_Count bounds the valid entries in each
    ''' array.
    ''' </summary>
    Public Function meass_fetchBufferMeasurementAux(ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, ByVal Measurement_Array As Double(), ByVal Aux_1_Array As Double(), ByVal Aux_2_Array As Double(), ByRef Read_Count As Integer) As Integer
        Dim statusValue As Integer
        ' This fetch also takes Maximum_Time__ms_. As with the read, all three arrays share one
        ' Buffer_Size and each must hold that many entries.
        statusValue = PInvoke.meass_fetchBufferMeasurementAux(_handle, Channel, Maximum_Time__ms_, Buffer_Size, Measurement_Array, Aux_1_Array, Aux_2_Array, Read_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle, with no channel or mask.
    ''' </summary>
    Public Function status_preset() As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.status_preset(_handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Mask is 32 bits, so it can hold bit 31, for example &amp;H80000000UI, which does not fit a
    ''' positive Integer.
    ''' </summary>
    Public Function status_checkCondition(ByVal Status_Class As Integer, ByVal Mask As UInteger, ByRef State As Boolean) As Integer
        Dim statusValue As Integer
        Dim State_asShort As UShort
        ' Mask is a 32-bit unsigned value forwarded unchanged.
        statusValue = PInvoke.status_checkCondition(_handle, Status_Class, Mask, State_asShort)
        ' Nonzero reads as True. It is set before the status check, so State is assigned even when
        ' the call throws.
        State = System.Convert.ToBoolean(State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Direction is an Integer code forwarded unchanged with the class and mask.
    ''' </summary>
    Public Function status_catchEvent(ByVal Status_Class As Integer, ByVal Mask As UInteger, ByVal Direction As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.status_catchEvent(_handle, Status_Class, Mask, Direction)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Reset_Mask travels separately from Mask, so the bits tested and the bits reset can differ.
    ''' </summary>
    Public Function status_checkEvent(ByVal Status_Class As Integer, ByVal Mask As UInteger, ByVal Reset_Mask As UInteger, ByRef Events As Boolean) As Integer
        Dim statusValue As Integer
        Dim Events_asShort As UShort
        ' Mask and Reset_Mask are separate 32-bit unsigned values forwarded unchanged.
        statusValue = PInvoke.status_checkEvent(_handle, Status_Class, Mask, Reset_Mask, Events_asShort)
        ' Events is set from the raw flag before TestForError, so it is written even on a failing
        ' status.
        Events = System.Convert.ToBoolean(Events_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Enables notification for the masked bits of Status_Class.
    ''' </summary>
    Public Function status_enableEventNotification(ByVal Status_Class As Integer, ByVal Mask As UInteger) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.status_enableEventNotification(_handle, Status_Class, Mask)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Mirrors status_enableEventNotification with the same argument shape.
    ''' </summary>
    Public Function status_disableEventNotification(ByVal Status_Class As Integer, ByVal Mask As UInteger) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.status_disableEventNotification(_handle, Status_Class, Mask)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Takes no channel. The flag comes back through a 16-bit local.
    ''' </summary>
    Public Function status_driverOpenState(ByRef Driver_State As Boolean) As Integer
        Dim statusValue As Integer
        Dim Driver_State_asShort As UShort
        statusValue = PInvoke.status_driverOpenState(_handle, Driver_State_asShort)
        ' Driver_State is converted before the status check, so it is assigned even when the call
        ' throws.
        Driver_State = System.Convert.ToBoolean(Driver_State_asShort)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' The two values are forwarded unchanged. status_enableEventNotification is the call in this
    ''' class that picks which events to notify.
    ''' </summary>
    Public Function status_registerWindowMessage(ByVal Window_Handle As UInteger, ByVal Message_ID As UInteger) As Integer
        Dim statusValue As Integer
        ' Window_Handle and Message_ID travel to the driver as 32-bit unsigned values.
        statusValue = PInvoke.status_registerWindowMessage(_handle, Window_Handle, Message_ID)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Temperature is written into the caller's Double.
    ''' </summary>
    Public Function service_getDetectorTemperature(ByVal Channel As Integer, ByRef Temperature As Double) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.service_getDetectorTemperature(_handle, Channel, Temperature)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Block_Count is an Integer sent by value.
    ''' </summary>
    Public Function service_startSimulation(ByVal Channel As Integer, ByVal Block_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.service_startSimulation(_handle, Channel, Block_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Both arrays are read by the driver as input. A Nothing array marshals as a null pointer.
    ''' </summary>
    Public Function service_setSimulationValues(ByVal Channel As Integer, ByVal Value_Count() As Integer, ByVal Values() As Double) As Integer
        Dim statusValue As Integer
        ' Both arrays reach the driver as bare pointers with no lengths attached. Nothing here
        ' relates Value_Count to Values, so the caller must size them consistently before the
        ' call.
        statusValue = PInvoke.service_setSimulationValues(_handle, Channel, Value_Count, Values)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle and Channel.
    ''' </summary>
    Public Function service_stopSimulation(ByVal Channel As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.service_stopSimulation(_handle, Channel)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends the flag as 1 or 0.
    ''' </summary>
    Public Function errorCheckState(ByVal State_Checking As Boolean) As Integer
        Dim statusValue As Integer
        ' Whatever checking state the driver is given, this wrapper still passes every status
        ' through TestForError, so negative statuses throw either way.
        statusValue = PInvoke.errorCheckState(_handle, System.Convert.ToUInt16(State_Checking))
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sends only the handle, with no channel.
    ''' </summary>
    Public Function reset() As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.reset(_handle)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Self_Test_Result is signed 16-bit, so it can carry negative codes, for example -1.
    ''' </summary>
    Public Function self_test(ByRef Self_Test_Result As Short, ByVal Self_Test_Message As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Self_Test_Message is passed without a size, so its capacity must cover the longest
        ' message. Self_Test_Result comes back as a signed 16-bit value, unlike the flag outputs
        ' elsewhere, which are converted to Boolean.
        statusValue = PInvoke.self_test(_handle, Self_Test_Result, Self_Test_Message)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Error_Code is a 32-bit Integer written by the driver.
    ''' </summary>
    Public Function error_query(ByRef Error_Code As Integer, ByVal Error_Message As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Error_Message is passed without a size, so its capacity must cover the text. A negative
        ' status from this query still throws through TestForError, like any other call.
        statusValue = PInvoke.error_query(_handle, Error_Code, Error_Message)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Both builders are written in one call, so both come back filled or the call throws.
    ''' </summary>
    Public Function revision_query(ByVal Instrument_Driver_Revision As System.Text.StringBuilder, ByVal Firmware_Revision As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Neither builder carries a size argument, so both need enough capacity for the revision
        ' strings.
        statusValue = PInvoke.revision_query(_handle, Instrument_Driver_Revision, Firmware_Revision)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Sensor_Count is written into the caller's Integer.
    ''' </summary>
    Public Function GetSensorCount(ByRef Sensor_Count As Integer) As Integer
        Dim statusValue As Integer
        statusValue = PInvoke.GetSensorCount(_handle, Sensor_Count)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    ''' <summary>
    ''' Channel selects the sensor, and the three builders receive its name, type and serial.
    ''' </summary>
    Public Function GetSensorInfo(ByVal Channel As Integer, ByVal Sensor_Name As System.Text.StringBuilder, ByVal Sensor_Type As System.Text.StringBuilder, ByVal Sensor_Serial As System.Text.StringBuilder) As Integer
        Dim statusValue As Integer
        ' Sensor_Name, Sensor_Type and Sensor_Serial go out without size arguments. Each builder's
        ' capacity is the only bound on its text.
        statusValue = PInvoke.GetSensorInfo(_handle, Channel, Sensor_Name, Sensor_Type, Sensor_Serial)
        PInvoke.TestForError(_handle, statusValue)
        Return statusValue
    End Function
    Private Class PInvoke
        ' Error reporting functions
        Shared Function TestForError(ByVal instrumentHandle As System.Runtime.InteropServices.HandleRef, ByVal status As Integer) As Integer
            ' Only a negative status throws. Zero and any positive value pass through, so every
            ' wrapper's return is zero or positive. A positive result still reaches the caller
            ' without an exception.
            If status < 0 Then ThrowError(instrumentHandle, status)
            ' For status 3 this returns 3. For -1 this line is never reached, because ThrowError
            ' throws first.
            Return status
        End Function

        ''' <summary>
        ''' This always ends in a throw and never returns a value. It is reached only from
        ''' TestForError, with a status already known to be negative.
        ''' </summary>
        Shared Function ThrowError(ByVal instrumentHandle As System.Runtime.InteropServices.HandleRef, ByVal code As Integer) As Integer
            ' The builder's capacity of 256 sets the size of the native buffer that error_message
            ' writes the text into.
            Dim msg As New System.Text.StringBuilder(256)
            ' The status of this lookup is not passed to TestForError, so a failing lookup cannot
            ' start a second throw. The exception below is raised either way, with whatever text
            ' the buffer holds.
            error_message(instrumentHandle, code, msg)
            ' The driver status is carried as ExternalException.ErrorCode, so callers can branch
            ' on the number instead of parsing the message.
            Throw New System.Runtime.InteropServices.ExternalException(msg.ToString, code)
        End Function

        ''' <summary>
        ''' init returns the session as a raw IntPtr by reference. long_distance_setup instead
        ''' writes into the HandleRef.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_init", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function init(ByVal Resource_Name As String, ByVal ID_Query As UInt16, ByVal Reset_Device As UInt16, ByRef Instrument_Handle As IntPtr) As Integer
        End Function
        ''' <summary>
        ''' No CharSet is given, so Resource_Name goes as a null-terminated ANSI copy, and the two
        ''' flags are UInt16 to match the native 16-bit parameters.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_long_distance_setup", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function long_distance_setup(ByVal Resource_Name As String, ByVal ID_Query As UInt16, ByVal Reset_Device As UInt16, ByRef Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' Each import names its exported entry point explicitly and uses StdCall. A convention
        ''' different from the DLL's exports would leave the stack unbalanced after the call.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_abort", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_abort(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer marshals as a pointer to a 32-bit integer that the driver writes into.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_getCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_getCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' The DLL and the entry point are looked up on the first call, so a missing rsnrpz_32.dll
        ''' shows up as DllNotFoundException at that call.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_initiate", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_initiate(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' The managed name drops the rsnrpz_ prefix that EntryPoint keeps. A wrong EntryPoint
        ''' fails with EntryPointNotFoundException on the first call.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_zero", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_zero(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 is a pointer to a 2-byte slot, which is why the wrapper passes a UShort
        ''' local.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_isZeroingComplete", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_isZeroingComplete(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Zeroing_Completed As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Same 2-byte output slot as chans_isZeroingComplete.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chans_isMeasurementComplete", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chans_isMeasurementComplete(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Measurement_Completed As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Both Integers go by value as 32 bits.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_mode", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_mode(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Measurement_Mode As Integer) As Integer
        End Function
        ''' <summary>
        ''' The two Doubles go by value, 8 bytes each, in positional order.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timing_configureExclude", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timing_configureExclude(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Exclude_Start As Double, ByVal Exclude_Stop As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timing_setTimingExcludeStart", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timing_setTimingExcludeStart(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Exclude_Start As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double is a pointer to an 8-byte slot.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timing_getTimingExcludeStart", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timing_getTimingExcludeStart(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Exclude_Start As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timing_setTimingExcludeStop", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timing_setTimingExcludeStop(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Exclude_Stop As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timing_getTimingExcludeStop", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timing_getTimingExcludeStop(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Exclude_Stop As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_bandwidth_setBw", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function bandwidth_setBw(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Bandwidth As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_bandwidth_getBw", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function bandwidth_getBw(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Bandwidth As Integer) As Integer
        End Function
        ''' <summary>
        ''' A StringBuilder passed by value marshals In/Out: the native buffer is sized from its
        ''' capacity, and the text is copied back after the call.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_bandwidth_getBwList", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function bandwidth_getBwList(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Buffer_Size As Integer, ByVal Bandwidth_List As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_configureAvgAuto", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_configureAvgAuto(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        End Function
        ''' <summary>
        ''' Two Doubles by value, in this order.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_configureAvgNSRatio", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_configureAvgNSRatio(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double, ByVal Upper_Time_Limit As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_configureAvgManual", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_configureAvgManual(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auto_Enabled As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auto_Enabled As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setAutoMaxMeasuringTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setAutoMaxMeasuringTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Upper_Time_Limit As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getAutoMaxMeasuringTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getAutoMaxMeasuringTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Upper_Time_Limit As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setAutoNoiseSignalRatio", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setAutoNoiseSignalRatio(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getAutoNoiseSignalRatio", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getAutoNoiseSignalRatio(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Maximum_Noise_Ratio As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setAutoResolution", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setAutoResolution(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getAutoResolution", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getAutoResolution(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Resolution As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setAutoType", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setAutoType(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Method As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getAutoType", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getAutoType(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Method As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Averaging As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Averaging As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setSlot", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setSlot(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Timeslot As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getSlot", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getSlot(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Timeslot As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_setTerminalControl", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_setTerminalControl(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Terminal_Control As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_getTerminalControl", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_getTerminalControl(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Terminal_Control As Integer) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_avg_reset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function avg_reset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_setAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_setAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auto_Range As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_getAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_getAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auto_Range As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_setCrossoverLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_setCrossoverLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Crossover_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_getCrossoverLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_getCrossoverLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Crossover_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_setRange", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_setRange(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Range As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_range_getRange", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function range_getRange(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Range As Integer) As Integer
        End Function
        ''' <summary>
        ''' Three UInt16 flags and a String are interleaved. Marshalling is positional, so this
        ''' order must match the native one.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_configureCorrections", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_configureCorrections(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset_State As UInt16, ByVal Offset As Double, ByVal Reserved_1 As UInt16, ByVal Reserved_2 As String, ByVal S_Parameter_Enable As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setCorrectionFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setCorrectionFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Frequency As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getCorrectionFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getCorrectionFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Frequency As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setCorrectionFrequencyStep", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setCorrectionFrequencyStep(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Frequency_Step As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getCorrectionFrequencyStep", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getCorrectionFrequencyStep(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Frequency_Step As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setCorrectionFrequencySpacing", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setCorrectionFrequencySpacing(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Frequency_Spacing As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getCorrectionFrequencySpacing", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getCorrectionFrequencySpacing(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Frequency_Spacing As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setOffsetEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setOffsetEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset_State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getOffsetEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getOffsetEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset_State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setSParamDeviceEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setSParamDeviceEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal S_Parameter_Enable As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getSParamDeviceEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getSParamDeviceEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef S_Parameter_Correction As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setSParamDevice", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setSParamDevice(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal S_Parameter As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getSParamDevice", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getSParamDevice(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef S_Parameter As Integer) As Integer
        End Function
        ''' <summary>
        ''' The StringBuilder is In/Out, with Buffer_Size before it.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getSParamDevList", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getSParamDevList(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Buffer_Size As Integer, ByVal S_Parameter_Device_List As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' A UInt16 flag, then two Doubles.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_configureSourceGammaCorr", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_configureSourceGammaCorr(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Source_Gamma_Correction As UInt16, ByVal Magnitude As Double, ByVal Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setSourceGammaMagnitude", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setSourceGammaMagnitude(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Magnitude As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getSourceGammaMagnitude", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getSourceGammaMagnitude(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Magnitude As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setSourceGammaPhase", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setSourceGammaPhase(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getSourceGammaPhase", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getSourceGammaPhase(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setSourceGammaCorrEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setSourceGammaCorrEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Source_Gamma_Correction As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getSourceGammaCorrEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getSourceGammaCorrEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Source_Gamma_Correction As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Two Doubles by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_configureReflectGammaCorr", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_configureReflectGammaCorr(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Magnitude As Double, ByVal Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setReflectionGammaMagn", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setReflectionGammaMagn(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Magnitude As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getReflectionGammaMagn", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getReflectionGammaMagn(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Magnitude As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setReflectionGammaPhase", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setReflectionGammaPhase(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getReflectionGammaPhase", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getReflectionGammaPhase(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Phase As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setReflectionGammaUncertainty", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setReflectionGammaUncertainty(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Uncertainty As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getReflectionGammaUncertainty", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getReflectionGammaUncertainty(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Uncertainty As Double) As Integer
        End Function
        ''' <summary>
        ''' A UInt16 flag, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_configureDutyCycle", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_configureDutyCycle(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Duty_Cycle_State As UInt16, ByVal Duty_Cycle As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setDutyCycle", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setDutyCycle(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Duty_Cycle As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getDutyCycle", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getDutyCycle(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Duty_Cycle As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_setDutyCycleEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_setDutyCycleEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Duty_Cycle_State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_corr_getDutyCycleEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function corr_getDutyCycleEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Duty_Cycle_State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setContAvAperture", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setContAvAperture(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal ContAv_Aperture As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvAperture", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvAperture(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef ContAv_Aperture As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setContAvSmoothingEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setContAvSmoothingEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal ContAv_Smoothing As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvSmoothingEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvSmoothingEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef ContAv_Smoothing As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setContAvBufferedEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setContAvBufferedEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal ContAv_Buffered_Mode As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvBufferedEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvBufferedEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef ContAv_Buffered_Mode As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setContAvBufferSize", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setContAvBufferSize(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Buffer_Size As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvBufferSize", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvBufferSize(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Buffer_Size As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvBufferCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvBufferCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Buffer_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' The String goes in as ANSI, and the StringBuilder comes back.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getContAvBufferInfo", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getContAvBufferInfo(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Info_Type As String, ByVal Array_Size As Integer, ByVal Info As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setBurstDropoutTolerance", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setBurstDropoutTolerance(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Drop_out_Tolerance As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getBurstDropoutTolerance", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getBurstDropoutTolerance(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Drop_out_Tolerance As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setBurstChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setBurstChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal BurstAv_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getBurstChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getBurstChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef BurstAv_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then three Doubles.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_configureTimeGate", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_configureTimeGate(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double, ByVal Time As Double, ByVal Frequency As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate in, ByRef Double out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate in, ByRef Double out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Frequency As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate in, ByRef Double out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Frequency As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate in, ByRef Double out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByVal Length As Double) As Integer
        End Function
        ''' <summary>
        ''' Select_Gate in, ByRef Double out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Select_Gate As Integer, ByRef Length As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag, with no gate.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_setChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_setChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Timegate_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_timegate_getChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function timegate_getChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Timegate_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Four Doubles by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_confTimegate", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_confTimegate(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset As Double, ByVal Time As Double, ByVal Midamble_Offset As Double, ByVal Midamble_Length As Double) As Integer
        End Function
        ''' <summary>
        ''' Two Doubles, then an Integer.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_confScale", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_confScale(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Reference_Level As Double, ByVal Range As Double, ByVal Points As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Length As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Length As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setScaleRefLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setScaleRefLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Reference_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getScaleRefLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getScaleRefLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Reference_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setScaleRange", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setScaleRange(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Range As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getScaleRange", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getScaleRange(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Range As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_setScalePoints", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_setScalePoints(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Points As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getScalePoints", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getScalePoints(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Points As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_stat_getScaleWidth", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function stat_getScaleWidth(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Width As Double) As Integer
        End Function
        ''' <summary>
        ''' An Integer, then a Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_configureTimeSlot", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_configureTimeSlot(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Time_Slot_Count As Integer, ByVal Width As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_setTimeSlotCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_setTimeSlotCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Time_Slot_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_getTimeSlotCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_getTimeSlotCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Time_Slot_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_setTimeSlotWidth", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_setTimeSlotWidth(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Width As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_getTimeSlotWidth", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_getTimeSlotWidth(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Width As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_setTimeSlotMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_setTimeSlotMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_getTimeSlotMidOffset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_getTimeSlotMidOffset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_setTimeSlotMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_setTimeSlotMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Length As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_getTimeSlotMidLength", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_getTimeSlotMidLength(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Length As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_setTimeSlotChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_setTimeSlotChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Time_Slot_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_tslot_getTimeSlotChopperEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function tslot_getTimeSlotChopperEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Time_Slot_Chopper As UInt16) As Integer
        End Function
        ''' <summary>
        ''' An Integer, two Doubles, then a UInt16 flag.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_configureScope", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_configureScope(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Points As Integer, ByVal Scope_Time As Double, ByVal Offset_Time As Double, ByVal Realtime As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Handle only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_fastZero", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_fastZero(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAverageEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAverageEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Averaging As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAverageEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAverageEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Scope_Averaging As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAverageCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAverageCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAverageCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAverageCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAverageTerminalControl", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAverageTerminalControl(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Terminal_Control As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAverageTerminalControl", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAverageTerminalControl(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Terminal_Control As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setPoints", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setPoints(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Points As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getPoints", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getPoints(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Scope_Points As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setRealtimeEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setRealtimeEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Realtime As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getRealtimeEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getRealtimeEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Realtime As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Scope_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auto_Enabled As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAutoEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAutoEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auto_Enabled As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAutoMaxMeasuringTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAutoMaxMeasuringTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Upper_Time_Limit As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAutoMaxMeasuringTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAutoMaxMeasuringTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Upper_Time_Limit As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAutoNoiseSignalRatio", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAutoNoiseSignalRatio(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Noise_Ratio As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAutoNoiseSignalRatio", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAutoNoiseSignalRatio(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Maximum_Noise_Ratio As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAutoResolution", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAutoResolution(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Resolution As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAutoResolution", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAutoResolution(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Resolution As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setAutoType", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setAutoType(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Method As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getAutoType", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getAutoType(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Method As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_setEquivalentSampling", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_setEquivalentSampling(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Equivalent_Sampling As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_getEquivalentSampling", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_getEquivalentSampling(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Scope_Equivalent_Sampling As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setMeasEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setMeasEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trace_Measurements As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getMeasEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getMeasEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trace_Measurements As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setMeasAlgorithm", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setMeasAlgorithm(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Algorithm As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getMeasAlgorithm", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getMeasAlgorithm(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Algorithm As Integer) As Integer
        End Function
        ''' <summary>
        ''' Three Doubles by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setLevelThresholds", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setLevelThresholds(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Duration_Ref As Double, ByVal Transition_Low_Ref As Double, ByVal Transition_High_Ref As Double) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getLevelThresholds", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getLevelThresholds(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Duration_Ref As Double, ByRef Transition_Low_Ref As Double, ByRef Transition_High_Ref As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Meas_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Meas_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Offset_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getOffsetTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getOffsetTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Offset_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getPulseTimes", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getPulseTimes(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Duty_Cycle As Double, ByRef Pulse_Duration As Double, ByRef Pulse_Period As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer Slope in, three ByRef Doubles out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getPulseTransition", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getPulseTransition(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Slope As Integer, ByRef Duration As Double, ByRef Occurence As Double, ByRef Overshoot As Double) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getPulsePower", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getPulsePower(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Average As Double, ByRef Min_Peak As Double, ByRef Max_Peak As Double) As Integer
        End Function
        ''' <summary>
        ''' Two ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getPulseLevels", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getPulseLevels(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Top_Level As Double, ByRef Base_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getPulseReferenceLevels", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getPulseReferenceLevels(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Low_Ref_Level As Double, ByRef High_Ref_Level As Double, ByRef Duration_Ref_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_setEquivalentSampling", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_setEquivalentSampling(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Scope_Meas_Equiv_Sampling As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getEquivalentSampling", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getEquivalentSampling(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Scope_Meas_Equiv_Sampling As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_scope_meas_getSamplePeriod", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function scope_meas_getSamplePeriod(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Sample_Period As Double) As Integer
        End Function
        ''' <summary>
        ''' A Double, then an Integer.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_configureInternal", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_configureInternal(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Level As Double, ByVal Trigger_Slope As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_configureExternal", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_configureExternal(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Delay As Double) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_immediate", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_immediate(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setAutoDelayEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setAutoDelayEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auto_Delay As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getAutoDelayEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getAutoDelayEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auto_Delay As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setAutoTriggerEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setAutoTriggerEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auto_Trigger As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getAutoTriggerEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getAutoTriggerEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auto_Trigger As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setDelay", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setDelay(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Delay As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getDelay", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getDelay(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Delay As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setHoldoff", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setHoldoff(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Holdoff As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getHoldoff", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getHoldoff(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Holdoff As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setHysteresis", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setHysteresis(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Hysteresis As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getHysteresis", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getHysteresis(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Hysteresis As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getLevel", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getLevel(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Level As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setSlope", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setSlope(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Slope As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getSlope", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getSlope(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Slope As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setSource", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setSource(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Trigger_Source As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getSource", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getSource(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Trigger_Source As Integer) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setDropoutTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setDropoutTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Dropout_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getDropoutTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getDropoutTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Dropout_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setMasterState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setMasterState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getMasterState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getMasterState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_setSyncState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_setSyncState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_trigger_getSyncState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function trigger_getSyncState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' An ANSI String in, then a size, then the builder out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_info", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_info(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Info_Type As String, ByVal Array_Size As Integer, ByVal Info As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' Two Integers, then the builder.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_infoHeader", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_infoHeader(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Parameter_Number As Integer, ByVal Array_Size As Integer, ByVal Header As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_infosCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_infosCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' One size covers two In/Out builders, with a UInt16 flag out.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_fw_version_check", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function fw_version_check(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Buffer_Size As Integer, ByVal Firmware_Current As System.Text.StringBuilder, ByVal Firmware_Required_Minimum As System.Text.StringBuilder, ByRef Firmware_Okay As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_system_setStatusUpdateTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function system_setStatusUpdateTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Status_Update_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_system_getStatusUpdateTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function system_getStatusUpdateTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Status_Update_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' Double by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_system_setResultUpdateTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function system_setResultUpdateTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Result_Update_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_system_getResultUpdateTime", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function system_getResultUpdateTime(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Result_Update_Time As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_calib_test", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function calib_test(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Calib_Test_2 As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_calib_getTestDeviation", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function calib_getTestDeviation(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Test_Deviation As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_calib_getTestReference", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function calib_getTestReference(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Test_Reference As Double) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_abort", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_abort(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_initiate", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_initiate(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setInitContinuousEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setInitContinuousEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Continuous_Initiate As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getInitContinuousEnabled", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getInitContinuousEnabled(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Continuous_Initiate As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_reset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_reset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setSamplingFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setSamplingFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Sampling_Frequency As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getSamplingFrequency", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getSamplingFrequency(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Sampling_Frequency As Integer) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_zero", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_zero(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_zeroAdvanced", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_zeroAdvanced(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Zeroing As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_isZeroComplete", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_isZeroComplete(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Zeroing_Complete As UInt16) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_isMeasurementComplete", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_isMeasurementComplete(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Measurement_Complete As UInt16) As Integer
        End Function
        ''' <summary>
        ''' The builder is In/Out, with no size argument.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_selfTest", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_selfTest(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Result As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_setAuxiliary", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_setAuxiliary(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Auxiliary_Value As Integer) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_chan_getAuxiliary", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function chan_getAuxiliary(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Auxiliary_Value As Integer) As Integer
        End Function
        ''' <summary>
        ''' Integer timeout, then a ByRef Double.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_readMeasurement", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_readMeasurement(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_fetchMeasurement", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_fetchMeasurement(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Measurement As Double) As Integer
        End Function
        ''' <summary>
        ''' With [In, Out], what the driver writes lands in the caller's array. A one-dimensional
        ''' Double array is pinned rather than copied, so the writes are made in place.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_readBufferMeasurement", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_readBufferMeasurement(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Measurement_Array As Double(), ByRef Read_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' The [In, Out] Double array is pinned in place.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_fetchBufferMeasurement", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_fetchBufferMeasurement(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Array_Size As Integer, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Measurement_Array As Double(), ByRef Read_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_sendSoftwareTrigger", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_sendSoftwareTrigger(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_readMeasurementAux", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_readMeasurementAux(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double, ByRef Aux_1 As Double, ByRef Aux_2 As Double) As Integer
        End Function
        ''' <summary>
        ''' Three ByRef Double outputs.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_fetchMeasurementAux", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_fetchMeasurementAux(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Timeout__ms_ As Integer, ByRef Measurement As Double, ByRef Aux_1 As Double, ByRef Aux_2 As Double) As Integer
        End Function
        ''' <summary>
        ''' All three output arrays carry [In, Out] so the driver's writes come back to the caller.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_readBufferMeasurementAux", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_readBufferMeasurementAux(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Measurement_Array As Double(), <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Aux_1_Array As Double(), <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Aux_2_Array As Double(), ByRef Read_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Three [In, Out] arrays, then a ByRef count.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_meass_fetchBufferMeasurementAux", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function meass_fetchBufferMeasurementAux(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Maximum_Time__ms_ As Integer, ByVal Buffer_Size As Integer, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Measurement_Array As Double(), <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Aux_1_Array As Double(), <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal Aux_2_Array As Double(), ByRef Read_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Handle only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_preset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_preset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' UInteger mask, then a ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_checkCondition", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_checkCondition(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Class As Integer, ByVal Mask As UInteger, ByRef State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInteger mask by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_catchEvent", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_catchEvent(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Class As Integer, ByVal Mask As UInteger, ByVal Direction As Integer) As Integer
        End Function
        ''' <summary>
        ''' Two UInteger masks, then a ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_checkEvent", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_checkEvent(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Class As Integer, ByVal Mask As UInteger, ByVal Reset_Mask As UInteger, ByRef Events As UInt16) As Integer
        End Function
        ''' <summary>
        ''' UInteger mask by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_enableEventNotification", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_enableEventNotification(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Class As Integer, ByVal Mask As UInteger) As Integer
        End Function
        ''' <summary>
        ''' UInteger mask by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_disableEventNotification", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_disableEventNotification(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Class As Integer, ByVal Mask As UInteger) As Integer
        End Function
        ''' <summary>
        ''' ByRef UInt16 output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_driverOpenState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_driverOpenState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Driver_State As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Two UInteger values by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_status_registerWindowMessage", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function status_registerWindowMessage(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Window_Handle As UInteger, ByVal Message_ID As UInteger) As Integer
        End Function
        ''' <summary>
        ''' ByRef Double output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_service_getDetectorTemperature", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function service_getDetectorTemperature(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByRef Temperature As Double) As Integer
        End Function
        ''' <summary>
        ''' Integer by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_service_startSimulation", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function service_startSimulation(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Block_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Arrays without [In, Out], passed by address.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_service_setSimulationValues", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function service_setSimulationValues(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Value_Count() As Integer, ByVal Values() As Double) As Integer
        End Function
        ''' <summary>
        ''' Handle and Channel only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_service_stopSimulation", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function service_stopSimulation(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer) As Integer
        End Function
        ''' <summary>
        ''' UInt16 flag by value.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_errorCheckState", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function errorCheckState(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal State_Checking As UInt16) As Integer
        End Function
        ''' <summary>
        ''' Handle only.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_reset", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function reset(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' A ByRef Short, then the builder.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_self_test", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function self_test(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Self_Test_Result As Short, ByVal Self_Test_Message As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' A ByRef Integer, then the builder.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_error_query", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function error_query(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Error_Code As Integer, ByVal Error_Message As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' Two In/Out builders.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_revision_query", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function revision_query(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Instrument_Driver_Revision As System.Text.StringBuilder, ByVal Firmware_Revision As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' ByRef Integer output.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_GetSensorCount", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function GetSensorCount(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByRef Sensor_Count As Integer) As Integer
        End Function
        ''' <summary>
        ''' Three In/Out builders.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_GetSensorInfo", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function GetSensorInfo(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Channel As Integer, ByVal Sensor_Name As System.Text.StringBuilder, ByVal Sensor_Type As System.Text.StringBuilder, ByVal Sensor_Serial As System.Text.StringBuilder) As Integer
        End Function
        ''' <summary>
        ''' close takes the session handle by value, like the other entry points.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_close", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function close(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef) As Integer
        End Function
        ''' <summary>
        ''' error_message fills Message with the text for Status_Code. In this class, ThrowError is
        ''' its caller.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("rsnrpz_32.dll", EntryPoint:="rsnrpz_error_message", CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Function error_message(ByVal Instrument_Handle As System.Runtime.InteropServices.HandleRef, ByVal Status_Code As Integer, ByVal Message As System.Text.StringBuilder) As Integer
        End Function

    End Class
#Region " IDisposable "
    ''' <summary>
    ''' Executes driver session cleanup code.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        ' Dispose(True) has already done the cleanup, so the finalizer is told not to run it
        ' again. Because this line comes after the cleanup, a cleanup that throws skips it and
        ' leaves finalization in place.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
