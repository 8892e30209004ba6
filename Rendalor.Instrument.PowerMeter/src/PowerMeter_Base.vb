Imports System.Resources

<Serializable()> _
Public Class PowerMeter_Base
    Inherits InstrumentObject
    Implements IPowerMeter

#Region "Constants"
    ''' <summary>
    ''' Matches the literal returned by IdentityQuery in simulation mode.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,ML2438A,12345678,V0.00"

    Protected Const SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20
    Protected Const SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -50

    'Zero Calibration specifications
    Protected Const THERMAL_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND As Double = -30
    Protected Const PULSE_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND As Double = -20
    Protected Const STANDARD_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND As Double = -50

#End Region


    ''' <summary>
    ''' Open a session with a PowerMeter_Base Instrument.
    ''' </summary>
    Public Sub New(interfaceType As HWInterfaceType, address As String)
        MyBase.New(interfaceType, address)
        ' This overridable call runs during construction. A derived override executes before
        ' the derived class's field initializers and constructor body, so it must not rely on
        ' derived-class state.
        InitializeForSimulation()
    End Sub


    Public Sub New(resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub

    Protected Overridable Sub InitializeForSimulation()
        ' The lower bound comes first: simulated power is kept between -50 and 20.
        SetSimulationNumericRange(SIMULATION_DEFAULT_POWER_LOWER_BOUND, SIMULATION_DEFAULT_POWER_UPPER_BOUND)
    End Sub

    Public Overrides Sub OpenSession(Optional timeOutValue As Integer = 60000, Optional simulate As Boolean = False, Optional queryDeviceIDN As Boolean = True, Optional queryDeviceOPC As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
    End Sub

    ''' <summary>
    ''' Query the power meter's sensors for internal temperature reading
    ''' <example>Call this method to query sensor temperature.
    ''' <code>
    ''' powMeter.GetSensorTemperature()</code>
    ''' </example>
    ''' <returns>Get the temperature value</returns>
    ''' <remarks>Command - "TMP?" </remarks>
    Public Overridable Function GetSensorTemperature() As Double Implements IPowerMeter.GetSensorTemperature
        ' The reading is parsed as Decimal and only then converted to Double.
        Dim querystring As String = "TMP?"
        Dim temp As Decimal
        QueryDecimal(querystring, temp)
        Return Convert.ToDouble(temp)
    End Function

    Public Overridable Function ReadSensorCalData() As List(Of String) Implements IPowerMeter.ReadSensorCalData
        ' The base class throws NotImplementedException for the cal-data and detector-range
        ' members, so a subclass that supports them must override them.
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")
    End Function

    Public Overridable Sub SetDetectorRange(rangeValue As USBSensor_Base.DetectorRangeSetting) Implements IPowerMeter.SetDetectorRange
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")

    End Sub

    Public Overridable Function GetDetectorRange() As USBSensor_Base.DetectorRangeSetting Implements IPowerMeter.GetDetectorRange
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")
    End Function


    ''' <summary>
    ''' For simulation purposes, return the correct info.
    ''' </summary>
    ''' <param name="response">The instrument's *IDN? response will be returned in this parameter. For example, "Rohde and Sc, FSV3000, or TSP1354245,3.2 IX"</param>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        If SimulationMode Then
            ' This text is identical to SIMULATION_DEFAULT_IDN_RESPONSE but written out
            ' separately, so changing one does not change the other.
            response = "Rendalor,ML2438A,12345678,V0.00"
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

#Region "Power Meter Common Commands"


    ''' <summary>
    ''' Set Power Reference State on the instrument.
    ''' </summary>
    ''' <param name="state">The state can be either be On or Off.</param>
    ''' <remarks>SCPI Command : OC1 | OC0 </remarks>
    Public Overridable Sub SetPwrRefState(state As State) _
         Implements IPowerMeter.SetPwrRefState
        Dim command As String = "OC"
        ' No space separates command and digit: the instrument receives "OC1" or "OC0". Any
        ' state other than On sends OC0.
        If state = State.On Then 'Enable the Probe Calibrator				
            command += "1"
        Else
            command += "0"
        End If
        WriteOPC(command, 60)
    End Sub

    ''' <summary>
    ''' Enable/disable buffer for subsequent zero or calibration commands.
    ''' </summary>
    ''' <param name="state">The state can be either Enable or Disable.You can change the buffer 
    ''' state by sending command BUFF with ON ,Enable buffer is on)and OFF(disable buffer is off).</param>
    ''' <remarks>SCPI Command : BUFF </remarks>
    Public Overridable Sub SetBufferState(state As State)

        ' Any state other than On sends "BUFF OFF".
        If state = State.On Then
            WriteOPC("BUFF ON", 60)
        Else
            WriteOPC("BUFF OFF", 60)
        End If
    End Sub

    ''' <summary>
    ''' The sensor ports of the power meter.
    ''' </summary>        
    Public Enum SensorPort
        ''' <summary>
        ''' Member names are sent through ToString (for example "ZERO A" or "SENTYP B"), so
        ''' renaming A or B changes the commands.
        ''' </summary>
        A = 0
        B = 1
    End Enum

    ''' <summary>
    ''' Channels on the powermeter that the sensor values will be measured at. This
    ''' is used as part of SENTYP,SCONF etc commands.
    ''' </summary>        
    Public Enum ChannelNumber
        ''' <summary>
        ''' Channel2 is implicitly 2. Commands concatenate these values as numbers, so
        ''' renumbering changes the channel addressed.
        ''' </summary>
        Channel1 = 1 'For single sensor
        Channel2
        Number1 = Channel1
        ChannelA = Channel1
    End Enum

    ''' <summary>
    ''' To query the sensor's physical properties.
    ''' </summary>
    ''' <param name="sensorUsed">SensorPort A or B.</param>
    ''' <returns>The sensor's physical properties,model and description,aperture,1-path/2-path</returns>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the sensor.
    ''' </exception>
    ''' <remarks>SCPI Command : SENTYP </remarks>
    Public Overridable Function GetSensorInfo(sensorUsed As SensorPort) As String Implements IPowerMeter.GetSensorInfo
        Dim answer As String = ""
        ' The port letter is appended by name. The reply is trimmed, and an empty reply gives
        ' an empty string.
        Query("SENTYP " & sensorUsed.ToString, answer)
        Return answer.Trim
    End Function

    ''' <summary>
    ''' Reads CW powers depending on channel configuration.
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to read (Channel 1, Channel 2).</param>
    ''' <param name="triggerImmediately">True for re-triggering the instrument to 
    ''' get the latest power reading. False if a previous reading is satisfactory as it 
    '''guarantees to return reading from a CW measurement.</param>
    ''' <remarks>SCPI Command :SENSOR</remarks>
    Public Overridable Function GetChannelReading(channelNumber As ChannelNumber, Optional triggerImmediately As Boolean = False) As Decimal Implements IPowerMeter.GetChannelReading
        Dim command As String
        If triggerImmediately Then
            command = "O "
        Else
            ' TR2 returns the data already queued on the instrument, and O triggers a new
            ' measurement before replying.
            command = "TR2 " 'The instrument will reply with the current data that is queued. Will not issue a SENSE command again.
        End If
        ' The enum is concatenated by value, so Channel2 sends "TR2 2" or "O 2". ChannelNumber
        ' values must therefore stay equal to the instrument channel numbers.
        command &= channelNumber
        Dim Result As Decimal
        QueryDecimal(command, Result)
        Return Result
    End Function

    ''' <summary>
    '''  Check the Zero and Calibration State of the Sensor.
    ''' </summary>
    ''' <param name="port">The target sensor.</param>
    ''' <param name="channelNumber">The channel number used for hte measuremrnt.</param>
    ''' <returns>True when zero and calibration state is good.</returns>
    ''' <remarks></remarks>
    Public Function CheckSensorZeroAndCal(port As SensorPort, ByVal channelNumber As ChannelNumber) As Boolean Implements IPowerMeter.CheckSensorZeroAndCal

        ' Zeroing comes first, before any frequency is set. Zero(port) reads ERRLST and throws
        ' InstrumentException on a non-zero zero state, so a failed zero ends the whole check
        ' before calibration starts.
        Me.Zero(port)

        'Set the Calibration Factor Frequency for pulse meters.
        'Zero and Cal needs to be done at a high frequency otherwise it is not accurate.
        Me.SetCalFactorFreq(port, 50000000)

        'Set the Calibrator Frequency.
        'even for non pulse meter, it is good to do zero and cal at high frequency and simulate a low noise environment
        'All deterministic errors in the setup will be compensated at high frequency.
        Me.SetRefCalibratorFrequency(50000000)

        'Query the Sensor info
        Dim sensorInfo As String = Me.GetSensorInfo(port)
        ' Only the first comma-separated field of the SENTYP reply is matched. An empty reply
        ' still yields one empty element, so index 0 exists and the check falls through to
        ' Case Else with the standard bound.
        Dim sensorInfoArray() As String = Split(sensorInfo, ",")

        Dim noiseFloorZeroCalUpperBound As Double

        ' Select Case True takes the first case whose Like test holds. An entry ending in *
        ' matches any suffix, so "MA2422*" covers every model that starts with MA2422. Like is
        ' case-sensitive under the default Option Compare Binary.
        Select Case True
            Case sensorInfoArray(0).Trim Like "MA24002A",
                 sensorInfoArray(0).Trim Like "MA24004A",
                 sensorInfoArray(0).Trim Like "MA24005A",
                 sensorInfoArray(0).Trim Like "SC7680",
                 sensorInfoArray(0).Trim Like "SC7770",
                 sensorInfoArray(0).Trim Like "SC7284",
                 sensorInfoArray(0).Trim Like "MA2421A",
                 sensorInfoArray(0).Trim Like "MA2421B",
                 sensorInfoArray(0).Trim Like "MA2421D",
                 sensorInfoArray(0).Trim Like "MA2422*",
                 sensorInfoArray(0).Trim Like "MA2424*",
                 sensorInfoArray(0).Trim Like "MA2425*"
                ' The bounds differ by sensor family: standard sensors -50, thermal -30, pulse
                ' -20. A reading of -35 passes for a thermal sensor but fails for a standard
                ' one.
                noiseFloorZeroCalUpperBound = THERMAL_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND
            ' MA2411A and MA2411B are the only models recalibrated at 1000000000 Hz (1 GHz).
            ' Both frequencies are overwritten, and this happens before Calibrate0dBm so that
            ' calibration runs at 1 GHz.
            Case sensorInfoArray(0).Trim Like "MA2411A",
                 sensorInfoArray(0).Trim Like "MA2411B"
                'Cal it at 1Ghz
                Me.SetCalFactorFreq(port, 1000000000)
                Me.SetRefCalibratorFrequency(1000000000)
                noiseFloorZeroCalUpperBound = PULSE_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND
            Case Else
                noiseFloorZeroCalUpperBound = STANDARD_SENSOR_NOISE_FLOOR_ZEROCAL_UPPER_BOUND
        End Select

        'Perform the Calibration
        Me.Calibrate0dBm(port)

        ' CW mode is set with a plain Write just before the trigger, so the reading is taken
        ' in CW no matter what mode the channel had before.
        Me.SetChannelMeasurementMode(channelNumber, PowerMeter_Base.MeasurementMode.CW)
        Dim powerAsString As String = Me.TriggerImmediate(channelNumber)
        ' A leading "E" or "e" is cut off before parsing. Substring(0, 1) throws if the
        ' reading text is empty.
        If powerAsString.Substring(0, 1).ToUpper = "E" Then
            powerAsString = powerAsString.Substring(1, powerAsString.Length - 1)
        End If
        Dim readPower As Double = (Convert.ToDouble(powerAsString))
        ' A reading strictly above the bound fails the check, and one equal to it passes. For
        ' a standard sensor -50.0 passes and -49.9 fails.
        If readPower > noiseFloorZeroCalUpperBound Then
            'The noise floor is too high, zeroing and calibration failed
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' To Get Zero State of the Specified Port.
    ''' </summary>
    ''' <param name="port">Port A or B.</param>
    ''' <returns>0 if success 1 if failed.</returns>
    ''' <remarks>Command: ERRLST</remarks>
    Public Function GetSensorZeroState(port As SensorPort) As Integer Implements IPowerMeter.GetSensorZeroState
        Dim response As String = ""
        Query("ERRLST", response)
        If port = SensorPort.A Then
            ' ERRLST is read as a string of single digits. Position 0 is the zero state of
            ' sensor A and position 1 that of sensor B. Convert.ToInt16 throws on a non-digit,
            ' and Substring throws if the reply is shorter than needed.
            Return Convert.ToInt16(response.Substring(0, 1))
        Else
            Return Convert.ToInt16(response.Substring(1, 1))
        End If
    End Function

    ''' <summary>
    ''' Calibration state of a sensor as ERRLST reports it; 1 and 2 are the failure codes.
    ''' </summary>
    Public Enum SensorCalibrationState
        CALIBRATED = 0
    End Enum

    ''' <summary>
    ''' Get calibration status for each sensor.
    ''' </summary>
    ''' <param name="port">Sensor Used by the instrument.
    ''' </param>
    ''' <returns>
    ''' 0 for success, 1 or 2 for failure.
    ''' </returns>
    ''' <remarks>Command: ERRLST
    ''' 0: Zero or Cal READY (no errors) 
    ''' 1: sensor not connected 
    ''' 2: CAL could not be completed due to low input power.</remarks>
    Public Function GetSensorCalState(port As SensorPort) As SensorCalibrationState Implements IPowerMeter.GetSensorCalState
        Dim response As String = ""
        Query("ERRLST", response)
        If port = SensorPort.A Then
            ' Positions 2 and 3 of the same ERRLST reply hold the cal state of sensors A and
            ' B. The reply must be at least 4 characters long for sensor B.
            Return Convert.ToInt16(response.Substring(2, 1))
        Else
            Return Convert.ToInt16(response.Substring(3, 1))
        End If
    End Function

    ''' <summary>
    ''' Gets the calibration factor frequency.
    ''' </summary>
    ''' <returns>The CalFactorFreq on the instrument.</returns>
    ''' <remarks>SCPI Command: CFFRQ? </remarks>
    Public Overridable Function GetCalFactorFreq() As Long Implements IPowerMeter.GetCalFactorFreq
        'CFFRQ? A => SensorPort,FrequencyHz(long)
        'Must Use Sensor A to query for Calibration Factor
        Return GetCalFactorFreq(SensorPort.A)
    End Function

    ''' <summary>
    ''' Gets the calibration factor frequency.
    '''  </summary>
    ''' <param name="sensorUsed">Sensor Used by the instrument.</param>
    ''' <returns>The CalFactorFreq on the instrument in Hz.</returns>
    ''' <remarks>SCPI Command: CFFRQ? </remarks>
    Public Overridable Function GetCalFactorFreq(ByVal sensorUsed As SensorPort) As Long Implements IPowerMeter.GetCalFactorFreq
        Dim answer As String = ""
        Query("CFFRQ? " & sensorUsed.ToString, answer)
        Dim calFactorFreqInfo() As String = Split(answer, ",")
        ' The reply is expected as "port,frequency", for example "A,50000000", which gives
        ' 50000000. A reply with no comma throws IndexOutOfRangeException. CLng rounds a
        ' fractional value to the nearest whole number.
        Return CLng(calFactorFreqInfo(1))
    End Function
    ''' <summary>
    ''' Sets the reference calibrator frequency of the instrument.
    ''' </summary>
    ''' <param name="frequencyInHz">Frequency value in Hz.</param>
    ''' <remarks>SCPI Command: SNCALF </remarks>
    Public Overridable Sub SetRefCalibratorFrequency(ByVal frequencyInHz As Long) Implements IPowerMeter.SetRefCalibratorFrequency
        ' Only positive frequencies are sent. 0 and negative values throw InstrumentException
        ' before anything is written.
        If (frequencyInHz <= 0) Then
            Throw New InstrumentException("Frequency must be greater than zero", New ArgumentException("Frequency: " & frequencyInHz & " Hz"))
        End If

        ' This uses Write, not WriteOPC, so it returns without waiting for the instrument to
        ' report operation complete.
        Write("SNCALF " & frequencyInHz & " HZ")

    End Sub
    ''' <summary>
    ''' Set RF frequency for calibration factor for the connected sensor with sensor degradation correction
    ''' off.This function Set Calibration Factor Frequency with frequency in Hz.
    ''' </summary>
    ''' <param name="frequencyInHz">Frequency in Hz.</param>
    ''' <param name="sensorUsed">Sensor Used by the instrument.</param>
    ''' <remarks>SCPI Command: CFFRQ </remarks>
    Public Overridable Sub SetCalFactorFreq(sensorUsed As SensorPort, ByVal frequencyInHz As Long) Implements IPowerMeter.SetCalFactorFreq
        ' Same positivity rule as SetRefCalibratorFrequency. The port goes by name, for
        ' example "CFFRQ A, 50000000 HZ".
        If (frequencyInHz <= 0) Then
            Throw New InstrumentException("Frequency must be greater than zero", New ArgumentException("Frequency: " & frequencyInHz & " Hz"))
        End If
        WriteOPC("CFFRQ " & sensorUsed.ToString & ", " & frequencyInHz & " HZ", 60)
    End Sub

    ''' <summary>
    ''' Calibrate the Sensor in the buffer to 0dbm.
    ''' </summary>
    ''' <param name="sensorUsed">Sensor Used by the instrument.</param>
    ''' <remarks>SCPI Command : CAL </remarks>        
    Public Overridable Sub Calibrate0dBm(sensorUsed As SensorPort) Implements IPowerMeter.Calibrate0dBm
        Dim querystring As String = "CAL " & sensorUsed.ToString
        ' The cal state is read from ERRLST only after WriteOPC returns. A state of 1 or 2
        ' throws InstrumentException, and the command text is passed along with it.
        WriteOPC(querystring, 30)
        Dim state As Integer = GetSensorCalState(sensorUsed)
        If state <> 0 Then
            Throw New InstrumentException("Sensor " & sensorUsed.ToString & " calibration invalid!" & vbNewLine & "Cal State = " & state.ToString, querystring)
        End If
    End Sub

    ''' <summary>
    ''' Perform zero adjustments for the sensor.
    ''' </summary>
    ''' <param name="sensorUsed">Sensor Used by the instrument.</param>
    ''' <exception cref="InstrumentException">Sensor zero failed.</exception>
    ''' <remarks>SCPI Command: ZERO </remarks>
    Public Overridable Sub Zero(sensorUsed As SensorPort) Implements IPowerMeter.Zero
        Dim querystring As String = "ZERO " & sensorUsed.ToString
        ' Same pattern as Calibrate0dBm. Any non-zero zero state from ERRLST becomes an
        ' InstrumentException.
        WriteOPC(querystring, 30)
        Dim state As Integer = GetSensorZeroState(sensorUsed)
        If state <> 0 Then
            Throw New InstrumentException("Sensor " & sensorUsed.ToString & " zero invalid!" & vbNewLine & "Zero State = " & state.ToString, querystring)
        End If
    End Sub

    ''' <summary>
    ''' The Channel Configuration setup for a specific sensor type and Power meter channel.
    ''' </summary>
    Public Enum ChannelConfiguration
        OFF = 0
        SensorA
        SensorB
        ExternalVolts
        SensorA_Minus_B
        SensorB_Minus_A
        SensorA_Div_B
        SensorB_Div_A
        ' Single-sensor configurations: the channel measures sensor A (or B) alone.
        [Single] = SensorA
        Single2 = SensorB
        SingleChannelA = SensorA
        CWmode = SensorA
    End Enum

    ''' <summary>
    '''  Set channel configuration used by the instrument at a specified channel.
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="channelConfig">The channel configuration to set
    ''' PowerMeter_Base.ChannelConfiguration (ChannelConfiguration).</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the channel.
    ''' </exception>
    ''' <remarks>SCPI Command : CHCFG n,XXX </remarks>
    Public Overridable Sub SetChannelConfiguration(channelNumber As ChannelNumber, channelConfig As ChannelConfiguration) Implements IPowerMeter.SetChannelConfiguration
        ' The channel goes out as its number and the configuration as a text token. For
        ' example, Channel2 with SensorA_Minus_B gives "CHCFG 2,A-B".
        Dim querystring As String = "CHCFG " & Int32.Parse(channelNumber) & ","
        Select Case channelConfig
            Case ChannelConfiguration.OFF
                querystring += "OFF"
            Case ChannelConfiguration.SensorA
                querystring += "A"
            Case ChannelConfiguration.SensorB
                querystring += "B"
            Case ChannelConfiguration.ExternalVolts
                querystring += "V"
            Case ChannelConfiguration.SensorA_Minus_B
                querystring += "A-B"
            Case ChannelConfiguration.SensorB_Minus_A
                querystring += "B-A"
            Case ChannelConfiguration.SensorA_Div_B
                querystring += "A/B"
            Case ChannelConfiguration.SensorB_Div_A
                querystring += "B/A"
            ' Reached only for integers cast to ChannelConfiguration that match none of its
            ' members.
            Case Else
                Throw New InstrumentException("Channel configuration is invalid", New ArgumentException("Channel Configuration: " & Int32.Parse(channelConfig)))
        End Select
        WriteOPC(querystring, 30)
    End Sub

    ''' <summary>
    ''' Set channel resolution of a channel configured as A-B or B-A.
    ''' </summary>
    ''' <param name="channelNumber">The channel number.</param>
    ''' <param name="resolution">Channel resolution. Corresponding resolution values can be obtained
    ''' in terms of Hz by connecting the sensor and issuing a CHRES? Cmd.</param>
    ''' <remarks>SCPI Command : CHRES n,x</remarks>
    Public Overridable Sub SetChannelResolution(channelNumber As ChannelNumber, resolution As Integer) Implements IPowerMeter.SetChannelResolution
        ' The resolution is passed through unchecked, for example "CHRES 1,3".
        WriteOPC("CHRES " & channelNumber & "," & resolution.ToString, 30)
    End Sub

    ''' <summary>
    ''' The Measurement mode setup for a specific Power Meter type and Power meter channel.
    ''' </summary>
    Public Enum MeasurementMode
        ''' <summary>
        ''' Sent by name through ToString, as in "CHMODE 1,CW".
        ''' </summary>
        CW = 0
        PMOD
    End Enum

    ''' <summary>
    ''' Set channel measurement mode for a channel at a specified channel.
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="measurementMode">The measurement mode.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the channel mode.
    ''' </exception>
    ''' <remarks>SCPI Command : CHMODE </remarks>
    Public Overridable Sub SetChannelMeasurementMode(channelNumber As ChannelNumber, measurementMode As MeasurementMode) Implements IPowerMeter.SetChannelMeasurementMode
        ' This uses Write, not WriteOPC, so no operation-complete wait follows.
        Write("CHMODE " & channelNumber & "," & measurementMode.ToString)
    End Sub

    ''' <summary>
    ''' The sensor's low level averaging mode option.
    ''' </summary>
    Public Enum LowLevelAveragingMode
        ''' <summary>
        ''' Sent by name, as in "AVGLL A,MEDIUM". Renaming a member changes the command.
        ''' </summary>
        OFF = 0
        LOW
        MEDIUM
        HIGH
    End Enum

    ''' <summary>
    ''' Set Low Level Auto-Averaging Mode for the sensor.
    ''' </summary>
    ''' <param name="sensorUsed">Sensor Used by the instrument.</param>
    ''' <param name="lowLevelAvgMode">The type of filter.
    '''  PowerMeter_Base.LowLevelAvaragingMode (Low_Level_Averaging_Mode).</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the sensor.
    ''' </exception>
    ''' <remarks>SCPI Command : AVGLL </remarks>
    Public Overridable Sub SetAutoLowLevelAveraging(sensorUsed As SensorPort, lowLevelAvgMode As LowLevelAveragingMode) Implements IPowerMeter.SetAutoLowLevelAveraging
        Dim querystring As String = "AVGLL " & sensorUsed.ToString & "," & lowLevelAvgMode.ToString
        WriteOPC(querystring, 30)
    End Sub

    ''' <summary>
    ''' The Averaging types setup for a specific Power Meter type and Power meter channel.
    ''' </summary>
    Public Enum AveragingType
        ''' <summary>
        ''' Sent by name through ToString in SetAveraging, so the names must match the
        ''' instrument keywords.
        ''' </summary>
        OFF = 0
        MOV
        RPT
        AUTO
    End Enum

    ''' <summary>
    ''' For the specified averaging type & aveaging count, set the corresponding values
    ''' for the specified Power Meter channel .
    ''' </summary>
    ''' <param name="avgType">The type of averaging PowerMeter_Base.Averaging (Averaging).
    ''' The valid averaging types for ML2438A are OFF, MOV,RPT and AUTO.</param>
    ''' <param name="avgValue">The number of averages.Number of averages to be set</param>
    ''' <exception cref="InstrumentException">
    ''' InstrumentException is thrown if the averaging value is > 512 
    ''' </exception>
    ''' <remarks>SCPI Command : AVG </remarks>
    Public Overridable Sub SetAveraging(sensorUsed As SensorPort, Optional avgType As AveragingType = AveragingType.AUTO, Optional avgValue As Integer = -1) Implements IPowerMeter.SetAveraging
        Dim averagingTypeString As String = ""
        ' The command always keeps both commas. With the default avgValue of -1 the count is
        ' left out, giving "AVG A, AUTO, ". With a count it becomes, for example, "AVG A, MOV,
        ' 64".
        If avgType <> -1 Then
            averagingTypeString = avgType.ToString
        End If
        Dim querystring As String = "AVG " & sensorUsed.ToString & ", " & averagingTypeString & ", "
        ' Only -1 means "omit the count". 0, 513 and any other negative value throw
        ' InstrumentException before anything is sent.
        If avgValue <> -1 Then
            If avgValue >= 1 And avgValue <= 512 Then
                querystring &= avgValue
            Else
                Throw New InstrumentException("Averaging value must be a number between 1 to 512", New ArgumentException("Avg Value: " & avgValue))
            End If
        End If
        WriteOPC(querystring, 30)
    End Sub

    ''' <summary>
    ''' Mode for reading the power.
    ''' </summary>
    Public Enum OperationMode
        ''' <summary>
        ''' Sent by name, as in "OPMD PROFILE".
        ''' </summary>
        DIGIT = 0
        PROFILE
        PWRTIM
        SRCSWP
    End Enum
    ''' <summary>
    ''' Set the operation mode of the instrument.
    ''' </summary>
    ''' <param name="mode">The operation mode of the instrument.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the operation mode
    ''' </exception>
    ''' <remarks>SCPI Command: OPMD</remarks>
    Public Overridable Sub SetOperationMode(mode As OperationMode) Implements IPowerMeter.SetOperationMode
        WriteOPC("OPMD " & mode.ToString, 30)
    End Sub

    ''' <summary>
    ''' Set the level in dBm for external input trigger signal(-40 to 33).
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="level">The trigger level. Available options: Value (-40 to +33 dBm).
    ''' trigger levels from -40dBm to 33dbm is valid. No error checking has been implemented here 
    ''' as the sensor calibration and power range may vary. Users will need to ensure that the
    ''' specified trigger level is achievable.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the trigger level.</exception>
    ''' <remarks>SCPI Command: TRGLVL </remarks>
    Public Overridable Sub SetTriggerLevel(channelNumber As ChannelNumber, level As Double) Implements IPowerMeter.SetTriggerLevel
        ' The level is passed unchecked, so a value outside -40 to +33 dBm reaches the
        ' instrument as given.
        WriteOPC("TRGLVL " & channelNumber & ", " & level.ToString(System.Globalization.CultureInfo.InvariantCulture), 30)
    End Sub

    ''' <summary>
    ''' Set the trigger arm state. 
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="armState">The trigger arm state.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the trigger arm state.
    ''' </exception>
    ''' <remarks>SCPI Command: TRGARM</remarks>
    Public Overridable Sub SetTriggerArmingState(channelNumber As ChannelNumber, armState As State) Implements IPowerMeter.SetTriggerArmingState
        ' The first character of the State member name is dropped before sending.
        ' SetDutyCycleState does the same with Remove(0, 1), so the State member names must
        ' keep that leading character.
        WriteOPC("TRGARM " & channelNumber & ", " & armState.ToString().Substring(1), 30)
    End Sub

    ''' <summary>
    ''' Set the time delay before applying arm signal, in seconds
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="delayInSec">The trigger delay time in seconds.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the delay.</exception>
    ''' <remarks>SCPI Command: TRGDLY </remarks>
    Public Overridable Sub SetTriggerDelay(channelNumber As ChannelNumber, delayInSec As Double) Implements IPowerMeter.SetTriggerDelay
        ' This overload takes seconds directly, with no conversion, unlike the single-channel
        ' overload that takes milliseconds.
        WriteOPC("TRGDLY " & channelNumber & ", " & delayInSec.ToString(System.Globalization.CultureInfo.InvariantCulture), 30)
    End Sub

    ''' <summary>
    ''' Set the edge type for external input trigger signal.
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="edgeType"> trigger edge type fall/rise.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the trigger Edge.</exception>
    ''' <remarks>SCPI Command: TRGTYP </remarks>
    Public Overridable Sub SetTriggerEdge(channelNumber As ChannelNumber, edgeType As Integer) Implements IPowerMeter.SetTriggerEdge
        Dim querystring As String
        ' Only 0 means rising edge. Every other integer, negatives included, sends FALL.
        If edgeType = 0 Then
            querystring = "RISE"
        Else
            querystring = "FALL"
        End If
        WriteOPC("TRGTYP " & channelNumber & ", " & querystring, 30)
    End Sub


    ''' <summary>
    ''' The Trigger Source setup for a specific Power Meter type and Power meter channel.
    ''' </summary>
    Public Enum TriggerSource

        INTA = 0

        INTB

        EXTTTL

        MANUAL

        ''' <summary>
        ''' The brackets only escape the identifier. ToString gives CONT, which is the token
        ''' sent.
        ''' </summary>
        [CONT]

    End Enum

    ''' <summary>
    ''' Sets the trigger source of the instrument
    ''' </summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <param name="source">The source of trigger signal from triggerSource.</param>
    ''' <exception cref="InstrumentException">
    ''' Failed to Configure the trigger source.
    ''' </exception>
    ''' <remarks>SCPI Command: TRGSRC </remarks>
    Public Overridable Sub SetTriggerSource(channelNumber As ChannelNumber, source As TriggerSource) Implements IPowerMeter.SetTriggerSource
        ' The source goes out by name, for example "TRGSRC 2, EXTTTL".
        WriteOPC("TRGSRC " & channelNumber & ", " & source.ToString, 30)
    End Sub

    ''' <summary>
    ''' Enables internal triggering before returning the corresponding reading when done.
    '''  Read Measurement data when done.(instrument performs the arm, measurement,
    '''  internal trigger, and averaging sequence. Then when the measurement sequence is 
    '''  done, the *ESR? command will have bit 0 set to indicate "operation completed")</summary>
    ''' <param name="channelNumber">The Power meter channel to set (Channel 1, Channel 2).</param>
    ''' <returns>Trigger and send power value after measurement completion.</returns>
    ''' <exception cref="InstrumentException">
    ''' Failed to get Power Reading.
    ''' </exception>
    ''' <remarks>Command-"TR1 1"</remarks>
    Public Overridable Function TriggerImmediate(channelNumber As ChannelNumber) As Decimal Implements IPowerMeter.TriggerImmediate
        ' TR1 triggers a measurement and waits for the reading, whereas TR2 returns queued
        ' data.
        Dim commandString As String = "TR1 " & channelNumber
        Dim power As Decimal
        QueryDecimal(commandString, power)
        Return power
    End Function

    ''' <summary>
    '''  The Measurement Mode for the sensor.
    ''' </summary>
    Public Enum SensorMeasurementMode
        ''' <summary>
        ''' Specifies the Measurement Mode as CW/AM
        ''' </summary>
        _DEFAULT

        ''' <summary>
        ''' Specifies the Measurement Mode as MOD
        ''' </summary>
        _MOD

        ''' <summary>
        ''' Specifies the Measurement Mode as Custom(Added at 3.1.13 SP6)
        ''' </summary>
        _CUSTOM

    End Enum

    ''' <summary>
    '''  Specify the Measurement Mode for the sensor.</summary>
    '''  <param name="port">The target sensor.</param> 
    '''  <param name="mode">The Measurement Mode.</param>
    '''  <exception cref="InstrumentException">
    '''  Failed to Configure the sensor.
    '''  </exception> 
    '''  <remarks>SCPI Command : SENMM A,Custom</remarks>
    Public Overridable Sub SetSensorMeasurementMode(port As SensorPort, mode As SensorMeasurementMode) Implements IPowerMeter.SetSensorMeasurementMode
        'SENMM A,CUSTOM
        WriteOPC("SENMM " & port.ToString & "," & mode.ToString.Remove(0, 1), 60)
    End Sub


    ''' <summary>
    ''' Sent by name, as in "SENMO A,FCW".
    ''' </summary>
    Public Enum SensorOperationMode
        ''' <summary>
        ''' Specifies the Operation Mode as TRMS
        ''' </summary>			
        TRMS = 0

        ''' <summary>
        ''' Specifies the Operation Mode as FCW
        ''' </summary>
        FCW
    End Enum

    ''' <summary>
    '''  Specify the Sensor Operation Mode for the sensor.</summary>
    '''  <param name="port">The target sensor.</param> 
    '''  <param name="mode">The Sensor Operation mode.</param>
    '''  <exception cref="InstrumentException">
    '''  Failed to Configure the sensor.
    '''  </exception> 
    '''  <remarks>SCPI Command : SENMO </remarks>
    Public Overridable Sub SetSensorOperationMode(port As SensorPort, mode As SensorOperationMode) Implements IPowerMeter.SetSensorOperationMode
        WriteOPC("SENMO " & port.ToString & "," & mode.ToString, 60)
    End Sub

    ''' <summary>
    '''  The range of the sensor.
    ''' </summary>
    Public Enum SensorRangeMode
        ''' <summary>
        ''' These are sent as numbers, not names, so AUTO_RANGE sends "RGH A,0" and RANGE_3
        ''' sends "RGH A,3".
        ''' </summary>
        AUTO_RANGE = 0
        RANGE_1 = 1
        RANGE_2 = 2
        RANGE_3 = 3
        RANGE_4 = 4
        RANGE_5 = 5
    End Enum

    ''' <summary>
    '''  Specify the range for the sensor.</summary>
    '''  <param name="port">The target sensor.</param> 
    '''  <param name="mode">The range to set. Pls refer SensorRange.</param>
    '''  <exception cref="InstrumentException">
    '''  Failed to Configure the sensor.
    '''  </exception> 
    '''  <remarks>SCPI Command : Range Hold </remarks>
    Public Overridable Sub SetRangeHold(port As SensorPort, mode As SensorRangeMode) Implements IPowerMeter.SetRangeHold
        ' Concatenating the enum gives its numeric value, which is why the members carry
        ' explicit values from 0 to 5.
        WriteOPC("RGH " & port.ToString & "," & mode, 60)
    End Sub

    ''' <summary>
    '''  The Offset Mode for the sensor.
    ''' </summary>
    Public Enum SensorOffsetMode
        ''' <summary>
        ''' Turns Off the Offset Value
        ''' </summary>
        OFF = 0
        ''' <summary>
        ''' The offset value set by the user will be in effect
        ''' </summary>
        FIXED
        ''' <summary>
        ''' If a Offset Table has been setup, it will be in effect after this option is selected
        ''' </summary>
        TABLE
    End Enum
    ''' <summary>
    '''  Specify the Offset Mode for the sensor.
    ''' </summary>
    '''  <param name="port">The target sensor.</param> 
    '''  <param name="mode">The Offset Mode.</param>
    '''  <exception cref="InstrumentException">
    '''  Failed to Configure the sensor.
    '''  </exception> 
    '''  <remarks>SCPI Command : OFFTYP </remarks>
    Public Overridable Sub SetSensorOffsetMode(port As SensorPort, mode As SensorOffsetMode)
        ' The offset mode goes out by name, for example "OFFTYP B,TABLE".
        WriteOPC("OFFTYP " & port.ToString & "," & mode.ToString, 60)
    End Sub

    ''' <summary>
    '''  Specify the Offset value for the sensor.
    ''' </summary>
    '''  <param name="port">The target sensor.</param> 
    '''  <param name="offset">The Offset value in dB.</param>
    '''  <exception cref="InstrumentException">
    '''  Failed to Configure the sensor.
    '''  </exception> 
    '''  <remarks>SCPI Command : OFFFIX </remarks>
    Public Overridable Sub SetSensorOffsetValue(port As SensorPort, offset As Double)
        ' The offset is sent unchecked with a DB suffix, for example "OFFFIX A,1.5 DB".
        WriteOPC("OFFFIX " & port.ToString & "," & offset.ToString & " DB", 60)
    End Sub

