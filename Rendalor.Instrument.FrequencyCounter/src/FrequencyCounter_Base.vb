Option Strict On
Option Explicit On
Imports Rendalor.Instrument

''' <summary>
''' Shared SCPI driver for all counters. Derived classes override only the commands their
''' instrument handles differently. Both constructors call the overridable
''' InitializeForSimulation, so each subclass sets its own simulated range.
''' </summary>
<Serializable()> _
Public Class FrequencyCounter_Base
    Inherits InstrumentObject
    Implements IFrequencyCounter

#Region " Enumerations "
    ''' <summary> The available channels
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ChannelNumber
        One = 1
        Two = 2
        Three = 3
    End Enum

    ''' <summary>
    ''' Statistical functions
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StatisticalFunctionType
        OFF = 0
        MEAN = 1
        MAX = 2
        MIN = 3
    End Enum

#End Region

#Region " Constants "

    Const INVALID_READING As String = "+9.91000000000000E+037"

    ''' <summary>
    ''' The real frequency counter needs to be kept warm.
    ''' In order to simulate this in the default simulation mode I will also mimic this behavior.
    ''' I will assume that the current value is off then I can determine the default that needs to be 
    ''' returned for the *IDN? query. ex. for this case I expect to get the idn for an Agilent53181.
    ''' If the details of the frequency counter are known, create the simulation with 
    ''' the appropriate response.  I also expect that the child class should replace the
    ''' GetSimulatedResponse method and populate the device-specific response themselves.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Agilent,53181A,12345678,V0.00"

    ''' <summary>
    ''' These bounds should fit within the narrowest range of
    ''' all frequency counters modeled by this namespace
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 3000000000 'Agilet 53181, Rendalor MF2400, Pendulum CNT...
    Protected Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 0.1 '0.1Hz similar to Rendalor MF2400
#End Region

#Region " Constructor "

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
        ' The range is set here, after the base connection is built. An override that reads
        ' only constants works even though the derived constructor has not run yet.
        InitializeForSimulation()
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub

    Protected Overridable Sub InitializeForSimulation()
        SetSimulationNumericRange(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND)
    End Sub

    ''' <summary>
    ''' Overrides the query the instrument identity.
    ''' </summary>
    ''' <param name="response"></param>
    ''' <remarks></remarks>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' In simulation no hardware is queried, and this fixed base identity string is
        ' returned.
        If (SimulationMode) Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub
#End Region

