' Adapts a USB power sensor, reached through the rsnrpz driver, to the IUSBSensor and
' IInstrumentIO interfaces, working on channel 1 only. OpenSession must run first. It records
' whether the session is simulated, creates the rsnrpz session when it is not, marks the session
' open and by default runs IdentityQuery, which fills the manufacturer, model, serial and version
' fields. The measurement, averaging, correction and trigger members then pass channelNumber to
' the driver and mostly keep its return code in status. Interface members with no counterpart on
' this sensor throw NotSupportedException, and Dispose closes an open session so the driver
' session is released.
Imports Rendalor.Instrument

<Serializable()> _
Public Class RS_NRP_Z5x
	Implements IUSBSensor

#Region "Constants"
	Protected Const SIMULATION_DEFAULT_STRING_RESPONSE As String = "SIMULATION"
	''' <summary>
	''' Returned by IdentityQuery in simulation mode instead of querying the driver, in the same
	''' comma-separated shape that IdentityQuery builds from real sensor data.
	''' </summary>
	Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rohde&Schwarz,NRP-Z57,12345678,V0.00"
	Protected Const SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20
	Protected Const SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -50
	''' <summary>
	''' Initial value behind SimulationNumericUpperBound; with the lower default of 0.0 it gives a
	''' 0.0 to 1.0 range until a caller changes either bound.
	''' </summary>
	Protected Const SIMULATION_DEFAULT_NUMERIC_RESPONSE_UPPER As Double = 1.0
	Protected Const SIMULATION_DEFAULT_NUMERIC_RESPONSE_LOWER As Double = 0.0
#End Region

#Region "Constructor and Initialization Code "
	''' <summary>
	''' Only stores the resource name. No driver contact happens until OpenSession creates the
	''' rsnrpz session from it.
	''' </summary>
	Public Sub New(ByVal resourceName As String)
		Me._resourceName = resourceName
	End Sub

	''' <summary>
	''' The address becomes the resource name that OpenSession hands to the rsnrpz constructor, so
	''' the resulting state is the same as with the single-argument constructor.
	''' </summary>
	Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
		Me._resourceName = sAddress
	End Sub
#End Region

#Region "Private Variables"
	''' <summary>
	''' Set only by OpenSession. When True, IdentityQuery answers with the constant identity and
	''' CloseSession skips disposing the driver session.
	''' </summary>
	Private _simulationMode As Boolean = False
	Private _simulationStringResponse As String = SIMULATION_DEFAULT_STRING_RESPONSE
	Private _simulationNumericResponseLower As Double = SIMULATION_DEFAULT_NUMERIC_RESPONSE_LOWER
	Private _simulationNumericResponseUpper As Double = SIMULATION_DEFAULT_NUMERIC_RESPONSE_UPPER
	''' <summary>
	''' Driver session created in OpenSession when not simulating; every measurement and
	''' configuration call below goes through it.
	''' </summary>
	Private sensor As rsnrpz
	''' <summary>
	''' Every driver call in this class targets this channel, which starts at 1 and is not
	''' reassigned in this class.
	''' </summary>
	Private channelNumber As Int32 = 1
	Private _resourceName As String
	Private _CancelRequest As Boolean
	''' <summary>
	''' Becomes True once OpenSession has created the driver session (or entered simulation);
	''' Dispose reads it to decide whether CloseSession must run.
	''' </summary>
	Private sessionOpened As Boolean = False
	''' <summary>
	''' Holds the return code of the most recent driver call that assigns it, so each call
	''' overwrites the previous one. Zero is the member that inspects it.
	''' </summary>
	Private status As Int32
	''' <summary>
	''' This and the next three fields are filled by IdentityQuery and exposed through Manufacturer,
	''' ModelNumber, SerialNumber and Version, which can also overwrite them.
	''' </summary>
	Private _manufacturer As String
	Private _modelNumber As String
	Private _serialNumber As String
	Private _version As String
	''' <summary>
	''' Polling deadline for GetChannelReading and Zero, in milliseconds; the default 60000 gives
	''' each of them 60 seconds before they throw a timeout.
	''' </summary>
	Private _timeOutInMilliSec As Int32 = 60000

	''' <summary>
	''' Makes the Dispose pattern idempotent: once True, later Dispose calls do not call
	''' CloseSession again.
	''' </summary>
	Private disposedValue As Boolean