#Region "Overloaded Functions for Duty Cycle"
    ''' <summary>
    ''' Sets the Duty Cycle percent
    ''' </summary>
    ''' <param name="sensorUsed">The Sensor used by the instrument</param>
    ''' <param name="dutyCycle">The Duty Cycle Value(0.1% - 100%)
    ''' </param>
    ''' <exception cref="InstrumentException">Throws an exception if the dutycycle is not within 0.1% and 100%.</exception>
    ''' <remarks>SCPI Command: Duty</remarks>
    Public Overridable Sub SetCwDutyCycle(sensorUsed As SensorPort, dutyCycle As Double) Implements IPowerMeter.SetCwDutyCycle
        ''Duty Cycle is different when the path is WLR.
        If dutyCycle < 0.1 Or dutyCycle > 100 Then
            ' Both limits are inclusive, so 0.1 and 100 are accepted and 0.05 or 100.5 throw
            ' before anything is sent.
            Throw New InstrumentException("Duty Cycle must be between 0.1 and 100", New ArgumentException("Duty Cycle: " & dutyCycle & " %"))
        End If
        WriteOPC("DUTY" & " " & sensorUsed.ToString & ", " & dutyCycle, 60)
    End Sub

    ''' <summary>
    ''' Query the duty cycle percent
    ''' </summary>
    ''' <param name="sensorUsed">SensorPort A or B.</param>
    ''' <returns>The duty cycle percent</returns>
    ''' <exception cref="InstrumentException">Throws an exception </exception>
    ''' <remarks>SCPI Command = DUTY?</remarks>
    Public Overridable Function GetCwDutyCycle(sensorUsed As SensorPort) As Double Implements IPowerMeter.GetCwDutyCycle
        Dim response As String = String.Empty
        Query("DUTY?" & " " & sensorUsed.ToString(), response)
        Dim dutyCycle As Double
        Try
            ' The duty cycle is taken from the second comma-separated field. A missing field
            ' or a non-numeric value is reported as InstrumentException, with the raw reply in
            ' its message.
            dutyCycle = Convert.ToDouble(response.Split(","c)(1), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get Duty Cycle: " + response, ex)
        End Try
        Return dutyCycle
    End Function

#End Region

    ''' <summary>
    ''' Sets  the duty cycle on or off.
    ''' </summary>
    ''' <param name="sensorUsed">SensorPort A or B.</param>
    ''' <param name="state">The State of the Cycle</param>
    ''' <exception cref="InstrumentException">Throws an exception </exception>
    ''' <remarks>SCPI Command := DUTYS</remarks>
    Public Overridable Sub SetDutyCycleState(sensorUsed As SensorPort, state As State) Implements IPowerMeter.SetDutyCycleState
        WriteOPC("DUTYS" & " " & sensorUsed.ToString & ", " & state.ToString().Remove(0, 1), 60)
    End Sub


    ''' <summary>
    ''' Gets the duty cycle state
    ''' </summary>
    ''' <param name="sensorUsed">SensorPort A or B.</param>
    ''' <returns>The State of the Duty Cycle</returns>
    ''' <exception cref="InstrumentException">Throws an exception </exception>
    ''' <remarks>SCPI Command := DUTYS</remarks>
    Public Overridable Function GetDutyCycleState(sensorUsed As SensorPort) As State Implements IPowerMeter.GetDutyCycleState
        Dim response As String = String.Empty
        Query("DUTYS?" & " " & sensorUsed.ToString, response)
        Dim state As State
        Try
            ' Matching is exact and case-sensitive after Trim: only "ON" and "OFF" are
            ' accepted. The InstrumentException thrown for any other value is caught by the
            ' Catch below and wrapped again. The caller therefore sees "Failed to get Duty
            ' Cycle State" with the unexpected-response exception as its inner exception.
            If response.Split(","c)(1).Trim().Equals("ON") Then
                state = State.On
            ElseIf response.Split(","c)(1).Trim().Equals("OFF") Then
                state = State.Off
            Else
                Throw New InstrumentException("Unexpected response " + response + " when querying Duty Cycle state.")
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to get Duty Cycle State: " + response, ex)
        End Try
        Return state
    End Function
#End Region

#Region "ToBeOverridden Functions"

    ' ML2428A does not support the SetAveraging() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    Public Overridable Sub SetAveraging(avgType As USBSensor_Base.AveragingType, avgValue As Integer) Implements IPowerMeter.SetAveraging
        ' Each USB-sensor-only member of IPowerMeter throws NotSupportedException with this
        ' same message. A subclass exposes one by overriding it.
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' ML2428A does not support the SetOperationMode() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    Public Overridable Sub SetOperationMode(mode As USBSensor_Base.OperationMode) Implements IPowerMeter.SetOperationMode
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' ML2428A does not support the SetTrgigerArmingState() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    Public Overridable Sub SetTriggerArmingState(armType As USBSensor_Base.ArmType) Implements IPowerMeter.SetTriggerArmingState
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' ML2428A does not support the SetTrgigerSource() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    Public Overridable Sub SetTriggerSource(source As USBSensor_Base.TriggerSource) Implements IPowerMeter.SetTriggerSource
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

#End Region


#Region " NotSupportedException Statements"

    ' Note that IPowerMeter.GetGatePowers() has more arguments than those specified in USBSensor_Base.
    Public Overridable Function GetGatePowers(Optional ByRef avgPower As Double = -999, Optional ByRef peakPower As Double = -999, Optional ByRef minPower As Double = -999, Optional ByRef crestPower As Double = -999) As Boolean Implements IPowerMeter.GetGatePowers
        ' The ByRef outputs are never assigned here, because the method throws before reaching
        ' them.
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function


    ''' <summary>
    ''' Get the detector voltages in Volts.
    ''' </summary>
    ''' <param name="detectorType">Select an average or peak detector.</param>
    ''' <returns>Detector voltage in Volts (V).</returns>
    ''' <exception cref="NotSupportedException">Unsupported method. Please use the USB Sensor interface to access this method.</exception>     
    ''' <remarks></remarks>
    Public Overridable Function GetDetectorVoltage(detectorType As USBSensor_Base.DetectorPowerSetting) As Double Implements IPowerMeter.GetDetectorVoltage
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function

    Public Overridable Function ReadSensorBuffer() As String Implements IPowerMeter.ReadSensorBuffer
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function

    Public Overridable Function ReadSensorBuffer(numOfAveraging As Integer) As String Implements IPowerMeter.ReadSensorBuffer
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function

    ' ML2428A does not support the SetAveragingMode()
    ' Subclasses need to specify which autoAvgMode is used/exposed.
    Public Overridable Sub SetAutoAveragingMode(autoAvgMode As USBSensor_Base.AutoAveragingMode) Implements IPowerMeter.SetAutoAveragingMode
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' ML2428A does not support the SetAveragingResolution overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    Public Overridable Sub SetAutoAveragingResolution(avgRes As USBSensor_Base.AveragingResolution) Implements IPowerMeter.SetAutoAveragingResolution
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    Public Overridable Sub SetGateEnable(enable As Boolean) Implements IPowerMeter.SetGateEnable
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub
    Public Overridable Sub SetGateParameters(Optional gateStart As String = "*", Optional gateEnd As String = "*", Optional fenceStart As String = "*", Optional fenceEnd As String = "*") Implements IPowerMeter.SetGateParameters
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub
    Public Overridable Sub SetScopeParameters(Optional captureTime As String = "*", Optional numOfPoints As String = "*") Implements IPowerMeter.SetScopeParameters
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    Public Overridable Sub SetTriggerNoiseImmunityFactor(noise As Integer) Implements IPowerMeter.SetTriggerNoiseImmunityFactor
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' IPowerMeter has defined duty cycle on a per-channel fashion. So issuing a duty cycle
    '   command without the channel parameter would not be appropriate for this instrument.
    Public Overridable Sub SetCwDutyCycle(dutyCycle As Double) Implements IPowerMeter.SetCwDutyCycle
        ' The base class supports duty cycle only through the overloads that take a
        ' SensorPort.
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    ' IPowerMeter has defined duty cycle on a per-channel fashion. So issuing a duty cycle
    '   command without the channel parameter would not be appropriate for this instrument.
    Public Overridable Function GetCwDutyCycle() As Double Implements IPowerMeter.GetCwDutyCycle
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function

    ''' <summary>
    ''' Not Overridable, so a subclass cannot replace this NotSupportedException with an
    ''' override.
    ''' </summary>
    Public Sub SetApertureTime(apertureTimeInMs As Double) Implements IPowerMeter.SetApertureTime
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    Public Sub SetOffsetAveraging(avgValue As Integer) Implements IPowerMeter.SetOffsetAveraging
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Sub

    Public Function GetDeviceInfo(partDescription As String) As String Implements IPowerMeter.GetDeviceInfo
        Const EXCEPTION_MSG = "Unsupported method. Please use the USB Sensor interface to access this method."
        Throw New NotSupportedException(EXCEPTION_MSG)
    End Function