#Region " Implementation specific for FrequencyCounter_Base in IFrequencyCounter "

    ''' <summary>
    ''' Clear the instrument's various event-registers & warning cache, and preset the instrument's default state
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Initialize() Implements IFrequencyCounter.Initialize
        ' The order matters. *CLS empties the event registers first, then the masks are zeroed
        ' so no earlier enable can raise a service request.
        WriteOPC("*CLS", 60)    'Clears the status registers, the error queue and the warning cache
        WriteOPC("*SRE 0", 60)
        WriteOPC("*ESE 0", 60)
        WriteOPC(":STAT:PRES", 60)    'Initializes status byte register (*SRE is nor affected) 
    End Sub

    ''' <summary>
    ''' Measures the frequency present at the currently active channel. (freq. counter decides on auto-range)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetMeasuredFreq() As Decimal Implements IFrequencyCounter.GetMeasuredFreq
        Dim mmCMD As String = "MEAS:FREQ?"
        Dim retVal As Decimal = 0D
        QueryOPCDecimal(mmCMD, retVal, 10)
        Return retVal
    End Function

    ''' <summary>
    ''' Measures the frequency present at the currently active channel.  Instrument decides
    ''' the appropriate range.
    ''' </summary>
    ''' <param name="expectedFreqInHz"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal) As Decimal Implements IFrequencyCounter.GetMeasuredFreq
        ' Example: 10000000 gives "MEAS:FREQ? 10000000 HZ". The value is formatted with the
        ' invariant culture, so the decimal separator is always a period.
        Dim mmCMD As String = "MEAS:FREQ? " & expectedFreqInHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & " HZ"
        Dim retVal As Decimal = 0D
        QueryOPCDecimal(mmCMD, retVal, 10)
        Return retVal
    End Function

    ''' <summary>
    ''' Measures the frequency present at active channel with the specified resolution.
    ''' </summary>
    ''' <param name="expectedFreqInHz">The expected frequency (in Hz) - Agilent counter cannot be in auto-range</param>
    ''' <param name="resolutionInHz">The expected resolution (in Hz) - Agilent counter cannot be in auto-range</param>
    ''' <returns></returns>
    ''' <remarks>This overload is not available on the Rendalor counter</remarks>
    Public Overridable Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal, ByVal resolutionInHz As Decimal) As Decimal Implements IFrequencyCounter.GetMeasuredFreq
        Dim mmCMD As String = "MEAS:FREQ? " & expectedFreqInHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & " HZ, " & resolutionInHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & " HZ"
        Dim retVal As Decimal = 0D
        QueryOPCDecimal(mmCMD, retVal, 10)
        Return retVal
    End Function

    ''' <summary>
    ''' Measures the frequency present at the given channel (chan_no) number.
    ''' </summary>
    ''' <param name="channelNumber">Channel to measure (2-counters are 1 or 2, 4-channel counters are 1 to 4)</param>
    ''' <param name="expectedFreqInHz">The expected frequency (in Hz) - Agilent counter cannot be in auto-range</param>
    ''' <param name="resolutionInHz">The expected resolution (in Hz) - This feature is not available on the Rendalor counter</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Note that on the Rendalor even if the channel number is specified, all four channels
    ''' come on immediately.  All of its reported measurements are on the active channel
    ''' (i.e. last selected channel).
    ''' </remarks>
    Public Overridable Function GetMeasuredFreq(ByVal channelNumber As ChannelNumber, ByVal expectedFreqInHz As Decimal, ByVal resolutionInHz As Decimal) As Decimal Implements IFrequencyCounter.GetMeasuredFreq
        ' CStr of the enum gives its number, so channel Two becomes "(@2)". This form passes
        ' 60 as the wait value where the other overloads pass 10.
        Dim mmCMD As String = "MEAS:FREQ? " & expectedFreqInHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & " HZ, " & resolutionInHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & " HZ, (@" & CStr(channelNumber) & ")"
        Dim retVal As Decimal = 0D
        QueryOPCDecimal(mmCMD, retVal, 60)
        Return retVal
    End Function

    ''' <summary>
    ''' Makes active the input channel (input 1, 2, 3, or 4)
    ''' This channel will be the subject of all subsequent frequency counter and statistic operations.
    ''' </summary>
    ''' <param name="channelNumber">The channel number</param>
    ''' <remarks>
    ''' Note that even if only a single channel is being measured all four
    ''' channels come on.
    ''' </remarks>
    Public Overridable Sub SetActiveChannel(ByVal channelNumber As ChannelNumber) Implements IFrequencyCounter.SetActiveChannel
        ' Example: channel One sends ":FUNC 'FREQ 1'".
        WriteOPC(":FUNC 'FREQ " & CStr(channelNumber) & "'", 60)
    End Sub

    ''' <summary>
    ''' Statistics are accumulated for the current input until 'OFF' is programmed.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks>
    ''' To avoid potential time-outs when programming the calculate subsystem in Run-Cont mode  
    ''' and average, limit, or statistics is set to ON, we recommend to set the Run mode to 
    ''' Run-Single and Output Format to ASC. 
    ''' </remarks>
    Public Overridable Sub SetStatisticalFunctionState(ByVal state As State) Implements IFrequencyCounter.SetStatisticalFunctionState
        'Example: WriteOPC(":CALC3:AVER ON") 
        WriteOPC(":CALCulate3:AVERage " & state.ToString.Substring(1), 60)
    End Sub

    ''' <summary>
    ''' Set the type of statistic function
    ''' </summary>
    ''' <param name="funcType">Function type</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetStatisticalFunctionType(ByVal funcType As StatisticalFunctionType) Implements IFrequencyCounter.SetStatisticalFunctionType
        'Example: WriteOPC(":CALC3:AVER:TYPE MEAN")
        'Note that stat function should not be OFF
        Select Case funcType
            Case StatisticalFunctionType.OFF
                ' OFF is not a TYPE keyword, so averaging is switched off with the state
                ' command instead.
                WriteOPC(":CALCulate3:AVERage 0", 60)   'This still turns stat functions off
            Case Else
                'Note "CALC3:AVER:TYPE OFF" was removed as it indirectly affects CALC3:AVER state = ON
                WriteOPC(":CALCulate3:AVERage:TYPE " & funcType.ToString, 60)
        End Select
    End Sub

    ''' <summary>
    ''' Accumulates sampleCount items for each statistic
    ''' </summary>
    ''' <param name="sampleCount"></param>
    ''' <remarks>
    ''' To avoid potential time-outs when programming the calculate subsystem in Run-Cont mode 
    ''' and average, limit, or statistics is set to ON, we recommend to set the Run mode to 
    ''' Run-Single and Output Format to ASC. 
    ''' </remarks>
    Public Overridable Sub SetStatisticalSampleCount(ByVal sampleCount As Integer) Implements IFrequencyCounter.SetStatisticalSampleCount
        'Example: WriteOPC(":CALC3:AVER:COUN 4")
        WriteOPC(":CALCulate3:AVERage:COUNt " & CStr(sampleCount), 60)
    End Sub
    ''' <summary>
    ''' Retrieves an average accumulated mean or average.
    ''' </summary>
    ''' <returns>Average</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatisticalMean() As Decimal Implements IFrequencyCounter.GetStatisticalMean
        ' Status registers are reset before waiting, so only a completion after this call can
        ' end the wait.
        InitializeStatusRegistersForStatistic()
        WaitForStatisticCompletion()
        Dim retVal As Decimal
        ' The type selection and the data query go in one message, so the value read belongs
        ' to the type just selected.
        QueryDecimal(":CALC3:AVERAGE:TYPE MEAN;:CALC3:DATA?", retVal)
        Return retVal
    End Function

    ''' <summary>
    ''' Get Max value of statistical mean.
    ''' </summary>
    ''' <returns>Average</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatisticalMax() As Decimal Implements IFrequencyCounter.GetStatisticalMax
        InitializeStatusRegistersForStatistic()
        WaitForStatisticCompletion()
        Dim retVal As Decimal
        QueryDecimal(":CALC3:AVERAGE:TYPE MAX;:CALC3:DATA?", retVal)
        Return retVal
    End Function

    ''' <summary>
    ''' Get Mim value of statistical mean.
    ''' </summary>
    ''' <returns>Average</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatisticalMin() As Decimal Implements IFrequencyCounter.GetStatisticalMin
        InitializeStatusRegistersForStatistic()
        WaitForStatisticCompletion()
        Dim retVal As Decimal
        QueryDecimal(":CALC3:AVERAGE:TYPE MIN;:CALC3:DATA?", retVal)
        Return retVal
    End Function

    ''' <summary>
    '''  Set the lower limit of the allowed band of values   
    ''' </summary>
    ''' <param name="lowerLimit"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFilterLowerLimit(ByVal lowerLimit As Decimal) Implements IFrequencyCounter.SetFilterLowerLimit
        WriteOPC(":CALC3:LFIL:LOWer " & lowerLimit.ToString(System.Globalization.CultureInfo.InvariantCulture), 60)
    End Sub

    ''' <summary>
    '''  Set the upper limit of the allowed band of values   
    ''' </summary>
    ''' <param name="upperLimit"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFilterUpperLimit(ByVal upperLimit As Decimal) Implements IFrequencyCounter.SetFilterUpperLimit
        WriteOPC(":CALC3:LFIL:UPPer " & upperLimit.ToString(System.Globalization.CultureInfo.InvariantCulture), 60)
    End Sub

    Public Overridable Sub SetStatisticFilterState(ByVal state As State) Implements IFrequencyCounter.SetStatisticFilterState
        ' State names carry a leading underscore (e.g. _ON), so Substring(1) yields the
        ' keyword, e.g. "ON".
        WriteOPC(":CALC3:LFIL:STATE " & state.ToString.Substring(1), 60)
    End Sub

#End Region

#Region " Helper Function "

    ''' <summary>
    ''' Initialization of various registers for statistics
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeStatusRegistersForStatistic()
        ' *CLS runs first so a stale bit 8 event cannot satisfy the wait at once.
        WriteOPC("*CLS;*ESE 0", 60)
        WriteOPC(":STAT:OPER:ENABLE 256", 60)        'bit 8 unmasked (odd events are reported in OPER reg)
        ' PTR 0 ignores rising edges. Only the falling edge set by NTR below latches the
        ' event.
        WriteOPC(":STAT:OPER:PTR 0", 60)             'Initialize Operation register
        WriteOPC(":STAT:OPER:NTR 256", 60)           'bit 8 allows for NTR slope
        ' 128 enables the operation summary bit (bit 7) as a service request source.
        WriteOPC("*SRE 128", 60)                      'next odd bit coincident (portion of operation register unmasked)
        ' Shows the statistics results on the instrument display.
        WriteOPC(":DISP:TEXT:FEED 'CALC3'", 60)
    End Sub

    ''' <summary>
    ''' Wait for Statistic measurement completion by cycling through initializing SRE every 500 ms for
    ''' new data. Each time new data comes the false to true transition of the LSB sets the oper. bit
    ''' Further latter inverts it setting the bit to 0 triggering NTR add bit 0 to 128, thus sets the
    ''' MSB of status byte register to 1.  Note in this case it wouldn't make much sense to unmask
    ''' odd bit to get 192, bit 8 unmasks the harmless oper register data. Applies to both S/W and H/W
    ''' triggers respectively.
    ''' 
    ''' Note that the following only works in Continuous Run mode.  
    ''' Hopefully the user has set it that way (e.g. in their test program constructor).
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WaitForStatisticCompletion()
        ' Status polling needs an open session. Without one, the loop below could not read the
        ' status byte.
        If (Not IsSessionOpen) Then
            Throw New InstrumentException(Reflection.MethodBase.GetCurrentMethod.Name & " was called before OpenSession", Command())
        End If
        ' The completion detection below relies on continuous run mode, so it is forced on
        ' here.
        Write(":INIT:CONT ON")
        Dim strStatByteVal As String = String.Empty
        Dim readAttempts As Integer = 0
        Do
            ' DoEvents keeps a Windows Forms caller responsive during the 500 ms polls. Val
            ' turns a non-numeric reply into 0, which keeps the loop going. After 121 polls,
            ' about 60.5 s, the call throws, as the MF2400x statistics getters do.
            System.Threading.Thread.Sleep(500)
            System.Windows.Forms.Application.DoEvents()
            ' 192 = 128 (operation summary, enabled by *SRE 128) + 64 (the IEEE 488.2 request
            ' service summary bit); other status bits set alongside them are ignored.
            Query("*STB?", strStatByteVal)
            readAttempts = readAttempts + 1
        Loop Until ((CInt(Val(strStatByteVal)) And 192) = 192) Or readAttempts > 120

        If (CInt(Val(strStatByteVal)) And 192) <> 192 Then
            Throw New InstrumentException("Statistic measurement did not complete", "*STB?")
        End If
    End Sub
#End Region

End Class
