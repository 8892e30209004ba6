Imports System
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection


''' <summary>
''' This is a driver for one signal generator session. Limits and options are known only after
''' OpenSession, and each setter writes through the status-checked Write.
''' </summary>
<Serializable()> _
Public Class Rendalor_MG3690x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator

#Region " PRIVATE MEMBERS"

    'The following standard English Language commands are based off of the "User's Guide".
    Private SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MG3695B,12345678,V0.00"
    ''' <summary>
    ''' This 100 ms value is both the settle time after many commands and the poll interval in
    ''' CalWait. Changing it also changes how many polls fit in a CalWait timeout.
    ''' </summary>
    Protected Const EMPIRICAL_DELAY As Integer = 100
    'Some options affect range checks on other devices.
    Private instrumentPropertiesAreKnown As Boolean = False
    Private hasHETDC As Boolean = False
    Private hasDigitalDC As Boolean = False
    Private hasDDS As Boolean = False
    Private highPowerOpt As Boolean = False
    Private hasStepAtten As Boolean = False
    ''' <summary>
    ''' Nothing gives 0 for these numeric fields. They hold real limits only once
    ''' instrumentPropertiesAreKnown is True.
    ''' </summary>
    Private maxFreq As Decimal = Nothing
    Private minFreq As Decimal = Nothing
    Private ratedPower As Double = Nothing
    Private ignoreUnleveledException As Boolean = False
    Private csb As Boolean = True
    Private currentPulseModulationSource As String

#End Region

#Region " PROTECTED MEMBERS"
    Protected Const CMD_FREQ As String = "CF0"
    Protected Const CMD_POWER As String = "L0"
    Protected Const CMD_RF_OUTPUT_STATE As String = "RF"

#End Region

#Region " CONSTRUCTORS"
    'HW Interface constructors
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
        Me.InitializeForSimulation()
    End Sub
    'VISA Resource name constructor
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        Me.InitializeForSimulation()
    End Sub

#End Region

#Region " METHODS"
    Protected Overrides Sub InitializeForSimulation()
    End Sub
    ''' <summary>
    ''' Return true if instrument has HET down converter.  Before HET may be turned ON, its power supply must be switched on also.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasHETDownConverter() As Boolean
        Get
            ' The option getters throw until OpenSession has read the options, so call them
            ' only on an opened session.
            If instrumentPropertiesAreKnown Then
                Return Me.hasHETDC
            End If
            Throw New InstrumentException("HET Down Converter property queried before a session was opened.")
        End Get
    End Property
    ''' <summary>
    ''' Return true if instrument has Digital down converter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasDigitalDownConverter() As Boolean
        Get
            If instrumentPropertiesAreKnown Then
                Return Me.hasDigitalDC
            End If
            Throw New InstrumentException("Digital Down Converter property queried before a session was opened.")
        End Get
    End Property
    ''' <summary>
    ''' Return true if the instrument has option 22 (DDS).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasDirectDigitalSynthesis() As Boolean
        Get
            If instrumentPropertiesAreKnown Then
                Return Me.hasDDS
            End If
            Throw New InstrumentException("Direct Digital Synthesis property queried before a session was opened.")
        End Get
    End Property
