''' <summary>
''' Drives a bench power meter through the base class's Write and Query, sending short text commands
''' and parsing text replies with the invariant culture. Each setter writes its command and then
''' blocks the calling thread, 1.2 s for most and 5 s for Reset, so the meter is not addressed again
''' while still busy. Each getter queries, parses, and turns any parse or mismatch failure into an
''' InstrumentException that carries the raw reply. Frequency crosses the wire in GHz while the API
''' uses Hz. The trigger, sensor, channel and duty-cycle overrides throw NotSupportedException.
''' </summary>
<Serializable()> _
Public Class ELVA_DPM
    Inherits PowerMeter_Base

#Region "Constructor"


    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Enums"
    Enum PowerUnits
        dbm
        w
    End Enum

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Sends the enum member name as written, so the meter gets "unit:pow dbm" or "unit:pow w".
    ''' GetPowerUnit accepts either case in the reply.
    ''' </summary>
    Public Overridable Sub SetPowerUnit(ByVal unit As PowerUnits)
        Dim cmd As String = "unit:pow " & unit.ToString
        Write(cmd)
        System.Threading.Thread.Sleep(1200)
    End Sub

    Public Overridable Function GetPowerUnit() As PowerUnits
        Dim result As PowerUnits
        Dim response As String = String.Empty
        ' Query runs outside the Try, so a communication failure propagates exactly as Query
        ' throws it and is not wrapped here.
        Query("unit:pow?", response)
        Try

            ' The reply is trimmed and upper-cased before comparing, so " dBm" maps to dbm. Any
            ' other reply throws inside the Try, and the Catch wraps that exception as well, so
            ' callers always get the "Failed to get power unit" message with the detail held as
            ' the inner exception.
            If response.Trim.ToUpper = "DBM" Then
                Return PowerUnits.dbm
            ElseIf response.Trim.ToUpper = "W" Then
                Return PowerUnits.w
            Else

                Throw New InstrumentException("Unexpected response " & response & " when querying power unit.")

            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to get power unit: " & response, ex)
        End Try
        Return result
    End Function

    Public Overridable Sub SetDisplayEnableState(ByVal onOff As [State])
        Dim cmd As String = "disp:enab " & onOff.ToString.Substring(1)
        Write(cmd)
        System.Threading.Thread.Sleep(1200)
    End Sub
    Public Overridable Function GetDisplayEnableState() As [State]
        Dim result As [State]
        Dim response As String = String.Empty
        Query("disp:enab?", response)
        Try

            ' Matching works as in GetPowerUnit: the reply is trimmed and compared
            ' case-insensitively, and any other reply ends up wrapped as "Failed to get display
            ' enable State".
            If response.Trim.ToUpper = "ON" Then
                Return [State].ON
            ElseIf response.Trim.ToUpper = "OFF" Then
                Return [State].OFF
            Else

                Throw New InstrumentException("Unexpected response " & response & " when querying display enable state.")

            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to get display enable State: " & response, ex)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sends the preset command, then holds the thread for 5 s, longer than any other setter here,
    ''' before the meter can be used again.
    ''' </summary>
    Public Overrides Sub Reset()
        Write("syst2:pres")
        ' The following Sleep period is to avoid response collision
        System.Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Rejects zero and negative values. The meter receives GHz with no unit suffix, e.g.
    ''' 1,500,000,000 Hz becomes "sens:freq 1.5". The string is formatted with the invariant
    ''' culture.
    ''' </summary>
    Public Overrides Sub SetCalFactorFreq(ByVal frequencyInHz As Long)
        If (frequencyInHz <= 0) Then
            Throw New ArgumentException("Frequency must be positive number. ( frequency = " & frequencyInHz & " Hz)")
        End If

        Dim cmd As String
        ' Convert frequency in Hertz to GHz
        Dim freq As String = (frequencyInHz / 1.0E+09).ToString(System.Globalization.CultureInfo.InvariantCulture)
        cmd = "sens:freq " & freq
        Write(cmd)
        ' The following Sleep period is to avoid response collision
        System.Threading.Thread.Sleep(1200)
    End Sub
    Public Overrides Function GetCalFactorFreq() As Long

        Dim freqInGigaHz As String = ""
        Query("sens:freq?", freqInGigaHz)
        Try
            ' The reply is read in GHz, and NumberStyles.Float also accepts exponent forms such as
            ' "1.5E+00". It is then scaled by 1e9, and the product is a Double that
            ' Convert.ToInt64 rounds to the nearest hertz, so "2.4" gives 2,400,000,000.
            Return Convert.ToInt64(Decimal.Parse(freqInGigaHz, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture) * 1.0E+9)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get frequency: " & freqInGigaHz, ex)
        End Try

    End Function
    Public Overrides Function GetChannelReading() As Decimal

        Dim sOutput As String = String.Empty
        Dim powerReading As Decimal

        Query("read?", sOutput)
        Try
            ' Only the first space-separated token is parsed, so a reply such as "-12.34 dBm"
            ' yields -12.34. An empty or non-numeric first token fails Decimal.Parse and is
            ' rethrown as InstrumentException with the raw reply.
            Dim st() As String = Split(sOutput, " ")

            powerReading = Decimal.Parse(st(0), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
            Return powerReading
        Catch ex As Exception
            Throw New InstrumentException("Failed to get power reading: " & sOutput, ex)
        End Try
    End Function
   
    ''' <summary>
    ''' This override and every one after it down to GetCwDutyCycle throws NotSupportedException
    ''' without contacting the meter, so callers holding a PowerMeter_Base reference must expect
    ''' that exception for these operations.
    ''' </summary>
    Public Overrides Function TriggerImmediate(ByVal channelNumber As PowerMeter_Base.ChannelNumber) As Decimal
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Function

    Public Overrides Sub SetTriggerLevel(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal level As Double)
       Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

   
    Public Overrides Sub SetTriggerDelay(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal delayInSec As Double)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetTriggerEdge(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal edgeType As Integer)
       Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Function GetSensorInfo(ByVal sensorUsed As PowerMeter_Base.SensorPort) As String
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Function

    Public Overrides Sub SetAutoLowLevelAveraging(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal lowLevelAvgMode As PowerMeter_Base.LowLevelAveragingMode)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")

    End Sub

    Public Overrides Sub SetChannelConfiguration(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal channelConfig As PowerMeter_Base.ChannelConfiguration)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetChannelResolution(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal resolution As Integer)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub Calibrate0dBm(ByVal sensorUsed As PowerMeter_Base.SensorPort)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetSensorMeasurementMode(ByVal port As PowerMeter_Base.SensorPort, ByVal mode As PowerMeter_Base.SensorMeasurementMode)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetDutyCycleState(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal state As InstrumentObject.State)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Function GetDutyCycleState(ByVal sensorUsed As PowerMeter_Base.SensorPort) As InstrumentObject.State
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Function

    Public Overrides Sub SetRangeHold(ByVal port As PowerMeter_Base.SensorPort, ByVal mode As PowerMeter_Base.SensorRangeMode)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub Zero(ByVal sensorUsed As PowerMeter_Base.SensorPort)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetOperationMode(ByVal mode As PowerMeter_Base.OperationMode)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetTriggerSource(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal source As PowerMeter_Base.TriggerSource)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetTriggerArmingState(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal armState As InstrumentObject.State)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Sub SetCwDutyCycle(ByVal sensorUsed As PowerMeter_Base.SensorPort, ByVal dutyCycle As Double)
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Sub

    Public Overrides Function GetCwDutyCycle(ByVal sensorUsed As PowerMeter_Base.SensorPort) As Double
        Throw New NotSupportedException("Unsupported method in Elva DPM Power Meter.")
    End Function

    ''' <summary>
    ''' Accepts 1 to 250 inclusive. The command text is built first but written only inside that
    ''' range, and it is followed by the 1.2 s pause. Out-of-range values such as 0 or 251 send
    ''' nothing and throw InstrumentException with an inner ArgumentException naming the value. This
    ''' is not an override, so it can be reached only through an ELVA_DPM reference.
    ''' </summary>
    Public Sub SetAveraging(ByVal avgValue As Integer)

        Dim cmd As String = "calc:aver:coun " & avgValue
        If avgValue >= 1 And avgValue <= 250 Then
            Write(cmd)
            ' The following Sleep period is to avoid response collision
            System.Threading.Thread.Sleep(1200)
        Else
            Throw New InstrumentException("Averaging value must be a number between 1 to 250", New ArgumentException("Avg Value: " & avgValue))

        End If

    End Sub

#End Region

End Class
