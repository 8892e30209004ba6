''' <summary>
''' Generic interface for power meters
''' </summary>
Public Interface IPowerMeter
    Inherits IUSBSensor
    ''' <summary>
    ''' Triggers the Power Meter and returns the power value of the specified channel
    ''' </summary>
    ''' <param name="channelNumber">Channel number to be read</param>
    ''' <param name="triggerImmediately">Override to take reading immediately</param>
    ''' <returns>Power Measurement from the Power sensor</returns>
    Overloads Function GetChannelReading(ByVal channelNumber As PowerMeter_Base.ChannelNumber, Optional ByVal triggerImmediately As Boolean = False) As Decimal

    ''' <summary>
    ''' Returns the calibration factor frequency of the sensor
    ''' </summary>
    ''' <param name="sensorUsed">Frequency of this sensor is returned</param>
    ''' <returns>Calibration factor frequency in Hz</returns>
    Overloads Function GetCalFactorFreq(ByVal sensorUsed As PowerMeter_Base.SensorPort) As Long

    ''' <summary>
    ''' Trigger immediate and return immediate value of the specified channel
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel to take reading from</param>
    ''' <returns>Returns the power value of the state of the sensor at the time this method is called</returns>
    Overloads Function TriggerImmediate(ByVal channelNumber As PowerMeter_Base.ChannelNumber) As Decimal

    ''' <summary>
    ''' Zeroes the specified sensor
    ''' </summary>
    ''' <param name="sensorUsed">Specifies the sensor to use for zeroing</param>
    Overloads Sub Zero(ByVal sensorUsed As PowerMeter_Base.SensorPort)

    ''' <summary>
    ''' Sets the calibration factor frequency of the sensor
    ''' </summary>
    ''' <param name="sensorUsed">Specifies the frequency of this sensor will be set</param>
    ''' <param name="frequencyInHz">Specifies the frequency to be set</param>
    Overloads Sub SetCalFactorFreq(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal frequencyInHz As Long)

    ''' <summary>
    ''' Set trigger level of the Power Meter
    ''' </summary>
    ''' <param name="channelNumber">Specified the channel number to be set</param>
    ''' <param name="level">Specifies the trigger level to be set to</param>
    Overloads Sub SetTriggerLevel(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal level As Double)

    ''' <summary>
    ''' Set the trigger delay of the Power Meter
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number to be set</param>
    ''' <param name="delayInSec">Specifies the delay to be set in seconds</param>
    Overloads Sub SetTriggerDelay(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal delayInSec As Double)

    ''' <summary>
    ''' Set the trigger edge of the Power Meter
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number to be set</param>
    ''' <param name="edgeType">Specifies the edge type to use.  Use 0 for rising edge and 1 for falling edge.</param>
    Overloads Sub SetTriggerEdge(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal edgeType As Integer)

    ''' <summary>
    ''' Sets the Averaging type of a sensor
    ''' </summary>
    ''' <param name="sensorUsed">Specifies the sensor, A or B or A and B, on which averaging type should be set</param>
    ''' <param name="avgType">
    '''	Specifies auto, manual or reset averaging. 
    ''' 0 - AUTO         Automatic averaging.
    ''' 1 - MANUAL       Sensor averages the number of readings specified with the avgValue parameter to form a composite 
    '''                  reading before sending a response to the computer.
    ''' 2 - RESET        Sending to the sensor causes the sensor to discard all old readings and start collecting new
    '''                  readings.
    ''' </param>
    ''' <param name="avgValue">Specifies a range from 1 to 1024 to be used with MANUAL averaging type.</param>
    Overloads Sub SetAveraging(ByVal sensorUsed As PowerMeter_Base.SensorPort, Optional ByVal avgType As PowerMeter_Base.AveragingType = PowerMeter_Base.AveragingType.AUTO, Optional ByVal avgValue As Integer = -1)

    ''' <summary>
    ''' Sets the Power Meter in a specified mode
    ''' </summary>
    ''' <param name="mode">
    ''' SingleSensorPowerMeter       Power Meter mode to be used with one sensor
    ''' PowerRatio                   Power ratio mode to be used with two sensors
    ''' PowerSplicing                Power splicing mode to be used with two sensors
    ''' TDDMS_1TCS_41TDD_12S          TDD MSR mode to be used with two sensors
    ''' TDDMS_1TCS_40TDD             TDD MSR mode to be used with two sensors and DUTY CYCLE 
    ''' RFID_CPN                     RFID mode to be used with one sensor
    ''' </param>
    Overloads Sub SetOperationMode(ByVal mode As PowerMeter_Base.OperationMode)

    ''' <summary>
    ''' Sets the trigger source to use a specified method
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number</param>
    ''' <param name="source">
    ''' IMM - Arms the trigger from the internal trigger
    ''' BUS - Arms the trigger from the HOST
    ''' EXT - Arms the trigger from the TTL trigger
    ''' LEV - Arms the trigger from the Level trigger
    ''' </param>
    Overloads Sub SetTriggerSource(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal source As PowerMeter_Base.TriggerSource)

    ''' <summary>
    ''' Sets the trigger arming state of a particular channel of the Power Meter to enabled or disabled
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number to change</param>
    ''' <param name="armState">Arming state of channel could be Enabled or Disabled</param>
    Overloads Sub SetTriggerArmingState(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal armState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the CW duty cycle value of the sensor
    ''' </summary>
    ''' <param name="sensorUsed">Specifies which sensor needs to be set</param>
    ''' <param name="dutyCycle">Specifies the CW duty cycle value </param>
    Overloads Sub SetCwDutyCycle(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal dutyCycle As Double)

    ''' <summary>
    ''' Returns the CW duty cycle value of the sensor
    ''' </summary>
    ''' <param name="sensorUsed">Specifies which sensor needs to be read</param>
    ''' <returns>The CW duty cycle value of the sensor</returns>
    Overloads Function GetCwDutyCycle(ByVal sensorUsed As PowerMeter_Base.SensorPort) As Double

    ''' <summary>
    ''' Returns the Manufacturer name, Model Number, Sensor serial number and Calibration that has been done
    ''' </summary>
    ''' <param name="sensorUsed">Returns the info of the sensor specified</param>
    ''' <returns>Manufacturer name, Model Number, Sensor serial number and Calibration date.</returns>
    Function GetSensorInfo(ByVal sensorUsed As PowerMeter_Base.SensorPort) As String

    ''' <summary>
    ''' Returns the current ZERO state of a sensor
    ''' </summary>
    ''' <param name="port">Specifies the sensor to be read</param>
    ''' <returns>
    ''' SHORT_OR_OPEN   - Zero state is Short or Open
    ''' SHORT_ONLY      - Zero state is Short
    ''' OPEN_ONLY       - Zero state is Open
    ''' </returns>
    Function GetSensorZeroState(ByVal port As PowerMeter_Base.SensorPort) As Integer

    ''' <summary>
    ''' Returns the current internal CAL state of a sensor
    ''' </summary>
    ''' <param name="port">Specifies the sensor to be read</param>
    ''' <returns>
    ''' CAL_NOT_NEEDED  - Cal is not needed
    ''' CAL_NEEDED      - Cal is needed
    ''' </returns>
    Function GetSensorCalState(ByVal port As PowerMeter_Base.SensorPort) As PowerMeter_Base.SensorCalibrationState

    ''' <summary>
    ''' Checks whether the sensor has an zero and internal cal (in case of PSNx) done or not.
    ''' </summary>
    ''' <param name="sensorUsed">Specifies which sensor to be checked</param>
    ''' <param name="channelNumber">Specifies the channel number of the sensor</param>
    ''' <returns>True if calibration returns 0 for the sensor, false otherwise</returns>
    Function CheckSensorZeroAndCal(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal channelNumber As PowerMeter_Base.ChannelNumber) As Boolean

    ''' <summary>
    ''' Set the frequency at which the output power at the PWR REF port is correct
    ''' </summary>
    ''' <param name="frequencyInHz">Specifies the power calibration frequency in Hz</param>
    Sub SetRefCalibratorFrequency(ByVal frequencyInHz As Long)

    ''' <summary>
    ''' Select for making average or peak measurements
    ''' </summary>
    ''' <param name="channelNumber">Specifies which channel is to be set</param>
    ''' <param name="measurementMode">Specifies either Average or Peak measurement mode</param>
    Sub SetChannelMeasurementMode(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal measurementMode As PowerMeter_Base.MeasurementMode)

    ''' <summary>
    ''' Enables or disables the 50 MHz Power Reference output (nominally -20 dbm)
    ''' </summary>
    ''' <param name="state">ENABLED to enable the pwr ref *ON OR DISABLE for disable</param>
    Sub SetPwrRefState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Enables or Disables the low-level averaging used in low-power measurement
    ''' </summary>
    ''' <param name="sensorUsed">Specifies the sensor to enable or disable averaging of low level power</param>
    ''' <param name="lowLevelAvgMode">
    ''' 0 - OFF   Disables low analog averaging.
    ''' 1 - ON    Enables low analog averaging.
    ''' 2 - AUTO  Enables low analog averaging if the power is below a preset level. 
    '''           This prevents noise from affecting measurements when operating at low power levels.
    ''' </param>
    Sub SetAutoLowLevelAveraging(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal lowLevelAvgMode As PowerMeter_Base.LowLevelAveragingMode)

    ''' <summary>
    ''' Sets the channel configuration of the Power Meter to a specified mode
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number to be set</param>
    ''' <param name="channelConfig">
    ''' AONLY   Channel configuration to read absolute power value of sensor A
    ''' BONLY   Channel configuration to read absolute power value of sensor B
    ''' ARELB   Channel configuration to read the power ratio (A/B) of sensors used 
    ''' BRELA   Channel configuration to read the power ratio (B/A) of sensors used 
    ''' ZONEA   Channel configuration to read the relative (ZoneA-ZoneB) power of sensors used 
    ''' ZONEB   Channel configuration to read the relative (ZoneB-ZoneA) power of sensors used 
    ''' GAVG    Channel configuration to read the gate averaged power values of sensor 
    ''' GOFF    Channel configuration to read the value of signal outside the gate.
    ''' GPK     Channel configuration to read the gate peak power values of sensor 
    ''' GMIN    Channel configuration to read the gate minimum power values of sensor 
    ''' </param>
    Sub SetChannelConfiguration(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal channelConfig As PowerMeter_Base.ChannelConfiguration)

    ''' <summary>
    ''' Set the channel resolution value of the Power Meter
    ''' </summary>
    ''' <param name="channelNumber">Specifies the channel number to be read</param>
    ''' <param name="resolution">Specifies the channel resolution</param>
    Sub SetChannelResolution(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal resolution As Integer)

    ''' <summary>
    ''' Calibrates the sensor emulator to read a level of 0 dBm on power-meter channel A
    ''' </summary>
    Sub Calibrate0dBm(ByVal sensorUsed As PowerMeter_Base.SensorPort)

    ''' <summary>
    ''' set the sensors to fast or slow mode
    ''' </summary>
    ''' <param name="port">Specifies the sensor to set the operating mode</param>
    ''' <param name="mode">
    ''' FAST - Set operating mode to fast
    ''' SLOW - Set operating mode to slow
    ''' </param>
    Sub SetSensorOperationMode(ByVal port As PowerMeter_Base.SensorPort, ByVal mode As PowerMeter_Base.SensorOperationMode)

    ''' <summary>
    ''' Selects static or dynamic signals for measurement by the sensor.
    ''' </summary>
    ''' <param name="port">Specifies the sensor to set the measurement mode</param>
    ''' <param name="mode">
    ''' DEFAULT- Resets measurement mode to Default and returns Service Request for next available measurement.
    ''' STATIC - Returns Service Request for next available measurement.
    ''' DYNAMIC- Auto-ranges the sensor for every measurement taken when in run mode.
    ''' </param>
    Sub SetSensorMeasurementMode(ByVal port As PowerMeter_Base.SensorPort, ByVal mode As PowerMeter_Base.SensorMeasurementMode)

    ''' <summary>
    ''' Specifies whether auto detector range or range hold is used
    ''' </summary>
    ''' <param name="port">Specifies the sensor to use</param>
    ''' <param name="mode">
    ''' AUTO - Auto detector range
    ''' HOLD - Range hold
    ''' </param>
    Sub SetRangeHold(ByVal port As PowerMeter_Base.SensorPort, ByVal mode As PowerMeter_Base.SensorRangeMode)

    ''' <summary>
    ''' Enables or disables the duty-cycle/offset-correction factor for CW mode
    ''' </summary>
    ''' <param name="sensorUsed">Specifies which sensor to set the duty cycle state</param>
    ''' <param name="state">ENABLED or DISABLED</param>
    Sub SetDutyCycleState(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Returns the state of the duty-cycle/offset-correction factor for CW mode
    ''' </summary>
    ''' <param name="sensorUsed">Specifies which sensor to be read for duty cycle state</param>
    ''' <returns>ENABLED or DISABLED depending on the state of the duty cycle for continuous wave mode</returns>
    Function GetDutyCycleState(ByVal sensorUsed As PowerMeter_Base.SensorPort) As InstrumentObject.State

    ''' <summary>
    ''' Unlike the other setters in this interface, this one takes no SensorPort or ChannelNumber,
    ''' so it cannot address sensor A or B separately. The percentage is passed as text with no
    ''' format fixed by this signature. IUSBSensor declares no matching member, so this setter is
    ''' reachable only through IPowerMeter.
    ''' </summary>
    Sub SetCalFactorValue(ByVal calFactorPercentage As String)
End Interface