#Region " ISignalGenerator_Base Properties & Methods "
    Public Overrides ReadOnly Property MaxFrequency() As Decimal
        Get
            If instrumentPropertiesAreKnown Then
                Return maxFreq
            End If
            Throw New InstrumentException("Max frequency property queried before a session was opened.")
        End Get
    End Property
    Public Overrides ReadOnly Property MinFrequency() As Decimal
        Get
            If instrumentPropertiesAreKnown Then
                Return minFreq
            End If
            Throw New InstrumentException("Min frequency property queried before a session was opened.")
        End Get
    End Property
    Public Overrides ReadOnly Property RatedOutputPower() As Double
        Get
            If instrumentPropertiesAreKnown Then
                Return ratedPower
            End If
            Throw New InstrumentException("Rated power property queried before a session was opened.")
        End Get
    End Property
    Public Overrides Property IgnoreRFUnleveled() As Boolean
        Get
            Return ignoreUnleveledException
        End Get
        Set(ByVal value As Boolean)
            ' Only the status check in Write honours this flag. IsRFOutputUnleveled still
            ' reports the unleveled bit.
            ignoreUnleveledException = value
        End Set
    End Property
    ''' <summary>
    ''' Use this bit to speed up i/o in automatics systems.  Once calibration is complete,
    ''' set this to false for quicker throughput.  Only when setting critical instrumet
    ''' values, should checkStatusByte equal true.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides Property CheckStatusByte() As Boolean
        Get
            Return csb
        End Get
        Set(ByVal value As Boolean)
            csb = value
        End Set
    End Property
    Public Overrides Sub IdentityQuery(ByRef response As String)
        If Me.SimulationMode Then response = Me.SIMULATION_DEFAULT_IDN_RESPONSE Else MyBase.IdentityQuery(response)
    End Sub
    Public Overrides Sub Reset()
        Me.Write("RST")
        ' The 500 ms pauses after reset and RF on/off give the output time to settle before
        ' the next command.
        Thread.Sleep(500)
    End Sub
    Public Overrides Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' The unit mnemonic is the upper-cased enum member name cut to its first two letters.
        ' Renaming FrequencyUnit members therefore changes the command text sent.
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim commandToWrite As String = Convert.ToString(frequency, System.Globalization.CultureInfo.InvariantCulture) & " " & tempUnit

        ' Frequencies below 100 kHz, measured in Hz after unit conversion, are written to
        ' parameter CF1 instead of CF0. For example, 50 kHz goes to CF1 and 100 kHz to CF0.
        If ConvertToHertz(frequency, unit) < 100000 Then
            commandToWrite = "CF1 " & commandToWrite
        Else
            commandToWrite = "CF0 " & commandToWrite
        End If
        Me.Write(commandToWrite)
    End Sub
    ''' <summary>
    ''' Set the power immediately.
    ''' </summary>
    ''' <param name="powerInDBm"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetPower(ByVal powerInDBm As Double)
        Me.Write(Rendalor_MG3690x.CMD_POWER & " " & Convert.ToString(powerInDBm, System.Globalization.CultureInfo.InvariantCulture) & " " & "DM")
    End Sub

    ''' <summary>
    ''' Get available output modulation options.<para/>
    ''' Returns a string of options (i.e 1,2,3,4,5,6) 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetOptions() As String
        Dim response As String = String.Empty
        Query("OO", response)
        Return response
    End Function
    Public Overrides Sub SetRFOutputOn()
        Me.Write("RF1")
        Thread.Sleep(500)
    End Sub
    Public Overrides Sub SetRFOutputOff()
        Me.Write("RF0")
        Thread.Sleep(500)
    End Sub
    Public Overrides Sub SetPulseModulationSource(ByVal pulseSource As PulseModulationSource)
        Dim localCommand As String = String.Empty
        Select Case pulseSource
            ' Both internal sources map to IP and both external ones to XP. Choosing a source
            ' sends the same command that SetPulseModulationState uses to switch pulse on.
            Case PulseModulationSource.INTernal1, PulseModulationSource.INTernal2
                localCommand = "IP"
                Me.currentPulseModulationSource = "INT"
            Case PulseModulationSource.EXTernal1, PulseModulationSource.EXTernal2
                localCommand = "XP"
                Me.currentPulseModulationSource = "EXT"
            Case Else
                Throw New InstrumentException("Invalid 'PulseModulationSource' argument (" & pulseSource.ToString & ") " & _
                                            "in " & MethodBase.GetCurrentMethod.Name, localCommand)
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    Public Overrides Sub SetPulseModulationPolarity(ByVal polarity As PulseModulationPolarity)
        Dim localCommand As String = String.Empty
        ' Every polarity other than NORmal writes EP0.
        If polarity = PulseModulationPolarity.NORmal Then
            localCommand = "EP1"
        Else
            localCommand = "EP0"
        End If
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Set the state of pulse modulation to ON or OFF.<para/>
    ''' This command works on internal and external modulation.<para/>
    ''' Note:  Internal pulse modulation overrides the external pulse modulation signal.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetPulseModulationState(ByVal state As State)
        Dim localCommand As String = String.Empty
        If state = State._ON Then
            ' Pulse ON needs a source recorded earlier by SetPulseModulationSource,
            ' SetInternalPulseModulationState or SetExternalPulseModulationState. Until then
            ' the field is Nothing and this throws. OFF always sends P0, whatever the source.
            If Me.currentPulseModulationSource = "INT" Then
                localCommand = "IP"
            ElseIf Me.currentPulseModulationSource = "EXT" Then
                localCommand = "XP"
            Else
                Throw New InstrumentException("Invalid 'currentPulseModulationSource' value (" & currentPulseModulationSource & ") " & _
                        "in " & MethodBase.GetCurrentMethod.Name, localCommand)
            End If
        Else
            localCommand = "P0"
        End If
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    Public Overrides Function GetPulseModulationState() As State
        Throw New NotSupportedException("Unsupported method in Rendalor MG3690x class.")
    End Function
    ''' <summary>
    ''' Determine whether any Rendalor Signal Generators are unleveled.<para/> 
    ''' If so return true.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsRFOutputUnleveled() As Boolean
        ' The base Write is used here so that no CSB is sent first. Bit 4 of the returned byte
        ' is the same unleveled bit that the status check in Write tests.
        MyBase.Write("OES") 'Not Checking for Priority SRQ with OES
        Dim readStatusByte(0) As Byte
        ReadByte(readStatusByte)
        Dim val As Integer = readStatusByte(0) And 4
        Return CBool(val)
    End Function
    ''' <summary>
    ''' Open an instrument session.  Then call Get_Options followed by SetOptions.
    ''' </summary>
    ''' <param name="timeOutValue">Defines how long a GPIB write can be outstanding before GPIB error.</param>
    ''' <param name="simulate">Determines if I/O should be issued simulation arguments.</param>
    ''' <param name="queryDeviceIDN">Determines if instrument checks IDN against a list of known idn's</param>
    ''' <remarks></remarks>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, _
                                     Optional ByVal simulate As Boolean = False, _
                                     Optional ByVal queryDeviceIDN As Boolean = True, _
                                     Optional ByVal queryDeviceOPC As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, _
                           queryDeviceOPC)

        Try
            ' The option list is wrapped in commas so each test matches a whole option number.
            ' For a reply "1,2,22" the text becomes ",1,2,22,", which contains ",2," and
            ' ",22,". A bare Contains("2") would also match 22, 12 or 15.
            Dim opts As String = "," & Me.GetOptions & ","
            hasStepAtten = opts.Contains(",2,")
            hasDigitalDC = opts.Contains(",4,")
            hasHETDC = opts.Contains(",5,")
            hasDDS = opts.Contains(",22,")
            highPowerOpt = opts.Contains(",15,")

            'For max frequency range
            'Return the instrument options available.
            Dim response As String = String.Empty
            Me.Query("OI", response)

            ' The limits below are cut from fixed 1-based character positions in the OI reply.
            ' Power is taken from characters 21-24, and the GHz maximum from characters 10-14,
            ' multiplied by 1e9. Any reply whose layout shifts those columns fails to convert,
            ' and the failure is rethrown as InstrumentException below.
            If String.IsNullOrEmpty(response) Then
                Throw New ArgumentException("Did not receive any response after OI Query to the Signal Generator. Please Check your cables or instrument.")
            Else
                'Option power management low : L
                'high: H
                'MG3690B,POW,MAX3G,COL:L,7,6GHz,87 dBc/Hz at 20kHz offset,MAX20DBM,,,,--,,,,,,,,,,,,,,

                ratedPower = Convert.ToDouble(Mid(response, 21, 4))

                'Maximum frequency
                'Convert giga to standard form
                maxFreq = Convert.ToDouble(Convert.ToDecimal(Mid(response, 10, 5))) * 1000000000

            End If

            '************************************
            'For minimum frequency range
            If opts.Contains(",22,") Then
                ' Option 22 is tested first, so DDS sets the minimum to 0.1 Hz even when
                ' option 4 or 5 is also present. With none of 22, 4 or 5 the minimum is 2 GHz.
                minFreq = 0.1
            ElseIf opts.Contains(",4,") Then
                'Don't set outputs below 8 MHz *** Contact Rendalor support for more information regarding this limitation; some sig gens do not have this limitation.
                minFreq = 8000000
            ElseIf opts.Contains(",5,") Then
                'Don't set HET outputs below 8 MHz (the IF frequency of the HET DC)
                minFreq = 8000000
            Else
                'Contact Rendalor support for more information regarding typical frequency ranges.
                minFreq = 2.0e+9
            End If  'if 22... else if 4... else if 5... else ...

            '************************************
            Me.instrumentPropertiesAreKnown = True

        Catch ex As Exception
            ' instrumentPropertiesAreKnown is set only at the end of the try block. Any
            ' failure in the option or OI parsing therefore leaves it unchanged, and on a
            ' first open the limit properties keep throwing.
            Throw New InstrumentException("Exception occured when getting device properties.", ex)
        End Try
    End Sub
#End Region ' END OF ISignalGenerator_Base Properties & Methods

    ''' <summary>
    ''' Set the language type of Rendalor_MG3690x.
    ''' </summary>
    ''' <param name="languageType"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetLanguageType(ByVal languageType As LanguageType)
        Dim argument As String = String.Empty
        Select Case languageType
            Case LanguageType.SCPI
                argument = "SCPI"
            Case LanguageType.NATIVE
                argument = "NATIVE"
            Case LanguageType.TMSL
                argument = "TMSL"
        End Select
        Write("SYST:LANG " & ControlChars.Quote & argument & ControlChars.Quote)
        Thread.Sleep(200)
    End Sub
    Public Overrides Sub SetRFStateAtReset(ByVal onOff As State)
        Dim argument As String = String.Empty
        ' OFF writes RO1 and ON writes RO0. Any other State leaves the argument empty and
        ' sends a bare "RO".
        Select Case onOff
            Case State.OFF
                argument = "1"
            Case State._ON
                argument = "0"
        End Select
        Me.Write("RO" & argument.ToString)
        Thread.Sleep(50)
    End Sub
    ''' <summary>
    ''' Set Power according to the Parameter Number.
    ''' </summary>
    ''' <param name="parameterNumber">Parameter Number can be from 0 to 9.<para/>
    ''' Check the Rendalor user manual for details.</param>
    ''' <param name="powerInDBm">The expected power level.</param>
    ''' <remarks></remarks>
    Public Overloads Sub SetPower(ByVal parameterNumber As ParameterNumber, _
                                  ByVal powerInDBm As Double)
        ' For example, ParameterNumber._2 with -10 writes "L2 -10 DB".
        Me.Write("L" & parameterNumber & " " & Convert.ToString(powerInDBm, System.Globalization.CultureInfo.InvariantCulture) & " " & "DB")

        Thread.Sleep(50)
    End Sub
    ''' <summary>
    ''' Sets the level in DAC vlaue. Refer to the Operational Manual for more info on DAC values.
    ''' </summary>
    ''' <param name="parameterNumber">Parameter Number can be from 0 to 9.<para/>
    ''' Check the Rendalor user manual for details.</param>
    ''' <param name="powerInDAC">Given in DAC value (not dBm).</param>
    ''' <remarks></remarks>
    Public Sub SetPowerDAC(ByVal parameterNumber As ParameterNumber, _
                                  ByVal powerInDAC As Double)
        Me.Write("L" & parameterNumber & " " & Convert.ToString(powerInDAC) & " " & "SPS")

        Thread.Sleep(50)
    End Sub
    ''' <summary>
    ''' Get the power in dBm
    ''' </summary>
    ''' <param name="parameterNumber"></param>
    ''' <returns>Power in dBm</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPower(ByVal parameterNumber As ParameterNumber) As Double
        Dim response As String = String.Empty
        ' The reply must convert to Double, or a FormatException reaches the caller.
        Me.Query("OL" & parameterNumber, response)

        Return Convert.ToDouble(response)
    End Function
    ''' <summary>
    ''' Set ALC ON/OFF.
    ''' </summary>
    ''' <param name="mode">Can be ON or OFF</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetOutputLevelingMode(ByVal mode As LevelingMode)
        Dim command As String = ""
        Select Case mode
            Case LevelingMode.Internal
                command = "IL1"
            Case LevelingMode.ExternalDetector
                command = "DL1"
            Case LevelingMode.PowerMeter
                command = "PL1"
            Case LevelingMode.FixedGain
                command = "LV0"
            Case LevelingMode.AutoFixedGain
                command = "LV1"
        End Select
        ' A LevelingMode value not listed above leaves the command empty, and the empty string
        ' is still written.
        Me.Write(command)
        Thread.Sleep(50)
    End Sub
    Public Overloads Sub SetFreq(ByVal parameterNumber As ParameterNumber, _
                                 ByVal frequency As Decimal, _
                                 Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        ' Concatenating an enum with & inserts its numeric value, not its name. For example,
        ' ParameterNumber._3 with 2.5 GHz gives "CF3 2.5 GI" plus the unit letters.
        Dim commandToWrite As String = "CF" & parameterNumber & " " & Convert.ToString(frequency, System.Globalization.CultureInfo.InvariantCulture) & " " & tempUnit

        Me.Write(commandToWrite)

        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Use this function to route the step attenuator to the IOUT connector on the 
    ''' instrument front panel, rather than passing RF energy through the step attenuator to RFOUT.<para/>
    ''' This is required when using step attenuator with an external power amplifier.
    ''' </summary>
    ''' <param name="attenState"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetStepAttenuatorCouplingState(ByVal attenState As State)
        'Alternate method to ON 0| OFF 1 
        If attenState = State._ON Then
            Me.Write("AT0")
        Else
            Me.Write("AT1")
        End If
    End Sub
    ''' <summary>
    ''' By using the LV0 command, the output power as well as ALC will be turned off. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetLevelingOff()
        ' LV0 is the same command SetOutputLevelingMode sends for FixedGain.
        Me.Write("LV0")
    End Sub
    ''' <summary>
    ''' Equivalent to SetFreq(FrequencyParameter.F1, frq, unit)
    ''' </summary>
    ''' <param name="frequency"></param>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetF1(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim commandToWrite As String = Convert.ToString(frequency) & " " & tempUnit

        commandToWrite = "F1 " & commandToWrite

        Me.Write(commandToWrite)
    End Sub
    ''' <summary>
    ''' Equivalent to SetFreq(FrequencyParameter.F2, frq, unit)
    ''' </summary>
    ''' <param name="frequency"></param>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetF2(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim commandToWrite As String = Convert.ToString(frequency) & " " & tempUnit

        commandToWrite = "F2 " & commandToWrite

        Me.Write(commandToWrite)
    End Sub
    Public Overridable Sub SetSweepDwellTime(ByVal milliSecond As String)
        Dim strCmd As String = "SDT " & milliSecond & " MS"
        Me.Write(strCmd)
    End Sub
    Public Overridable Sub SetNumberOfSteps(ByVal stepSize As String)
        Dim strCmd As String = "SNS " & stepSize & " SPS"
        Me.Write(strCmd)
    End Sub
    Public Overridable Sub SetSweepRange(ByVal sweepRange As SweepRange)
        Dim strCmd As String = String.Empty
        Select Case sweepRange
            Case sweepRange.F1toF2
                strCmd = "SF1"
            Case sweepRange.F3toF4
                strCmd = "SF3"
            Case sweepRange.FULL
                strCmd = "FUL"
        End Select
        Me.Write(strCmd)
    End Sub
    Public Overridable Sub SetStepSweep(ByVal stepSweepType As StepSweepType)
        Dim strCmd As String = String.Empty
        Select Case stepSweepType
            Case stepSweepType.Linear
                strCmd = "SSP"
            Case stepSweepType.Logarithmic
                strCmd = "LGS"
            Case stepSweepType.Manual
                strCmd = "MAN"
            Case stepSweepType.Dual
                strCmd = "DU1"
            Case stepSweepType.DeselectDual
                strCmd = "DU0"
            Case stepSweepType.NextPointDual
                strCmd = "TSS"
            Case stepSweepType.Analog
                strCmd = "SWP"
        End Select
        Me.Write(strCmd)
    End Sub
    Public Overridable Sub SetSweepTriggering(ByVal sweepTriggeringMode As SweepTriggeringMode)
        Dim strCmd As String = String.Empty
        Select Case sweepTriggeringMode
            Case sweepTriggeringMode.Manual
                strCmd = "MNT"
            Case sweepTriggeringMode.Auto
                strCmd = "AUT"
            Case sweepTriggeringMode.External
                strCmd = "HWT"
            Case sweepTriggeringMode.SingleTrigger
                strCmd = "EXT"
        End Select
        Me.Write(strCmd)
    End Sub
    ''' <summary>
    ''' Return current module temperature in degrees Celcius
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTemperature() As Double
        Dim localTempCelcius As Double
        Me.QueryDouble("io 103,47,0,0;", localTempCelcius)
        'Apparently, the sig gen returns tenth degrees celcius.
        Return localTempCelcius / 10
    End Function
    ''' <summary>
    ''' Return current module frequency in lowest unit of measure (Hertz)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetMaxFrequencyHz() As Decimal
        Return Me.MaxFrequency
    End Function
    ''' <summary>
    ''' Sets pulse modulation to ON or OFF. This command can be used for internal and external pulse modulation sources.
    ''' </summary>
    ''' <param name="onOff"></param>
    ''' <remarks></remarks>
    Public Sub SetExternalPulseModulationState(ByVal onOff As State)
        Dim localCommand As String = String.Empty
        Select Case onOff
            Case State.OFF
                localCommand = "P0"
            Case State._ON
                localCommand = "XP"
                Me.currentPulseModulationSource = "EXT"
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    Public Sub SetInternalPulseModulationState(ByVal onOff As State)
        Dim localCommand As String = String.Empty
        Select Case onOff
            Case State.OFF
                localCommand = "P0"
            Case State._ON
                localCommand = "IP"
                Me.currentPulseModulationSource = "INT"
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    Public Sub SetPulseModulationTTLSignalLevel(ByVal ttlSignalLevel As SignalLevel)
        Dim localCommand As String = String.Empty
        Select Case ttlSignalLevel
            Case SignalLevel.Low
                localCommand = "EP0"
            Case SignalLevel.High
                localCommand = "EP1"
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Set the repetition period for the 1 pulse (using the repetition frequency), 
    ''' at intervals from 100 ns to 100 msec.
    ''' </summary>
    ''' <param name="valueInSec"></param>
    ''' <remarks></remarks>
    Public Sub SetInternalPulsePeriod(ByVal valueInSec As Double)
        ' F9 limits the period to 1 ns resolution, and trailing zeros are trimmed. For
        ' example, 0.0000025 s is sent as "PER 0.0000025 SEC".
        Me.Write("PER " & valueInSec.ToString("F9").TrimEnd("0"c) & " " & "SEC")
    End Sub
    Public Sub SetInternalPulseTrigger(ByVal triggerType As PulseTriggerType)
        ' The trigger enum value is sent as a digit. For example, Gated sends "PTG2".
        Me.Write("PTG" & triggerType)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub
    Public Sub SetInternalPulseTriggerSlope(ByVal triggerSlope As TriggerSlope)
        If triggerSlope = triggerSlope.POSitive Then
            Me.Write("PTR")
        Else
            Me.Write("PTF")
        End If
    End Sub
    Public Sub SetInternalPulseWidthParameter(ByVal bandDefinition As InternalPulseBandParameter, ByVal valueInSec As Double)
        ' The band enum value becomes the digit after W. For example, Band2 with 0.000001 s
        ' sends "W2 0.000001 SEC".
        Me.Write("W" & bandDefinition & " " & valueInSec.ToString("F9").TrimEnd("0"c) & " " & "SEC")
    End Sub

    Public Sub SetInternalPulseDelayParameter(ByVal bandDefinition As InternalPulseBandParameter, ByVal valueInSec As Double)
        Me.Write("D" & bandDefinition & " " & valueInSec.ToString("F9").TrimEnd("0"c) & " " & "SEC")
    End Sub
    ''' <summary>
    ''' Writes a command and monitors instrument status byte for detectable errors.
    ''' </summary>
    ''' <param name="command">Contains the command to send to the instrument.</param>
    ''' <remarks></remarks>
    Private Shadows Sub Write(ByVal command As String)
        ' Inside this class, Me.Write resolves to this method and MyBase.Write skips it. Every
        ' call made through Me.Write therefore needs an open session and, when CheckStatusByte
        ' is True, three writes and one read. The calibration methods call MyBase.Write and so
        ' get no session check and no status decoding.
        Dim readStatusByte(0) As Byte
        If Not Me.IsSessionOpen Then Throw New InstrumentException(MethodBase.GetCurrentMethod.Name & _
                                                                 " was called before OpenSession", command)
        Try
            ' With the check off, one write is made and no instrument error is detected.
            If Not(Me.CheckStatusByte) Then
                MyBase.Write(command)
            Else
                ' The status byte is cleared before the command so that the OSB read that
                ' follows reports only errors raised by this command.
                MyBase.Write("CSB") 'Set instrument status byte to 0 (Rendalor_MG3690x.SRQI no data)
                MyBase.Write(command)
                'Now monitor error back to user.

                MyBase.Write("OSB")
                ReadByte(readStatusByte)

                ' Bits are tested in order 4 (unleveled), 8 (lock), &H10 (range), &H20
                ' (syntax), so the first set bit decides which exception is thrown. A nonzero
                ' byte with none of these bits set, or with only bit 4 set while unleveled is
                ' ignored, returns normally.
                If readStatusByte(0) <> 0 Then  'If an error occured.
                    'Only throw unleveled error if requested.
                    If (readStatusByte(0) And 4) <> 0 And (Not Me.ignoreUnleveledException) Then Throw New InstrumentException("RF Unleveled", command)
                    If (readStatusByte(0) And 8) <> 0 Then Throw New InstrumentException("Lock Error", command)
                    If (readStatusByte(0) And &H10) <> 0 Then Throw New InstrumentException("Parameter Range Error", command)
                    If (readStatusByte(0) And &H20) <> 0 Then Throw New InstrumentException("Syntax Error", command)
                End If 'If an error occured.
            End If
        Catch ex As InstrumentException
            ' InstrumentExceptions raised above are passed on here so the general handler
            ' below does not wrap them a second time.
            Throw ex
        Catch ex As Exception
            Throw New InstrumentException("Failed to write command to MG3690x", command, ex)
        End Try 'to write to instrument and read status byte
    End Sub


#Region " Frequency Modulation "

    Public Sub SetInternalFMModulationState(ByVal onOff As State)
        Dim localCommand As String = String.Empty
        Select Case onOff
            Case State.OFF
                localCommand = "FM0"
            Case State._ON
                localCommand = "FM9"
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Set the first deviation: FDV1.  Set carrier frequency unit to THZ
    ''' </summary>
    ''' <param name="deviation">Frequency deviation</param>
    ''' <param name="unit">unit of the frequency deviation, default is hz</param>
    ''' <remarks></remarks>
    Public Sub SetInternalFMDeviation(ByVal deviation As Double, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim localCommand As String = Convert.ToString(deviation) & " " & tempUnit
        localCommand = "FDV " & localCommand
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Set the modulation frequency in hz.
    ''' </summary>
    ''' <param name="rate">Frequency rate</param>
    ''' <param name="unit">Unit of the frequency rate, default is hz</param>
    ''' <remarks></remarks>
    Public Sub SetInternalFMRate(ByVal rate As Double, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim localCommand As String = Convert.ToString(rate) & " " & tempUnit
        localCommand = "FMR " & localCommand
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    Public Sub SetInternalFMModWaveform(ByVal waveForm As ModulationWaveform)
        ' The waveform enum value is sent as a digit. For example, TriangleWave sends "FWV7".
        Me.Write("FWV" & waveForm)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

#End Region


#Region " Amplitude Modulation "

    Public Sub SetInternalAMModulationState(ByVal onOff As State)
        Dim localCommand As String = String.Empty
        Select Case onOff
            Case State.OFF
                localCommand = "AM0"
            Case State._ON
                localCommand = "AM7"
        End Select
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Set the modulation depth.
    ''' </summary>
    ''' <param name="depth">The modulation depth in percentage</param>
    ''' <remarks></remarks>
    Public Sub SetInternalAMDepth(ByVal depth As Double)
        Dim localCommand As String = "ADP1 " & depth & " PCT"
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    Public Sub SetInternalAMRate(ByVal rate As Double, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim tempUnit As String = UCase(unit.ToString)
        If tempUnit.Length > 2 Then tempUnit = tempUnit.Remove(2)
        Dim localCommand As String = Convert.ToString(rate) & " " & tempUnit
        localCommand = "AMR " & localCommand
        Me.Write(localCommand)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

    Public Sub SetInternalAMModWaveform(ByVal waveForm As ModulationWaveform)
        Me.Write("AMW" & waveForm)
        Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
    End Sub

#End Region


#Region " Calibrations data "

    Public Sub CalStart()
        ' The empty ThreadAbortException handlers in these calibration methods do not stop an
        ' abort, because the runtime raises it again at the end of the handler. Every other
        ' error is rethrown as a plain System.Exception, not an InstrumentException.
        Try
            MyBase.Write("CSB SQ1 MB2D SB1 WH1") 'CS enable calibration checksum MB2D enable RF detector data to be changed SB1 turn status byte on WH1 start writing
            Thread.Sleep(2000)
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Run calibrations from the SG to the PC
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalRun(ByVal proc As CalProcedure)
        Try
            ' The procedure's enum value is sent as its number. For example, Flatness sends
            ' "CSB WHF128".
            MyBase.Write("CSB WHF" & Convert.ToInt32(proc).ToString)
        Catch exT As System.Threading.ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalAtten(ByVal atten As Integer)
        Try
            ' The attenuation is padded to at least two digits. For example, 5 sends "ATT05"
            ' and 12 sends "ATT12".
            MyBase.Write("ATT" & Format(atten, "00"))
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalFreq(ByVal freqInMHz As Long)
        Try
            MyBase.Write("FRQ" & freqInMHz.ToString & "x") 'Note: Adding x to freq command to indicate units to be MHz.
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalEnd()
        Try
            MyBase.Write("WHX") 'WHX end writing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalExit()
        Try
            MyBase.Write("WH0") 'WH0 exit from writing mode
            ' The 8 s pause after leaving writing mode runs before control returns to the
            ' caller.
            Thread.Sleep(8000)
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalPAD(ByVal value As Long)
        Try
            MyBase.Write("PAD" & value.ToString & "x")
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalDAB(ByVal value As Long)
        Try
            MyBase.Write("DAB" & value.ToString & "x")
            Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalLevel(ByRef minLevel As Single, ByRef maxLevel As Single)
        Try
            Dim response As String = String.Empty
            MyBase.Query("OCD", response)
            ' The first two characters become maxLevel and the last four become minLevel. For
            ' example, a reply starting "13" and ending "-5.0" gives 13 and -5.
            maxLevel = Convert.ToSingle(Left(response, 2))
            minLevel = Convert.ToSingle(Right(response, 4))

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalNext()
        Try
            MyBase.Write("WHN")
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalSave()
        Try
            MyBase.Write("CSB PGM")
            ' The save is confirmed by polling the status byte for up to 10 s, not by a fixed
            ' sleep.
            Me.CalWait(10000)
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub

    Public Sub CalWait(ByVal millisecondsTimeout As Long)
        Try
            Dim checkInterval As Integer = Rendalor_MG3690x.EMPIRICAL_DELAY
            Dim operationStatusByte(2) As Byte
            Dim i = 0 'Prevents endless loop in the event the Rendalor never loads.
            'byte0   OPERATION STATUS BYTE
            'bit0    TRANSMIT ERROR
            'bit1    Unused
            'bit2    READ COMPLETE
            'bit3    LOCK ERROR
            'bit4    RANGE ERROR
            'bit5    SYNTAX ERROR
            'bit6    Unused
            Do
                Thread.Sleep(Rendalor_MG3690x.EMPIRICAL_DELAY)
                MyBase.Write("OES") 'Not Checking for Priority SRQ with OES
                ' Three bytes are read and only the third byte (index 2) is tested. The loop
                ' ends when bit 4 or bit 64 of that byte is set, or once the poll count passes
                ' millisecondsTimeout / 100. For example, CalWait(10000) polls at most 101
                ' times, which is at least 10 s of sleep plus I/O time.
                MyBase.ReadByte(3, operationStatusByte)
                i += 1 'Prevent endless loop when rendalor is loading.
            Loop Until ((operationStatusByte(2) And (4 + 64)) <> 0) Or (i > (millisecondsTimeout / checkInterval))
            ' The failure bit is checked before the timeout, so a reply with bit 4 set reports
            ' failure even on the last poll.
            If (operationStatusByte(2) And 4) = 4 Then
                Throw New InstrumentException("Calibration function failed.")
            End If
            ' This InstrumentTimeoutException, like the failure above, is caught by the
            ' handler below and rethrown as a plain Exception with it as InnerException.
            ' Callers must inspect InnerException to tell a timeout from a failure.
            If i > (millisecondsTimeout / checkInterval) Then
                Throw New InstrumentTimeoutException("Calibration function timed out.")
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Determine the proper frequency index for calibration.
    ''' </summary>
    ''' <param name="freqInMHz">In MHz</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalTableIndexFromFreq(ByVal freqInMHz As Integer) As Integer
        Try
            'This code assumes that the type of downcoverter is unchanged during calibrations.  
            'Calibrations should take place on the Down Converter later option.  
            ' Hence when you run cals on option 3, you cannot also sweep w/ option 4 (the DDC is a superset of DC).
            'Also the Synthesizer Downconverter is not supported because we can't produce internal data 
            'tables for these models for the RF synth

            If freqInMHz < 10 Then
                Throw New ArgumentOutOfRangeException("Frequency is less than 10 MHz.")
            ElseIf freqInMHz < 20 Then
                Return freqInMHz - 10
            ElseIf HasDigitalDownConverter And freqInMHz <= 2200 Then
                ' CInt rounds halves to even, so 1005 MHz gives 100 + 8 = 108 and 1015 MHz
                ' gives 102 + 8 = 110.
                Return CInt(freqInMHz / 10) + 8
            ElseIf HasHETDownConverter And freqInMHz < 2000 Then
                Return CInt(freqInMHz / 10) + 8
            ElseIf freqInMHz <= 70000 Then
                Return CInt(freqInMHz / 100) + 209
            Else
                Throw New ArgumentException("Frequency is greater than 70 GHz.")
            End If
        Catch ex As Exception
            Throw New Exception("Exception detected in " & MethodBase.GetCurrentMethod.Name, ex)
        End Try

    End Function

    Public Function FlatnessCalPowerLevel(ByVal testStep As Integer) As Double
        Try
            ' Version is parsed with the current culture and GetOptions is queried again on
            ' every call. The device must still be answering, and the options must already be
            ' read, because HasHETDownConverter throws before OpenSession completes.
            Dim ver As Single = Convert.ToSingle(Me.Version)
            Dim opt As String = Me.GetOptions()

            ' Step 20 repeats step 0 at the end of the run, so it takes the step 0 power.
            If testStep = 20 Then 'we are re-doing step 0 at the end so fix index
                testStep = 0
            End If

            ' With version below 2, the level is rated power minus 10 dB per step. For
            ' example, rated 20 dBm at step 3 gives -10 dBm.
            If ver < 2 Then ' v19x, v3x and older (+ some very early v2x versions)
                Return (Me.RatedOutputPower) - (testStep * 10)

            ElseIf ver >= 3.42 And Me.GetMaxFrequencyHz >= 67000000000 Then ' only gets used on a 67GHz model (except early version MG3692B have 54GHz option 327)
                Return (Me.RatedOutputPower) - 4 - (testStep * 10)

            ElseIf testStep <> 0 Then ' all other cases except non HET RF models use "RatedOutputPower - (n * 10)"
                ' Only step 0 falls through to the fixed-level rules below.
                Return (Me.RatedOutputPower) - (testStep * 10)

            Else ' all cases except non HET RF models use "RatedOutputPower"
                ' An SM6196 reply without the HET converter is rejected. With HET the level is
                ' 12 dBm whatever the rated power.
                If opt.Contains("SM6196") Then ' 60GHz RF
                    If Me.HasHETDownConverter Then
                        Return 12 ' fixed at 12 regardless of actual model max output
                    Else
                        Throw New Exception("Invalid option combination:" & Environment.NewLine & _
                                            "  option SM6196 without option 5")
                    End If
                Else
                    ' Step 0 is capped at 19 dBm for versions 3.2 to below 3.4, and at 15 dBm
                    ' from 3.4. Each cap applies only when rated power exceeds it. For
                    ' example, rated 20 dBm on version 3.41 gives 15.
                    If (Me.RatedOutputPower > 19) And (ver >= 3.2) And (ver < 3.4) Then ' v3.2 to 3.3 have 19 for 46GHz
                        Return 19
                    ElseIf (Me.RatedOutputPower > 15) And (ver >= 3.4) Then ' v3.4 and later fix at 15
                        Return 15
                    Else ' all other cases, return machine max regardless of testStep
                        Return (Me.RatedOutputPower) - (testStep * 10)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New InstrumentException("Exception occured while getting flatness cal power level setting.", ex)
        End Try
    End Function

#Region "  New Supported Methods "

    Public Overridable Sub SetFMEnableLineState(ByVal state As State) Implements IRendalorSignalGenerator.SetFMEnableLineState
        Try
            If (state = state._ON) Then
                Me.WriteOPC("IO 101,50,4096,0;", 60)
            Else
                Me.WriteOPC("IO 101,50,0,4096;", 60)
            End If
        Catch exT As System.Threading.ThreadAbortException
            'Do nothing
        Catch ex As System.Exception
            Throw New System.Exception("Exception detected at 'SetFMEnableLineState' .", ex)
        End Try
    End Sub

    Public Overridable Sub SetYIGDacValue(ByVal dacValue As Integer, Optional ByVal delay As Boolean = False)
        Try
            ' This writes the same command as SetYTOCFDAC; the only difference is the optional
            ' 500 ms pause.
            Me.Write("IO 104,122," & dacValue & ",0;")
            If delay Then System.Threading.Thread.Sleep(500)
        Catch exT As System.Threading.ThreadAbortException
            'Do nothing
        Catch ex As System.Exception
            Throw New System.Exception("Exception detected on 'SetYIGDacValue' .", ex)
        End Try
    End Sub

    Public Overridable Sub SetCWFilterModeState(ByVal state As State) Implements IRendalorSignalGenerator.SetCWFilterModeState
        Try
            If (state = State._ON) Then
                Me.WriteOPC("IO 101,50,256,0;", 60)
            Else
                Me.WriteOPC("IO 101,50,0,256;", 60)
            End If
        Catch exT As System.Threading.ThreadAbortException
            'Do nothing
        Catch ex As System.Exception
            Throw New System.Exception("Exception detected on 'SetCWFilterModeState' .", ex)
        End Try
    End Sub

    Public Overridable Sub SetEXTFMModeState(ByVal state As State) Implements IRendalorSignalGenerator.SetEXTFMModeState
        Try
            If (state = state._ON) Then
                Me.WriteOPC("FMU;RF1", 60)
            Else
                ' Switching external FM off also sets F1 to 2000 MHz before turning RF off.
                Me.WriteOPC("F1 2000 MH;RF0", 60)
            End If
        Catch exT As System.Threading.ThreadAbortException
            'Do nothing
        Catch ex As System.Exception
            Throw New System.Exception("Exception detected on 'SetEXTFMModeState' .", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set the YTO fine tune DAC Value.
    ''' </summary>
    ''' <param name="dacValue">0 ~ 65535</param>
    ''' <remarks></remarks>
    Public Sub SetYTOCFDAC(ByVal dacValue As Integer) Implements IRendalorSignalGenerator.SetYTOCFDAC
        Try
            Me.Write("IO 104,122," & dacValue & ",0;")
        Catch exT As System.Threading.ThreadAbortException
            'Do nothing
        Catch ex As System.Exception
            Throw New System.Exception("Exception detected on 'SetYTOCFDAC' .", ex)
        End Try
    End Sub

    Public Function GetMaxSpecifiedPower(ByVal freqInHz As Decimal) As Double
        Throw New NotSupportedException("Unsupported method in Rendalor_MG3690x Signal Generator.")
    End Function

    ''' <summary>
    ''' These values are written after WHF by CalRun, so they must match the instrument's
    ''' procedure numbers.
    ''' </summary>
    Public Enum CalProcedure
        Flatness = 128
        DDSFlatness = 160
        ALCGain = 110
        LogAmpZero = 115
        Shaper = 138
        DDSOffset = 159
        Limiter = 145
        LogAmpBreakpoint = 116
        DetectorTable = 117
    End Enum

    ''' <summary>
    ''' The names are mapped to strings in SetLanguageType, so the numeric values are never
    ''' sent.
    ''' </summary>
    Public Enum LanguageType
        SCPI
        NATIVE
        TMSL
    End Enum


    Public Enum PulseTriggerType
        FreeRun = 1
        Gated = 2
        Delayed = 3
        Triggered = 4
        TriggeredWithDelay = 5
    End Enum

    Public Enum TriggerSlope
        POSitive
        NEGative
    End Enum

    ''' <summary>
    ''' The names carry an underscore only because identifiers cannot start with a digit. The
    ''' value 0 to 9 is the digit placed in L, OL and CF commands.
    ''' </summary>
    Public Enum ParameterNumber
        _0
        _1
        _2
        _3
        _4
        _5
        _6
        _7
        _8
        _9
    End Enum


    Public Enum InternalPulseBandParameter
        Band1 = 1
        Band2 = 2
        Band3 = 3
        Band4 = 4
    End Enum

    Public Enum SignalLevel
        Low
        High
    End Enum

    Public Enum ModulationWaveform
        SineWave = 1
        SquareWave = 2
        PositiveRamp = 3
        NegativeRamp = 4
        GaussianNoise = 5
        UniformNoise = 6
        TriangleWave = 7
    End Enum

    Public Enum LevelingMode
        Internal
        ExternalDetector
        PowerMeter
        FixedGain
        AutoFixedGain
    End Enum

    Public Enum SweepRange
        F1toF2
        F3toF4
        FULL
    End Enum

    Public Enum StepSweepType
        Linear
        Logarithmic
        Manual
        Dual
        DeselectDual
        NextPointDual
        Analog
    End Enum

    Public Enum SweepTriggeringMode
        Manual
        Auto
        External
        SingleTrigger
    End Enum


#End Region '  New Supported Methods

#End Region 'methods

End Class
