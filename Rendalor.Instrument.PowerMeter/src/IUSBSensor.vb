''' <summary>
''' This is the command set shared by all USB sensors, and IPowerMeter extends it with overloads
''' that take a port or channel. Several parameter types here come from USBSensor_Base, while
''' IPowerMeter uses same-named enums from PowerMeter_Base (AveragingType, TriggerSource,
''' OperationMode). The SetAveraging, SetTriggerSource and SetOperationMode overloads are therefore
''' chosen by which of the two enum types is passed. Every sensor built by USBSensorFactory.Create
''' is an IUSBSensor and hence also an IInstrument.
''' </summary>
Public Interface IUSBSensor
    Inherits IInstrument
    ''' <summary>
    ''' Gets the average power for the specified gate period
    ''' </summary>
    ''' <returns>Current average power of the CW signal, in dBm</returns>
    Function GetChannelReading() As Decimal

    ''' <summary>
    ''' Returns the CW duty cycle value of the sensor
    ''' </summary>
    ''' <returns>CW duty cycle </returns>
    Function GetCwDutyCycle() As Double

    ''' <summary>
    ''' Obtain front panel information from the device
    ''' </summary>
    ''' <param name="partDescription">specific information requested</param>
    ''' <returns>Data placed in the Visa layer read buffer</returns>
    ''' <remarks>MODEL NUMBER MANUFACTURER SERIAL NUMBER CAL DATE</remarks>
    Function GetDeviceInfo(ByVal partDescription As String) As String

    ''' <summary>
    ''' Gets the average, peak, minimum, and crest ratio of the power readings obtained for the specified gate period
    ''' </summary>
    ''' <param name="avgPower">
    ''' Gets the current average power of the modulated RF signal, in dBm. Use this The probe respects only positive parameters 
    ''' from the specified voltage level, ignoring negative signals.
    ''' Average power is measured in DBM.
    ''' </param>
    ''' <param name="peakPower">Gets the current peak power of the modulated RF signal, in dBm.</param>
    ''' <param name="minPower">Gets the current minimum power of the the modulated Rf signal, in dBm</param>
    ''' <param name="crestPower">Gets the current crest value of the modulated Rf signal, in dBm.</param>
    ''' <returns>True if the Gating power readings are successful, otherwise false</returns>
    Function GetGatePowers(Optional ByRef avgPower As Double = -999, _
                                                   Optional ByRef peakPower As Double = -999, _
                                                   Optional ByRef minPower As Double = -999, _
                                                   Optional ByRef crestPower As Double = -999) As Boolean


    ''' <summary>
    ''' Gets the average power for the specified gate period
    ''' </summary>
    ''' <returns>Current average power of the CW signal, in dBm</returns>
    ''' <remarks>SCOPE:POINTs?</remarks>
    Function GetDetectorVoltage(ByVal detectorType As USBSensor_Base.DetectorPowerSetting) As Double

    ''' <summary>
    ''' Gets the temperature in Celsius of the sensor.
    ''' </summary>
    ''' <returns>Temperature of the sensor, in Celsius</returns>
    Function GetSensorTemperature() As Double

    ''' <summary>
    ''' Gets the calibration Frequency that is currently set on the specified port
    ''' </summary>
    ''' <returns>Calibration frequency, in Hz</returns>
    Function GetCalFactorFreq() As Long


    ''' <summary>
    ''' Gets the detector range setting selected for the detector
    ''' </summary>
    ''' <returns>Average power, in dBm</returns>
    Function GetDetectorRange() As USBSensor_Base.DetectorRangeSetting
    ''' <summary>
    ''' Reads only the measurement part of the sensor from a loaded previously using the "READ?" buffer and returns the value obtained
    ''' </summary>
    ''' <returns>Average power value loaded in the "READ?" sensor buffer.</returns>
    ''' <exception cref="Rendalor.auDev.V2010.auDeviceException">Thrown if trying to access a buffer which is currently being updated by the sensor</exception>
    Function ReadSensorBuffer() As String

    ''' <summary>
    ''' Reads the value in the "Read?" buffer with the specified number of averaging.
    ''' </summary>
    ''' <param name="numOfAveraging">Averaging level (1-1024)</param>
    ''' <returns>Average power value loaded in the "READ?" sensor buffer.</returns>
    ''' <exception cref="Rendalor.auDev.V2010.auDeviceException">Thrown if data requested is currently being updated by the sensor</exception>
    Function ReadSensorBuffer(ByVal numOfAveraging As Integer) As String

    ''' <summary>
    ''' Obtain the raw sensors calibration data 
    ''' </summary>
    ''' <returns>List of cal points in string form</returns>
    Function ReadSensorCalData() As List(Of String)

    ''' <summary>
    ''' Send a string of raw cal data to the detector
    ''' </summary>
    ''' <param name="calData">Cal data returned from a use of the GetSensorCalData function.</param>
    Function WriteSensorFactoryCalData(ByVal calData As List(Of String)) As Boolean

    ''' <summary>
    ''' Send a string of user cal data to the detector
    ''' </summary>
    ''' <param name="calData">Cal data returned from a single use of the GetSensorUserCalData function or calculated with the CalCalculation class.  
    ''' The order the data is in and the source for this data is the same as that used for ReadSensorCalData.</param>
    Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean

    ''' <summary>
    ''' Set or clear a sensors calibration date
    ''' </summary>
    ''' <param name="calDate">If the calDate is the null date (1/1/1753), the current sensor cal date is cleared.  
    ''' Otherwise the cal date is set to the local (?) version of this date.</param>
    Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

    ''' <summary>
    ''' Sets the aperture time
    ''' </summary>
    ''' <param name="apertureTimeInMs">Specifies the aperture time, in milliseconds (0.01 to 500 ms), to set.</param>
    Sub SetApertureTime(ByVal apertureTimeInMs As Double)

    ''' <summary>
    ''' Sets the auto-averaging mode
    ''' </summary>
    ''' <param name="autoAvgMode">Specifies the auto averaging mode to use</param>
    Sub SetAutoAveragingMode(ByVal autoAvgMode As USBSensor_Base.AutoAveragingMode)
    ''' <summary>
    ''' Sets the averaging resolution for when the auto averaging count is being used. 
    ''' </summary>
    ''' <param name="avgRes">The averaging resolution to be used for auto averaging</param>
    Sub SetAutoAveragingResolution(ByVal avgRes As USBSensor_Base.AveragingResolution)

    ''' <summary>
    ''' Sets the Averaging type of a sensor
    ''' </summary>
    ''' <param name="avgType"> Specifies type of averaging   <br/>
    ''' AUTO    -  automatically chooses the rate of measurement for lowest noise <br/>
    ''' RES     -  resets the sensor in continous mode, all old values are discarded  <br/>
    ''' RELOAD  -  resets the sensor and re- fills the average count array with current values <br/>
    ''' MAN     -  sets the averaging count to the number desired, accuracy improves with averaging count  <br/>
    ''' </param>
    ''' <param name="avgValue"> If MANUAL four averaging are required, it is a number of 1 -1024</param>
    ''' <remarks>type determines averaging used, count is the averaging count number if the averaging type is MANUAL</remarks>
    Sub SetAveraging(ByVal avgType As USBSensor_Base.AveragingType, ByVal avgValue As Integer)

    ''' <summary>
    ''' Sets the Calibration Frequency of the sensor measurements
    ''' </summary>
    ''' The channel frequency default for low-power CW mode  is 50 MHz (50E6) and should be higher than the lowest frequency 
    ''' produced in the system test to assure good calibration at all frequencies of operation. 
    ''' <param name="frequencyInHz">Specifies the frequency, in Hz.</param>
    ''' <remarks>The frequency of type could be from Amount-to-Value</remarks>
    Sub SetCalFactorFreq(ByVal frequencyInHz As Long)

    ''' <summary>
    ''' Sets the duty cycle or offset correction factor for CW mode
    ''' </summary>
    ''' <param name="dutyCycle">Specifies value of dutyCycle to be set</param>
    ''' <remarks>Sets the duty-cycle offset and transmitter on time for the correction factor and enables the correction factor: 50 percent, 60.2 percent, and 99 percent: 
    ''' The sensor dispays a value, equal to about 10%, which it calls the &quot;zero-offset/power lower limit&quot; of the sensor. Calibration is not valid below this power.
    ''' </remarks>
    Sub SetCwDutyCycle(ByVal dutyCycle As Double)

    ''' <summary>
    ''' sets the gate mode or fence gate mode according to the parameters provided
    ''' </summary>
    ''' <param name="gateStart">gate start used in set gate parameter</param>
    ''' <param name="gateEnd">gate end used in set gate parameter</param>
    ''' <param name="fenceStart">fence start used in set gate parameter</param>
    ''' <param name="fenceEnd">fence end used in set gate parameter</param>
    ''' <remarks>reads the value of the gating values for the PSN50 parameters. The instrument remains in gate mode if it is already in gate mode, when this function is issued.
    ''' If no parameters are given than last value will be considered for the remaining parameters</remarks>
    Sub SetGateParameters(Optional ByVal gateStart As String = "*", _
                          Optional ByVal gateEnd As String = "*", _
                          Optional ByVal fenceStart As String = "*", _
                          Optional ByVal fenceEnd As String = "*")

    ''' <summary>
    ''' Enables or disables the gate.
    ''' </summary>
    ''' <param name="enable">Specifies whether the gate is enabled or disabled: True to set gate, othetrwise false</param>
    ''' <remarks>This function is to enable the gating function on PSN50. gate mode will be ON from then on until a ZERO is done or an external trigger is detected or it is taken out of gate mode by using this function</remarks>
    Sub SetGateEnable(ByVal enable As Boolean)

    ''' <summary>
    ''' Sets the offset time for  averaging.
    ''' </summary>
    ''' <param name="avgValue">Specifies the offset averaging value, in range (1-65536).</param>
    ''' <remarks>Specify a number from 1 through 65536 to set the offset averaging value. For TDD MS mode or gated mode, this value is the number of times to average the gated power region (GAVG) data before sending the results.
    ''' If no averaging is desired specify a value of 1.</remarks>
    Sub SetOffsetAveraging(ByVal avgValue As Integer)

    ''' <summary>
    ''' Sets the operation mode.
    ''' </summary>
    ''' <param name="mode">Specifies the operation mode of PSN50.</param>
    ''' <remarks>NOT DEFINED - diabes all settings,
    ''' SINGLE               - shows average power of signal measured
    ''' RATIO                - measures the ratio of remote dynamic range and refernnce dynamic range
    ''' SPLICING             - measures sysnchronised average pulses
    ''' TDD_1TCS_41TDD       - for time division direct: sensor measures gating powers alternately for A and B channels
    ''' TDD_1TCS_40TDD       - measures the duty cycle in addition to above
    ''' </remarks>
    Sub SetOperationMode(ByVal mode As USBSensor_Base.OperationMode)

    ''' <summary>
    ''' Sets the range of the detector 
    ''' </summary>
    ''' <param name="rangeValue">Specify the range of the detectors.</param>
    Sub SetDetectorRange(ByVal rangeValue As USBSensor_Base.DetectorRangeSetting)

    ''' <summary>
    ''' Sets the Scope Parameters
    ''' </summary>
    ''' <param name="captureTime">capture pulse time specified to get the gate values within this time</param>
    ''' <param name="numOfPoints">number of points in pulse specified</param>
    Sub SetScopeParameters(Optional ByVal captureTime As String = "*", _
                           Optional ByVal numOfPoints As String = "*")


    ''' <summary>
    ''' Sets the local arming per specified type
    ''' </summary>
    ''' <param name="armType">
    ''' MANUAL  sets the local arming,it responds to every type of command hereafter until RUN command is resceived.<br/>
    ''' AUTOMATIC -  it converts to run mode and arms for local arming.<br/>
    ''' AUTORUNALL  it automatically arms both channels in both local and remote modes<br/>
    ''' </param>
    Sub SetTriggerArmingState(ByVal armType As USBSensor_Base.ArmType)
    ''' <summary>
    ''' Sets the trigger delay before taking the measurement
    ''' </summary>
    ''' <param name="delayInMilliSec">Specifies the perion, in millisec, to wait before taking reading.</param>
    Sub SetTriggerDelay(ByVal delayInMilliSec As Double)

    ''' <summary>
    ''' Sets the edge
    ''' </summary>
    ''' <param name="edgeType">Specifies type of edge.
    '''Specify 0 to set the external trigger to occur on the rising edge or specify 1 to set the external trigger to occur on the falling edge.</param>
    Sub SetTriggerEdge(ByVal edgeType As Integer)

    ''' <summary>
    ''' Sets the trigger level
    ''' </summary>
    ''' <param name="level">Specifies the trigger level.</param>
    Sub SetTriggerLevel(ByVal level As Double)

    ''' <summary>
    ''' Sets the number below which gate capture should ignore the pulses
    ''' </summary>
    ''' <param name="noise">Noise  immunity factor.<br/>
    ''' the sensor will ignore pulses having voltage, V1, less than a noise-immunity factor above the noise level as
    ''' follows: V1 &lt; (Vnoise x 2^noise)</param>
    Sub SetTriggerNoiseImmunityFactor(ByVal noise As Integer)

    ''' <summary>
    ''' Sets the trigger source
    ''' </summary>
    ''' <param name="source">Specifies the trigger source.</param>
    Sub SetTriggerSource(ByVal source As USBSensor_Base.TriggerSource)

    ''' <summary>
    ''' Triggers the sensor and return the power reading immediately
    ''' </summary>
    ''' <returns>Power value at the time of triggering the sensor</returns>
    Function TriggerImmediate() As Decimal

    ''' <summary>
    ''' Zeroes the sensor
    ''' </summary>
    Sub Zero()

End Interface
