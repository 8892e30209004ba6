''' <summary>
''' Driver for the CNT-90 series. The statistics commands use the :CALC subsystem, not :CALC3,
''' and the base Mean/Min/Max and filter calls are refused.
''' </summary>
<Serializable()> _
Public Class Pendulum_CNT90x
    Inherits FrequencyCounter_Base

    Private Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Pendulum,CNT-90XL,12345678,V0.00"

    ''' <summary>
    ''' CNT-90XL max value is 54GHz
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 10 'CNT-90XL 
    ''' <summary>
    ''' Example: the simulated range is 10 Hz to 54 GHz, wider than the base default of 0.1 Hz
    ''' to 3 GHz.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 54000000000 'CNT-90XL

#Region " Enumerations "

    ''' <summary>
    ''' Reference Oscillator source
    ''' "EXT"|"INT"|"AUTO"
    ''' Default *RST value is "EXT".
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RefSrcOscSource
        INTernal
        EXTernal
        AUTO
    End Enum

    ''' <summary>
    ''' Aperture time units
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum GateApertureUnits
        Miliseconds
    End Enum
#End Region

#Region "Constructors"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

    Protected Overrides Sub InitializeForSimulation()
        ' The constructor chain calls this through the base class. Only constants are read, so
        ' it works before this class's constructor body runs.
        SetSimulationNumericRange(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND)
    End Sub
#End Region

#Region " Override Frequency Counter Base Class "

    Public Overrides Sub Reset()
        WriteOPC("*RST", 60)
    End Sub

    Public Overrides Sub Initialize()
        ' Only *CLS is sent. The *SRE and *ESE masks and the STAT:PRES preset from the base
        ' Initialize are not touched.
        WriteOPC("*CLS", 60)    'Clears the status registers and the error queue only
    End Sub

#End Region

#Region " Implementation specific for CNT-90XL "

    ''' <summary>
    ''' Checks if the frequency counter is locked to an external reference
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsLockedToExtRef() As Boolean
        Dim issueCMD As String = ":SENSe:ROSCillator:SOURce?"
        Dim quResp As String = ""
        QueryOPC(issueCMD, quResp, 20)
        ' Only EXT and INT are accepted, after trimming and upper-casing. Any other reply,
        ' AUTO included, raises an InstrumentException naming the command.
        If (quResp.Trim.ToUpper() = "EXT") Then Return True
        If (quResp.Trim.ToUpper() = "INT") Then Return False

        Throw New InstrumentException("Invalid response received in 'IsLockedToExtRef' method (response = " & quResp.Trim & ")!", issueCMD)
    End Function

    ''' <summary>
    ''' Sets the Reference Oscillator Source
    ''' </summary>
    ''' <param name="RefSrcOscSource"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetROscillatorSource(ByVal RefSrcOscSource As RefSrcOscSource)
        Dim OscillatorParam As Object = String.Empty
        Select Case RefSrcOscSource
            Case RefSrcOscSource.INTernal
                OscillatorParam = "INT"
            Case RefSrcOscSource.EXTernal
                OscillatorParam = "EXT"
            Case RefSrcOscSource.AUTO
                OscillatorParam = "AUTO"
        End Select
        ' Each enum value maps to the short SCPI keyword, e.g. EXTernal sends "EXT".
        Write(":SENSe:ROSCillator:SOURce " & OscillatorParam)
    End Sub

    ''' <summary>
    ''' Selects the current mode and channel
    ''' </summary>
    ''' <param name="channelNumber"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetActiveChannel(ByVal channelNumber As ChannelNumber)
        ' The channel is selected as a side effect of a measurement query. Only the command is
        ' written here.
        Write(":MEAS:FREQ? (@" & CStr(channelNumber) & ")")

        ' The pause and *CLS follow the query before any further command is sent.
        System.Threading.Thread.Sleep(500)
        WriteOPC("*CLS", 60)    'May be not necessary. Just for protection. 

    End Sub

    ''' <summary>
    ''' Selects continuous or single measurement run mode.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetInitiateRunMode(ByVal state As State)
        Select Case state
            Case State._ON
                Write(":INIT:CONT ON")
            Case Else
                Write(":INIT:CONT OFF")
        End Select
    End Sub

    ''' <summary>
    ''' Sets the aperture time, in milliseconds, for a gate in a measurement.
    ''' </summary>
    ''' <param name="gateApertureTime"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetGateApertureTime(ByVal gateApertureTime As Integer, ByVal timeUnits As GateApertureUnits)
        ' Example: 200 sends "SENSE:ACQ:APER 200 ms".
        WriteOPC("SENSE:ACQ:APER " & CStr(gateApertureTime) & " ms", 60)
    End Sub

    Public Overrides Sub SetStatisticalFunctionState(ByVal state As State)
        ' "_ON" becomes "ON".
        WriteOPC(":CALC:AVER:STAT " & state.ToString.Substring(1), 60)  'remove the underscore
    End Sub

    Public Overrides Sub SetStatisticalFunctionType(ByVal funcType As StatisticalFunctionType)
        Select Case funcType
            Case StatisticalFunctionType.OFF
                WriteOPC(":CALC:AVER:STAT OFF", 60)
            Case Else
                ' Enum names MEAN, MAX and MIN are sent as the type keyword.
                WriteOPC(":CALC:AVER:TYPE " & funcType.ToString, 60)
        End Select
    End Sub

    Public Overrides Sub SetStatisticalSampleCount(ByVal sampleCount As Integer)
        WriteOPC(":CALC:AVER:COUN " & CStr(sampleCount), 60)
    End Sub

    ''' <summary>
    ''' Get the current count of the averages done.
    ''' Used to see if we can get a result.
    ''' Polled on the front panel to see if statistics can be obtained.
    ''' </summary>
    ''' <returns>Count of averages done.</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatisticalAverageCountCurrent() As Integer
        Dim ReadInteger As Integer
        ' The count can be compared with the value given to SetStatisticalSampleCount before
        ' GetStatisticalResult is read.
        QueryInteger(":CALC:AVER:COUN:CURR?", ReadInteger)
        Return ReadInteger
    End Function

    ''' <summary>
    ''' Reads the Calculation result.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStatisticalResult() As Decimal
        Dim ReadFreq As Decimal
        QueryDecimal(":CALC:DATA?", ReadFreq)
        Return ReadFreq
    End Function

    ''' <summary>
    ''' On this counter, set the type with SetStatisticalFunctionType and read the value with
    ''' GetStatisticalResult.
    ''' </summary>
    Public Overloads Overrides Function GetStatisticalMean() As Decimal
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Function

    Public Overloads Overrides Function GetStatisticalMin() As Decimal
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Function

    Public Overloads Overrides Function GetStatisticalMax() As Decimal
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Function


#Region " Unsupported Statistic Interface "
    ''' <summary>
    ''' Callers going through IFrequencyCounter must expect NotSupportedException from these
    ''' filter methods on this driver.
    ''' </summary>
    Public Overrides Sub SetFilterLowerLimit(ByVal lowerLimit As Decimal)
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Sub
    Public Overrides Sub SetFilterUpperLimit(ByVal upperLimit As Decimal)
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Sub

    Public Overrides Sub SetStatisticFilterState(ByVal state As State)
        Throw New NotSupportedException("Unsupported method in Pendulum CNT-90x Class.")
    End Sub
#End Region

#End Region

End Class