#End Region

#Region "Supported methods via IPowerMeter interface"


    ' ML2428A  does not support the GetChannelReading() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    ''' <summary>
    ''' Reads CW powers depending on channel configuration.
    ''' </summary>
    ''' <remarks>SCPI Command :SENSOR</remarks>
    ''' <returns>Returns the power reading value.</returns>
    Public Overridable Function GetChannelReading() As Decimal Implements IPowerMeter.GetChannelReading
        'This method will simply call the command "TR2 1" to getChannelReading.
        Dim command As String = "TR2 1" 'The instrument will reply with the current data that is queued. Will not issue a SENSE command again.
        ' Always reads channel 1 from queued data, matching GetChannelReading(Channel1,
        ' False).
        Dim Result As Decimal
        QueryDecimal(command, Result)
        Return Result
    End Function

    ' ML2428A  does not support the SetCalFactorFreq() overload, as defined in IPowerMeter. 
    ' Subclasses need to specify which overload is used/exposed.
    ''' <summary>
    ''' Set RF frequency for calibration factor for the connected sensor with sensor degradation correction
    ''' off.This function Set Calibration Factor Frequency with frequency in Hz.
    ''' </summary>
    ''' <param name="frequencyInHz">Frequency in Hz.</param>
    ''' <remarks>SCPI Command: CFFRQ </remarks>
    Public Overridable Sub SetCalFactorFreq(frequencyInHz As Long) Implements IPowerMeter.SetCalFactorFreq
        ' A frequency of 0 or less throws NotSupportedException here, while the port overload
        ' throws InstrumentException for the same input.
        If (frequencyInHz <= 0) Then
            Throw New NotSupportedException("Frequency must be greater than zero", New ArgumentException("Frequency: " & frequencyInHz & " Hz"))
        End If
        ' Always targets sensor A.
        WriteOPC("CFFRQ A" & ", " & frequencyInHz & " HZ", 60)
    End Sub

    ''' <summary>
    ''' Perform Zero adjustments for a single sensor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Zero() Implements IPowerMeter.Zero
        ' Always zeroes sensor A, and no ERRLST zero state is read back afterwards.
        WriteOPC("ZERO A", 30)
    End Sub

    ''' <summary>
    ''' ML2428A  does not support the SetTriggerLevel() overload, as defined in IPowerMeter. 
    ''' Subclasses need to specify which overload is used/exposed.
    ''' </summary>
    ''' <param name="level">The trigger level. Available options: Value (-40 to +33 dBm).
    ''' trigger levels from -40dBm to 33dbm is valid. No error checking has been implemented here 
    ''' as the sensor calibration and power range may vary. Users will need to ensure that the
    ''' specified trigger level is achievable.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTriggerLevel(level As Double) Implements IPowerMeter.SetTriggerLevel
        ' Always addresses channel 1 and, like the channel overload, does no range check.
        WriteOPC("TRGLVL 1, " & level.ToString(System.Globalization.CultureInfo.InvariantCulture), 30)
    End Sub


    ''' <summary>
    ''' Sets the trigger delay
    ''' </summary>
    ''' <param name="delayInMilliSec">The trigger delay in milliSec</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTriggerDelay(delayInMilliSec As Double) Implements IPowerMeter.SetTriggerDelay
        ' The instrument value is in seconds, so milliseconds are divided by 1000. For
        ' example, 250 gives "TRGDLY 1 , 0.25". This overload always targets channel 1.
        WriteOPC("TRGDLY 1 , " & (delayInMilliSec / 1000).ToString(System.Globalization.CultureInfo.InvariantCulture), 30)
    End Sub

    ''' <summary>
    ''' Set Trigger Edge for single sensor.
    ''' </summary>
    ''' <param name="edgeType"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTriggerEdge(edgeType As Integer) Implements IPowerMeter.SetTriggerEdge
        Dim querystring As String
        ' Same mapping as the channel overload: 0 gives RISE and anything else gives FALL,
        ' always on channel 1.
        If edgeType = 0 Then
            querystring = "RISE"
        Else
            querystring = "FALL"
        End If
        WriteOPC("TRGTYP 1, " & querystring, 30)
    End Sub

    ''' <summary>
    ''' Immediate trigger for single sensor.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function TriggerImmediate() As Decimal Implements IPowerMeter.TriggerImmediate
        ' Fixed to channel 1.
        Dim commandString As String = "TR1 1"
        Dim power As Decimal
        QueryDecimal(commandString, power)
        Return power
    End Function

#End Region

#Region "Methods not allowed for older power meters"

    ''' <summary>
    ''' Writes the factory sensor cal data.
    ''' </summary>        
    Public Function WriteSensorFactoryCalData(calData As List(Of String)) As Boolean Implements IPowerMeter.WriteSensorFactoryCalData
        ' Not Overridable, so unlike most members here a subclass can only shadow it, not
        ' override it.
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")
    End Function

    Public Function WriteSensorUserCalData(calData As List(Of String)) As Boolean Implements IPowerMeter.WriteSensorUserCalData
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")
    End Function
    ''' <summary>
    ''' Updates the sensor cal date info.
    ''' </summary>
    Public Function UpdateSensorCalDateInfo(sensorExternalSN As String, calDate As Date) As Boolean Implements IPowerMeter.UpdateSensorCalDateInfo
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")
    End Function

#End Region

    Public Overridable Sub SetCalFactorValue(calFactorPercentage As String) Implements IPowerMeter.SetCalFactorValue
        Throw New NotImplementedException("Method is not implemented in Power Meter base class.")

    End Sub
End Class
