Imports System.Threading

''' <summary>
'''[TYPE=SERIALIZABLE] Base class for communicating with Agilent N1914(A) Power Meters
''' </summary>
<Serializable()> _
Public Class Agilent_N432x
    Inherits PowerMeter_Base


    ''' <summary>
    ''' Creates a serializable instrument object to control an Agilent N1914(A) Power Meter.
    ''' </summary>
    Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    ''' <summary>
    ''' Creates a serializable instrument object to control an Agilent N1914(A) Power Meter.
    ''' </summary>
    ''' <param name="resourceName">VISA-style Resource name (VXI-11)</param>
    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

    ''' <summary>
    ''' Resets the Power Meter.  Does NOT clear the error queue.
    ''' </summary>
    Public Overrides Sub Reset()
        Write("*RST")
    End Sub

    ''' <summary>
    ''' Clear the status byte and error queue.
    ''' </summary>
    Public Overrides Sub Clear()
        Write("*CLS")
    End Sub

    ''' <summary>
    ''' Auto Zeroes the Power Meter.
    ''' </summary>
    Public Overrides Sub Zero()
        Write("CAL:ZERO:AUTO ONCE")
        Dim ZeroTimeout As Integer
        Dim ZeroTimer As Stopwatch
        Dim calibrationBusyCondition As Integer
        ' Reading the register once before the loop skips the wait entirely when it already
        ' reads 0.
        QueryInteger("STAT:OPER:CAL:COND?", calibrationBusyCondition)
        ZeroTimeout = Timeout
        ZeroTimer = Stopwatch.StartNew()
        ' Polls the calibration condition register until it reads 0 or the session Timeout in
        ' milliseconds elapses. The query comes before the 1 s sleep, so the loop ends up to a
        ' second after calibration finishes.
        While calibrationBusyCondition <> 0 And ZeroTimer.ElapsedMilliseconds < ZeroTimeout
            QueryInteger("STAT:OPER:CAL:COND?", calibrationBusyCondition)
            Thread.Sleep(1000)
        End While
        ZeroTimer.Stop()
        ' Uses the last value polled, so a zero that completes after the final query still
        ' counts as a failure.
        If calibrationBusyCondition <> 0 Then
            Throw New InstrumentException("Failed to zero minodor!", "CAL:ZERO:AUTO ONCE")
        End If
    End Sub

    ''' <summary>
    ''' Gets the power measurement.
    ''' </summary>
    Public Overrides Function GetChannelReading() As Decimal
        Dim channelReading As Decimal
        QueryDecimal("FETC:PV1?", channelReading)
        Return channelReading
    End Function

    Public Overrides Function GetChannelReading(ByVal channelNumber As PowerMeter_Base.ChannelNumber, Optional ByVal triggerImmediately As Boolean = False) As Decimal
        ' Channel and triggerImmediately are not used, so every call returns the FETC:PV1?
        ' value.
        Return GetChannelReading()
    End Function


    Public Overrides Sub SetCalFactorFreq(ByVal frequencyInHz As Long)
        ' Sends the frequency with a HZ suffix, e.g. 2400000000 gives "FREQ 2400000000HZ".
        Write("FREQ " & frequencyInHz & "HZ")
    End Sub

    Public Overrides Sub SetCalFactorFreq(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal frequencyInHz As Long)
        ' The sensor port is not used, so the frequency applies regardless of port.
        SetCalFactorFreq(frequencyInHz)
    End Sub

    Public Overrides Function GetSensorInfo(ByVal sensorUsed As PowerMeter_Base.SensorPort) As String
        Dim sensorInfo As String = String.Empty
        ' The sensor port is not used, so the same type query is sent for any port.
        Query("SERV:SENS:TYPE?", sensorInfo)
        Return sensorInfo
    End Function

#Region "N1914A Specific Commands"

    Public Overridable Function GetV0() As Double
        Dim speed As Double
        QueryDouble("FETC3:V0?", speed)
        Return speed
    End Function

    Public Overridable Function GetVCOMP0() As Double
        Dim acceleration As Double
        QueryDouble("FETC4:VCMP0?", acceleration)
        Return acceleration
    End Function

    Public Overridable Function GetVRF0() As Double
        Dim jerk As Double
        QueryDouble("FETC3:VRF0?", jerk)
        Return jerk
    End Function

    Public Overridable Function GetV1() As Double
        Dim speed As Double
        QueryDouble("FETC3:V1?", speed)
        Return speed
    End Function

    Public Overridable Function GetVCOMP1() As Double
        Dim acceleration As Double
        QueryDouble("FETC4:VCMP1?", acceleration)
        Return acceleration
    End Function

    Public Overridable Function GetVRF1() As Double
        Dim jerk As Double
        QueryDouble("FETC3:VRF1?", jerk)
        Return jerk
    End Function

    ''' <summary>
    ''' Sets the trigger mode to Continuous or Single-shot.
    ''' </summary>
    Public Overridable Sub SetTriggerMode(ByVal triggerMode As TriggerMode)
        ' Any value other than _CONTINUOUS, including _SINGLE, turns continuous triggering
        ' off.
        If triggerMode = TriggerMode._CONTINUOUS Then
            Write("INIT:CONT ON")
        Else
            Write("INIT:CONT OFF")
        End If
    End Sub

    ''' <summary>
    ''' Initializes the data acquisition trigger and sets the single mode data trigger.
    ''' The single trigger mode has to be initiated again for each subsequent measurement</summary>
    Public Overridable Sub Initialize()
        WriteOPC("INIT", 60)
    End Sub

    Public Overridable Sub SetVoltageAverageCount(ByVal averageCount As VoltageAverageCount)
        ' Enum ToString sends the member name, e.g. AVC16 gives "AVER:COUN:VOLT AVC16".
        ' Renaming a member changes the command text.
        Write("AVER:COUN:VOLT " & averageCount.ToString)
    End Sub

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Member names are sent to the instrument as they stand, so they must stay in step with
    ''' SetVoltageAverageCount.
    ''' </summary>
    Public Enum VoltageAverageCount
        AVC4
        AVC8
        AVC16
        AVC32
        AVC64
        AVC128
    End Enum

    Public Enum TriggerMode
        _CONTINUOUS
        _SINGLE
    End Enum

#End Region

End Class