#End Region

#Region "IInstrumentIO Interface Implementation"
	Public Property Address() As String Implements IInstrumentIO.Address
		Get
			Return _resourceName
		End Get
		Set(ByVal value As String)
			' The new value only matters for the next OpenSession, because the resource name is
			' read solely when the rsnrpz session is created.
			_resourceName = value
		End Set
	End Property

	Public Property CancelRequest() As Boolean Implements IInstrumentIO.CancelRequest
		Get
			Return _CancelRequest
		End Get
		Set(ByVal value As Boolean)
			_CancelRequest = value
		End Set
	End Property

	''' <summary>
	''' Like the many members below that throw NotSupportedException, this exists only to satisfy
	''' the interface; callers must not rely on it for this sensor.
	''' </summary>
	Public Sub Clear() Implements IInstrumentIO.Clear
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub CloseSession() Implements IInstrumentIO.CloseSession
		' Releases the driver session; any later sensor call needs a new OpenSession. A
		' simulated session has no driver session.
		If Not _simulationMode Then sensor.Dispose()
	End Sub

	Public Property DefaultBufferSize() As Integer Implements IInstrumentIO.DefaultBufferSize
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Integer)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Property ErrorEventEnabled() As Boolean Implements IInstrumentIO.ErrorEventEnabled
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Boolean)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public ReadOnly Property ESBReceived() As Boolean
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
	End Property

	Public Function ReadSensorCalData() As List(Of String) Implements IUSBSensor.ReadSensorCalData
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function GetDetectorRange() As USBSensor_Base.DetectorRangeSetting Implements IUSBSensor.GetDetectorRange
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function GetOptions() As String Implements IInstrumentIO.GetOptions
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	''' <summary>
	''' return instrument identity 
	''' </summary>
	Public Sub IdentityQuery(ByRef response As String) Implements IInstrumentIO.IdentityQuery
		' Simulation short-circuits before any driver access, so no model, serial or version
		' fields are filled in that mode.
		If _simulationMode Then
			response = SIMULATION_DEFAULT_IDN_RESPONSE
			Return
		End If
		' Capacity 16 matches the buffer length passed to fw_version_check below, so the driver
		' never writes past what the builder reserves.
		Dim versID0 As New System.Text.StringBuilder(16)
		Dim manSB As New System.Text.StringBuilder()
		' chan_info looks up a named property of the channel ("Manufacturer", "Type", "Serial",
		' "MaxFreq", ...) and writes its text into the supplied buffer, whose size is given as the
		' third argument.
		status = sensor.chan_info(channelNumber, "Manufacturer", 500, manSB)
		' Captured before manSB is reused as the start of the response string; reading it after
		' the appends below would include the whole identity line.
		_manufacturer = manSB.ToString()
		'returns a 16 characters long string containing the firmware version of the connected sensor. 
		'The sensor's firmware version is extracted from the sensor's manufacturing test data. If this data is not found or invalid (which should only happen with a faulty sensor), the computed version from all firmware revision strings of the sensor's firmware modules is returned.
		Dim versID1 As New System.Text.StringBuilder(16)
		Dim Revision_Status As Boolean
		status = sensor.fw_version_check(16, versID0, versID1, Revision_Status)
		' Leading zeros are dropped from the version text, for example "00012" becomes "12". The
		' same trimmed text is appended to the response.
		_version = versID0.ToString.TrimStart("0"c)
		Dim typeSB As New System.Text.StringBuilder(128)
		Dim serialSB As New System.Text.StringBuilder(128)
		status = sensor.chan_info(channelNumber, "Type", 100, typeSB)
		_modelNumber = typeSB.ToString
		status = sensor.chan_info(channelNumber, "Serial", 100, serialSB)
		_serialNumber = serialSB.ToString
		' Builds "manufacturer, type, serial, version" by appending to manSB in place, for example
		' "M, T, S, V". This is why _manufacturer was read before this line.
		response = manSB.Append(", ").Append(typeSB.ToString).Append(", ").Append(serialSB.ToString).Append(", ").Append(versID0.ToString.TrimStart("0"c)).ToString
	End Sub

	Public Property InterfaceType() As InstrumentObject.HWInterfaceType Implements IInstrumentIO.InterfaceType
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As InstrumentObject.HWInterfaceType)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Property IOProtocol() As IOProtocol Implements IInstrumentIO.IOProtocol
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As IOProtocol)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	''' <summary>
	''' Reflects sessionOpened as set by OpenSession; Dispose uses the same flag to decide whether
	''' to close the session.
	''' </summary>
	Public ReadOnly Property IsSessionOpen() As Boolean Implements IInstrumentIO.IsSessionOpen
		Get
			Return sessionOpened
		End Get
	End Property

	Public ReadOnly Property LastStatus() As VisaStatusCode Implements IInstrumentIO.LastStatus
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
	End Property

	''' <summary>
	''' instrument manufacturer name
	''' </summary>
	Public Property Manufacturer() As String Implements IInstrumentIO.Manufacturer
		Get
			Return _manufacturer
		End Get
		Set(ByVal value As String)
			_manufacturer = value
		End Set
	End Property

	Public ReadOnly Property MAVReceived() As Boolean
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
	End Property

	Public Property ModelNumber() As String Implements IInstrumentIO.ModelNumber
		Get
			Return _modelNumber
		End Get
		Set(ByVal value As String)
			_modelNumber = value
		End Set
	End Property

	Public ReadOnly Property MaxFrequency As Long
		Get
			' The driver reports the frequency as text, and CLng converts it to a whole number of
			' hertz. Text that is not numeric, including an empty string, makes CLng throw
			' InvalidCastException.
			Dim ret As New System.Text.StringBuilder(100)
			status = sensor.chan_info(channelNumber, "MaxFreq", 100, ret)
			Return CLng(ret.ToString)
		End Get
	End Property

	Public ReadOnly Property MinFrequency As Long
		Get
			' Same conversion as MaxFrequency, using the "MinFreq" key.
			Dim ret As New System.Text.StringBuilder(100)
			status = sensor.chan_info(channelNumber, "MinFreq", 100, ret)
			Return CLng(ret.ToString)
		End Get
	End Property

	''' <summary>
	''' open a session to a device
	''' </summary>
	Public Sub OpenSession(Optional ByVal timeOutValue As Int32 = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True) Implements IInstrumentIO.OpenSession
		' Order matters here. _simulationMode is set first because IdentityQuery reads it, and
		' sessionOpened turns True only after the rsnrpz constructor has returned without
		' throwing.
		Try
			_simulationMode = simulate

			' Send IDQuery to the device; a simulated session opens no driver session
			If Not _simulationMode Then sensor = New rsnrpz(_resourceName, queryDeviceIDN, False)
			' set a flag if connection is successful
			sessionOpened = True
			' set the default value
			CancelRequest = False

			' check and query for device id n
			If (queryDeviceIDN = True) Then
				Dim response As String = String.Empty
				' Done for its side effect of filling the identity fields, which SetCalFactorFreq
				' relies on through ModelNumber; the response text itself is discarded.
				IdentityQuery(response)
			End If

		Catch ex As InstrumentException
			' Driver-level failures are rewrapped with the resource name so the message points at
			' the device that failed to open.
			Dim errorstring As String = " - Check device at address " + _resourceName
			Throw New InstrumentException("Failed to open session" + errorstring, "OpenSession", ex)

		Catch ex As System.InvalidCastException
			' An InvalidCastException gets its own message, while the original exception is kept
			' as the inner exception.
			Throw New InstrumentException("Resource selected must be a message-based session", ex)

		Catch ex As Exception 'Catch all other exceptions
			' Any other failure is reported the same way as an InstrumentException, so callers
			' only need to catch InstrumentException from this method.
			Dim errorstring As String = " - Check device at address " + _resourceName
			Throw New InstrumentException("Failed to open session" + errorstring, "OpenSession", ex)
		End Try
	End Sub

	Public Sub Reset() Implements IInstrumentIO.Reset
		' Resets the channel through the driver; the result code lands in status and is not
		' checked here.
		status = sensor.chan_reset(channelNumber)
	End Sub

	Public ReadOnly Property ResourceLockState() As AccessModes Implements IInstrumentIO.ResourceLockState
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
	End Property

	Public Property SendEndEnabled() As Boolean Implements IInstrumentIO.SendEndEnabled
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Boolean)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Property SuppressEndEnabled() As Boolean Implements IInstrumentIO.SuppressEndEnabled
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Boolean)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Sub SendQueryCommand(ByVal command As String, ByRef responseString As String) Implements IInstrumentIO.SendQueryCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendQueryMAVCommand(ByVal command As String, ByRef responseString As String) Implements IInstrumentIO.SendQueryMAVCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendQueryOPCCommand(ByVal command As String, ByRef responseString As String) Implements IInstrumentIO.SendQueryOPCCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendReadByte(ByRef response() As Byte) Implements IInstrumentIO.SendReadByte
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendReadByte(ByVal numOfBytes As Int32, ByRef response() As Byte) Implements IInstrumentIO.SendReadByte
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendReadCommand(ByRef responseString As String) Implements IInstrumentIO.SendReadCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendWriteByte(ByVal buffer() As Byte, ByVal offset As Int32, ByVal count As Int32) Implements IInstrumentIO.SendWriteByte
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SendWriteCommand(ByVal command As String) Implements IInstrumentIO.SendWriteCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub


	Public Sub SendWriteOPCCommand(ByVal command As String) Implements IInstrumentIO.SendWriteOPCCommand
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub GetAttachedDevice(ByRef tblDUTAttached As System.Data.DataTable) Implements IInstrumentIO.GetAttachedDevice
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Function HasCompoundSN(ByRef compoundSN As String) As Boolean Implements IInstrumentIO.HasCompoundSN
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	''' <summary>
	''' instrument serial number
	''' </summary>
	Public Property SerialNumber() As String Implements IInstrumentIO.SerialNumber
		Get
			Return _serialNumber
		End Get
		Set(ByVal value As String)
			_serialNumber = value
		End Set
	End Property

	Public Sub SetInstrumentTimeout(ByVal timeoutValue As Integer) Implements IInstrumentIO.SetInstrumentTimeout
		'not supported
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Property SimulationBooleanResponse() As Boolean Implements IInstrumentIO.SimulationBooleanResponse
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	Public ReadOnly Property SimulationMode() As Boolean Implements IInstrumentIO.SimulationMode
		Get
			' Reports the mode chosen by the most recent OpenSession; before any OpenSession it is
			' False.
			Return _simulationMode
		End Get
	End Property

	Public Property SimulationNumericLowerBound() As Double Implements IInstrumentIO.SimulationNumericLowerBound
		Get
			' Defaults to 0.0 from SIMULATION_DEFAULT_NUMERIC_RESPONSE_LOWER.
			Return _simulationNumericResponseLower
		End Get
		Set(ByVal value As Double)
			_simulationNumericResponseLower = value
		End Set
	End Property

	Public Property SimulationNumericUpperBound() As Double Implements IInstrumentIO.SimulationNumericUpperBound
		Get
			' Defaults to 1.0 from SIMULATION_DEFAULT_NUMERIC_RESPONSE_UPPER.
			Return _simulationNumericResponseUpper
		End Get
		Set(ByVal value As Double)
			_simulationNumericResponseUpper = value
		End Set
	End Property

	Public Property SimulationStringResponse() As String Implements IInstrumentIO.SimulationStringResponse
		Get
			' Defaults to the SIMULATION_DEFAULT_STRING_RESPONSE text.
			Return _simulationStringResponse
		End Get
		Set(ByVal value As String)
			_simulationStringResponse = value
		End Set
	End Property

	Public ReadOnly Property SRQReceived() As Boolean
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
	End Property

	Public Property StatusEventEnabled() As Boolean Implements IInstrumentIO.StatusEventEnabled
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Boolean)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Property TerminationCharacter() As Byte Implements IInstrumentIO.TerminationCharacter
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Byte)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	Public Property TerminationCharacterEnabled() As Boolean Implements IInstrumentIO.TerminationCharacterEnabled
		Get
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Get
		Set(ByVal value As Boolean)
			Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
		End Set
	End Property

	''' <summary>
	''' timeout in msecs
	''' </summary>
	Public Property Timeout() As Integer Implements IInstrumentIO.Timeout
		Get
			Return _timeOutInMilliSec
		End Get
		Set(ByVal value As Integer)
			' GetChannelReading and Zero compute their deadline from this value when they start,
			' so a change affects only calls made afterwards.
			_timeOutInMilliSec = value
		End Set
	End Property

	''' <summary>
	''' instrument firmware version
	''' </summary>
	Public Property Version() As String Implements IInstrumentIO.Version
		Get
			Return _version
		End Get
		Set(ByVal value As String)
			_version = value
		End Set
	End Property

#End Region

#Region "IUsbSensor Methods"

	''' <summary>
	''' Get Aperture Time
	''' </summary>
	Public Function GetApertureTime() As Double
		Dim ApertureTimeInSec As Double
		' The driver reports the aperture in seconds.
		status = sensor.chan_getContAvAperture(channelNumber, ApertureTimeInSec)
		' Converts to milliseconds and then rounds with Math.Round's default to-even rule. For
		' example, 0.0205 s becomes 20.5 ms and returns 20, so readings lose sub-millisecond
		' detail.
		ApertureTimeInSec = ApertureTimeInSec * 1000
		Return Math.Round(ApertureTimeInSec)
	End Function

	''' <summary>
	''' Get Auto Averaging Mode
	''' </summary>
	Public Function GetAutoAveragingMode() As Boolean
		Dim getMode As Boolean
		' Reads back the flag that SetAutoAveragingMode writes through avg_setAutoEnabled.
		status = sensor.avg_getAutoEnabled(channelNumber, getMode)
		Return getMode
	End Function

	Public Function GetAveragingType() As USBSensor_Base.AveragingType
		Dim getFilterMode As Int32
		status = sensor.avg_getTerminalControl(channelNumber, getFilterMode)
		' The driver codes follow the same mapping that SetAveraging writes: 0 is MOVING and 1 is
		' REPEAT. Any other code raises an InstrumentException rather than guessing.
		If getFilterMode = 0 Then
			Return USBSensor_Base.AveragingType.MOVING
		ElseIf getFilterMode = 1 Then
			Return USBSensor_Base.AveragingType.REPEAT
		Else
			Throw New InstrumentException("Invalid response received in GetAveragingType method!")
		End If
	End Function

	Public Function GetAveragingCount() As Int32
		Dim getAvgCount As Int32 = -1
		' Returns the count the driver reports for the channel, the same value SetAveraging writes
		' with avg_setCount.
		status = sensor.avg_getCount(channelNumber, getAvgCount)
		Return getAvgCount
	End Function

	Public Function GetCalFactorFreq() As Long Implements IUSBSensor.GetCalFactorFreq
		Dim calFreq As Double
		' The driver keeps the correction frequency as a Double in hertz. CLng rounds it to the
		' nearest whole hertz, with halves going to the even neighbour.
		status = sensor.chan_getCorrectionFrequency(channelNumber, calFreq)
		Return CLng(calFreq)
	End Function

	Public Function GetChannelReading() As Decimal Implements IUSBSensor.GetChannelReading
		Dim returnPwr As Double
		Dim pwrReading As Double
		' Starts a measurement. Its result code is not kept in status, so only the completion poll
		' below shows whether the measurement ran.
		sensor.chans_initiate()
		Dim MeasurementComplete As Boolean
		Dim Start_Time As System.DateTime = System.DateTime.Now
		' The deadline is the start time plus the timeout; the default 60000 ms gives 60 seconds.
		Dim Expiration_Time As DateTime = Start_Time.AddSeconds(_timeOutInMilliSec / 1000)
		' Polls about every millisecond until the driver reports completion or the deadline
		' passes. Start_Time is reused to hold the current time for the comparison.
		Do
			sensor.chan_isMeasurementComplete(1, MeasurementComplete)
			System.Threading.Thread.Sleep(1)
			Start_Time = System.DateTime.Now
		Loop While (Not MeasurementComplete) And (Start_Time.CompareTo(Expiration_Time) < 0)
		If MeasurementComplete Then
			' The driver returns linear power in watts, and the next step converts it to dBm as
			' 10·log10(|P|·1000): 0.001 W gives 0 dBm and 1e-6 W gives -30 dBm. A reading of
			' exactly 0 W yields negative infinity, which Convert.ToDecimal rejects with an
			' OverflowException.
			sensor.meass_fetchMeasurement(channelNumber, pwrReading)
			'Convert from linear to dBm
			returnPwr = (10 * Math.Log(Math.Abs(pwrReading) * 1000)) / Math.Log(10)
		Else
			' Reached only when the deadline passes without completion, so no fetch is attempted
			' on an unfinished measurement.
			Throw New InstrumentTimeoutException("Measurement Timeout Occured", "GetChannelReading")
		End If

		' Rounds to two decimals using Decimal rounding to even, for example -30.005 becomes
		' -30.00.
		Return Math.Round(System.Convert.ToDecimal(returnPwr), 2)
	End Function

	Public Function GetCwDutyCycle() As Double Implements IUSBSensor.GetCwDutyCycle
		Dim dtyCycle As Double
		' Returns the duty cycle on the same scale that SetCwDutyCycle accepts, 0.001 to 99.999.
		status = sensor.corr_getDutyCycle(channelNumber, dtyCycle)
		Return dtyCycle
	End Function

	Public Function GetDetectorVoltage(detectorType As USBSensor_Base.DetectorPowerSetting) As Double Implements IUSBSensor.GetDetectorVoltage
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function GetDeviceInfo(ByVal partDescription As String) As String Implements IUSBSensor.GetDeviceInfo
		Dim deviceInfo As New System.Text.StringBuilder(100)
		' partDescription is passed straight through as the chan_info key, for example "Type" or
		' "Serial" as IdentityQuery uses. Text longer than the 100-character buffer size given to
		' the driver cannot be returned whole.
		status = sensor.chan_info(channelNumber, partDescription, 100, deviceInfo)
		Return deviceInfo.ToString
	End Function

	Public Function GetGatePowers(Optional ByRef avgPower As Double = -999, Optional ByRef peakPower As Double = -999, Optional ByRef minPower As Double = -999, Optional ByRef crestPower As Double = -999) As Boolean Implements IUSBSensor.GetGatePowers
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function GetSensorTemperature() As Double Implements IUSBSensor.GetSensorTemperature
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function ReadSensorBuffer() As String Implements IUSBSensor.ReadSensorBuffer
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function ReadSensorBuffer(ByVal numOfAveraging As Integer) As String Implements IUSBSensor.ReadSensorBuffer
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Sub SetApertureTime(apertureTimeInMs As Double) Implements IUSBSensor.SetApertureTime
		apertureTimeInMs = apertureTimeInMs / 1000
		status = sensor.chan_setContAvAperture(channelNumber, apertureTimeInMs)
	End Sub

	Public Sub SetAutoAveragingMode(autoAvgMode As USBSensor_Base.AutoAveragingMode) Implements IUSBSensor.SetAutoAveragingMode
		Dim atoAvgMode As Boolean

		' Only _OFF and _ON map to a driver flag. Any other value cast into the enum is rejected
		' before the driver is called.
		Select Case autoAvgMode
			Case USBSensor_Base.AutoAveragingMode._OFF
				atoAvgMode = False
			Case USBSensor_Base.AutoAveragingMode._ON
				atoAvgMode = True
			Case Else
				' In VB, & turns the enum into its numeric value, so the message shows the number,
				' for example "7 is not a member...".
				Throw New ArgumentException(autoAvgMode & " is not a member of the AutoAveragingMode enumeration.", "autoAvgMode")
		End Select

		status = sensor.avg_setAutoEnabled(channelNumber, atoAvgMode)
	End Sub

	Public Sub SetAutoAveragingResolution(ByVal avgRes As USBSensor_Base.AveragingResolution) Implements IUSBSensor.SetAutoAveragingResolution
		Dim autoAvgRes As Int32

		' Maps the resolution choice to the driver's index: _1 to 1, _0_1 to 2 and _0_01 to 3.
		' Other values throw before the driver is touched.
		Select Case avgRes
			Case USBSensor_Base.AveragingResolution._1
				autoAvgRes = 1
			Case USBSensor_Base.AveragingResolution._0_1
				autoAvgRes = 2
			Case USBSensor_Base.AveragingResolution._0_01
				autoAvgRes = 3
			Case Else
				Throw New ArgumentException(avgRes & " is not a member of the AveragingResolution enumeration.", "avgRes")
		End Select

		status = sensor.avg_setAutoResolution(channelNumber, autoAvgRes)
	End Sub

	Public Sub SetAveraging(avgType As USBSensor_Base.AveragingType, avgValue As Integer) Implements IUSBSensor.SetAveraging
		Dim setMode As Int32

		' Uses the same code mapping that GetAveragingType reads back: MOVING is 0 and REPEAT is
		' 1.
		Select Case avgType
			Case USBSensor_Base.AveragingType.MOVING
				setMode = 0
			Case USBSensor_Base.AveragingType.REPEAT
				setMode = 1
			Case Else
				Throw New ArgumentException(avgType & " is not a member of the AveragingType enumeration.", "avgType")
		End Select

		' Sets the terminal control, then the count, then enables averaging. As a result averaging
		' is always on after this call, even if SetAveragingState had switched it off earlier.
		status = sensor.avg_setTerminalControl(channelNumber, setMode)
		status = sensor.avg_setCount(channelNumber, avgValue)
		status = sensor.avg_setEnabled(channelNumber, True)
	End Sub

	Public Sub SetAveragingState(state As InstrumentObject.State)
		Dim avgState As Boolean

		' Only State._ON enables averaging; every other State value disables it.
		Select Case state
			Case InstrumentObject.State._ON
				avgState = True
			Case Else
				avgState = False
		End Select
		status = sensor.avg_setEnabled(channelNumber, avgState)
	End Sub

	Public Sub SetCalFactorFreq(frequencyInHz As Long) Implements IUSBSensor.SetCalFactorFreq
		' For the NRP67T model, frequencies above 67 GHz up to and including 70 GHz are clamped to
		' 67 GHz. For example, 68e9 and 70e9 both send 67e9, while 70.5e9 is sent unchanged.
		' ModelNumber is filled only by IdentityQuery or by a caller, so without it the clamp
		' never applies.
		If ModelNumber = "NRP67T" And frequencyInHz > 67000000000 And frequencyInHz <= 70000000000 Then
			status = sensor.chan_setCorrectionFrequency(channelNumber, 67000000000.0)
		Else
			' The Long value in hertz is widened to the Double the driver expects.
			status = sensor.chan_setCorrectionFrequency(channelNumber, frequencyInHz)
		End If
	End Sub

	Public Sub SetCwDutyCycle(dutyCycle As Double) Implements IUSBSensor.SetCwDutyCycle
		' The accepted range is inclusive: 0.001 and 99.999 pass, while 0.0005 and 100 throw
		' ArgumentException before the driver is called.
		If dutyCycle < 0.001 Or dutyCycle > 99.999 Then
			Throw New ArgumentException("Valid value for dutyCycle is between 0.001 and 99.999!", "dutyCycle")
		End If

		status = sensor.corr_setDutyCycle(channelNumber, dutyCycle)
	End Sub

	Public Sub SetGateEnable(enable As Boolean) Implements IUSBSensor.SetGateEnable
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetGateParameters(Optional gateStart As String = "*", Optional gateEnd As String = "*", Optional fenceStart As String = "*", Optional fenceEnd As String = "*") Implements IUSBSensor.SetGateParameters
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetOffsetAveraging(avgValue As Integer) Implements IUSBSensor.SetOffsetAveraging
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetDetectorRange(powerRange As USBSensor_Base.DetectorRangeSetting) Implements IUSBSensor.SetDetectorRange
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetOperationMode(mode As USBSensor_Base.OperationMode) Implements IUSBSensor.SetOperationMode
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetScopeParameters(Optional captureTime As String = "*", Optional numOfPoints As String = "*") Implements IUSBSensor.SetScopeParameters
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetTriggerArmingState(ByVal armType As USBSensor_Base.ArmType) Implements IUSBSensor.SetTriggerArmingState
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetTriggerDelay(delayInMilliSec As Double) Implements IUSBSensor.SetTriggerDelay
		' Converts milliseconds to the seconds the driver expects, so 5 ms becomes 0.005 s.
		status = sensor.trigger_setDelay(channelNumber, delayInMilliSec / 1000)
	End Sub

	Public Sub SetTriggerEdge(edgeType As Int32) Implements IUSBSensor.SetTriggerEdge
		' edgeType is handed to the driver's slope setting unchanged, so callers must use the
		' driver's own numeric slope codes.
		status = sensor.trigger_setSlope(channelNumber, edgeType)
	End Sub

	Public Sub SetTriggerLevel(levelInWatt As Double) Implements IUSBSensor.SetTriggerLevel
		' The level is passed in linear watts, unlike GetChannelReading, which reports in dBm.
		status = sensor.trigger_setLevel(channelNumber, levelInWatt)
	End Sub

	Public Sub SetTriggerNoiseImmunityFactor(noise As Int32) Implements IUSBSensor.SetTriggerNoiseImmunityFactor
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Sub

	Public Sub SetTriggerSource(source As USBSensor_Base.TriggerSource) Implements IUSBSensor.SetTriggerSource
		Dim setSource As Int32
		' Maps the trigger source to driver codes: CONTINUOUS is 3, EXTERNAL is 1 and INTERNAL is
		' 4. Other values throw ArgumentException.
		Select Case source
			Case USBSensor_Base.TriggerSource.CONTINUOUS
				setSource = 3
			Case USBSensor_Base.TriggerSource.EXTERNAL
				setSource = 1
			Case USBSensor_Base.TriggerSource.INTERNAL
				setSource = 4
			Case Else
				Throw New ArgumentException(source & " is not a member of the TriggerSource enumeration.", "source")
		End Select
		status = sensor.trigger_setSource(channelNumber, setSource)
	End Sub

	Public Function TriggerImmediate() As Decimal Implements IUSBSensor.TriggerImmediate
		' Forces an immediate trigger on the channel; the driver's result code is kept in status.
		status = sensor.trigger_immediate(channelNumber)
	End Function

	Public Sub Zero() Implements IUSBSensor.Zero
		' Starts zeroing and checks once for completion right away, then polls once per second
		' until zeroing completes or the timeout expires.
		status = sensor.chan_zero(channelNumber)
		Dim ZeroComplete As Boolean = False
		status = sensor.chan_isZeroComplete(channelNumber, ZeroComplete)
		Dim Expiration_Time As DateTime = DateTime.Now.AddSeconds(_timeOutInMilliSec / 1000)
		While (Not ZeroComplete And Date.Now.CompareTo(Expiration_Time) < 0)
			System.Threading.Thread.Sleep(1000)
			status = sensor.chan_isZeroComplete(channelNumber, ZeroComplete)
		End While
		' The timeout is reported first. A failed status is only checked once zeroing has
		' completed.
		If Not ZeroComplete Then
			Throw New InstrumentTimeoutException("Timeout expired while zeroing the Power Sensor!")
		End If
		' At this point status holds the result of the last chan_isZeroComplete call, so any
		' non-zero code is treated as a failed zero.
		If status <> 0 Then
			Throw New InstrumentException("Zeroing failed!")
		End If
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Protected Overridable Overloads Sub Dispose(disposing As Boolean)
		' Guarded by disposedValue, so CloseSession runs at most once even if Dispose is called
		' repeatedly.
		If Not Me.disposedValue Then
			' As InstrumentObject does, an open session is closed, so the driver session is released.
			If disposing AndAlso sessionOpened Then CloseSession()
		End If
		' Set even when disposing is False, so a later explicit Dispose does nothing.
		Me.disposedValue = True
	End Sub

	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		System.GC.SuppressFinalize(Me)
	End Sub


	Public Function WriteSensorFactoryCalData(calData As List(Of String)) As Boolean Implements IUSBSensor.WriteSensorFactoryCalData
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function WriteSensorUserCalData(calData As List(Of String)) As Boolean Implements IUSBSensor.WriteSensorUserCalData
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function

	Public Function UpdateSensorCalDateInfo(sensorExternalSN As String, calDate As Date) As Boolean Implements IUSBSensor.UpdateSensorCalDateInfo
		Throw New NotSupportedException("Unsupported method in Rohde and Schwarz NRP-Z5x sensor.")
	End Function
#End Region


End Class
