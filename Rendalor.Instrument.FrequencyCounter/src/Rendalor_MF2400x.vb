' Drives a frequency counter by sending short text commands through WriteOPC and reading replies
' through Query, both inherited from FrequencyCounter_Base. Each read follows one pattern: clear
' status with *CLS, re-send TRM 1 or trigger with *TRG, then poll a query. A reply equal to the
' zero placeholder counts as not ready, so the code sleeps and polls again, and it throws
' InstrumentException after a fixed number of retries. Before conversion to Decimal, the last two
' characters of the reply are removed, which is the suffix seen in the 0HZ placeholder. The
' GetMeasuredFreq overloads apply channel and resolution settings and then fall through to the
' parameterless read. In simulation mode, identity and frequency reads return a fixed string or a
' random value, with the bounds set by both constructors.
Option Explicit On

Imports Rendalor.Instrument
Imports System.Threading

<Serializable()> Public Class Rendalor_MF2400x
    Inherits FrequencyCounter_Base

#Region "Constants"
    ''' <summary>
    ''' Returned by IdentityQuery in simulation mode in place of a query to the instrument.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MF2412C,12345678,V0.00"
    ''' <summary>
    ''' Lower bound, in Hz, for random simulated readings; the range runs from 10 Hz up to the 20
    ''' GHz upper bound below.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 10
    Private Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 20000000000
#End Region

#Region "Enums"
    ''' <summary>
    ''' Each member's value is the code sent after STSMPL, and its name gives the sample count it
    ''' stands for: _1000 sends code 3.
    ''' </summary>
    Public Enum SampleCountDiscrete
        _10 = 1
        _100 = 2
        _1000 = 3
        _10000 = 4
        _100000 = 5
        _1000000 = 6
    End Enum
    ''' <summary>
    ''' Codes for overlap mode, sent the same way after STSMPL: _16 sends code 4.
    ''' </summary>
    Public Enum SampleCountOverlap
        _2 = 1
        _4 = 2
        _8 = 3
        _16 = 4
        _32 = 5
        _64 = 6
    End Enum
    ''' <summary>
    ''' The value is the code sent after AD, counting up as the attenuation falls: _42dB sends 0 and
    ''' _0dB sends 7.
    ''' </summary>
    Public Enum Input1Attenuator
        _42dB = 0
        _36dB = 1
        _30dB = 2
        _24dB = 3
        _18dB = 4
        _12dB = 5
        _6dB = 6
        _0dB = 7
    End Enum
    ' MF2414B does not implement a '1 MHz'
    Public Enum FrequencyResolution
        ''' <summary>
        ''' Codes 0 to 9 are sent after RES, one per decade; ConvertResolutionInHzToEnum picks the
        ''' member from a value in Hz. Only the first member is given an explicit value, so each
        ''' later member counts up by one.
        ''' </summary>
        _1milliHz = 0   ' 1mHz
        _10milliHz      ' 10mHz
        _100milliHz     ' 100mHz
        _1Hz
        _10Hz
        _100Hz
        _1kHz
        _10kHz
        _100kHz
        _1MHz
    End Enum
    'MF24104A Counter has 3 gates for quick and auto measurements
    Public Enum SamplingRate
        ''' <summary>
        ''' Codes 0 to 12 are sent after SMP; GetMeasuredFreqWithSampleRate maps each member to its
        ''' period in milliseconds.
        ''' </summary>
        _1mSec = 0
        _2mSec
        _5mSec
        _10mSec
        _20mSec
        _50mSec
        _100mSec
        _200mSec
        _500mSec
        _1Sec
        _2Sec
        _5Sec
        _10Sec
    End Enum
#End Region

#Region "Methods"
    ' Set to the default range for MF2412 Frequency Counter
    Protected Overrides Sub InitializeForSimulation()
        ' Both constructors call this, so simulated reads have a range before any other call is
        ' made.
        SetSimulationNumericRange(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, _
                                  SIMULATION_DEFAULT_FREQ_UPPER_BOUND)
    End Sub

    Public Overrides Sub Initialize()
        ' Clears the status registers before the terminator is set, so no stale errors remain from
        ' earlier use.
        WriteOPC("*CLS", 60)
        WriteOPC("TRM 1", 60) 'Sets the termination code to CR+LF for output message from the DUT. (Required for the MF2412)
    End Sub

    ' Characters that make up the id string must be limited to ASCII values 0x20 (decimal 32) through 0x7E (decimal 126)
    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' In simulation, no I/O takes place and the fixed identity string is returned.
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

    ' Measures 1 count and returns the frequency.
    Public Overrides Function GetMeasuredFreq() As Decimal
        If SimulationMode Then
            ' The random value is turned into a string and then parsed back, so simulated readings
            ' go through the same conversion as real replies.
            Return ConvertStringToDecimal(CStr(InstrumentObject.GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound, Nothing)))
        Else
            Dim response As String = ""
            Dim count As Integer = 0
            ' Clear and terminator are sent again before every read, so the reply framing holds
            ' even if other code changed it.
            WriteOPC("*CLS", 60)
            WriteOPC("TRM 1", 60)

            ' Each 0HZ reply adds one to count and sleeps 500 ms. The loop stops when count
            ' exceeds 60, which is after 61 placeholder replies, or about 30.5 s of sleep plus
            ' query time.
            Do
                Query("MCW?", response)
                If response.Trim = "0HZ" Then
                    count = count + 1
                    System.Threading.Thread.Sleep(500)
                End If
            Loop Until (response.Trim <> "0HZ") Or count > 60

            ' Check for frequency measurement failure
            If response.Trim = "0HZ" And count > 60 Then
                Throw New InstrumentException("Failed to get frequency from Rendalor MF2400x Frequency Counter", "MCW?")
            End If
            ' Strips the two-character suffix: "1000HZ" becomes "1000". A reply of exactly two
            ' characters is left empty and returns 0 below.
            response = response.Substring(0, response.Length - 2)
            If String.IsNullOrEmpty(response) Then
                Return 0
            Else
                Return ConvertStringToDecimal(response)
            End If
        End If
    End Function

    ' Rendalor MF2400x does not have the ability to set Expected Freq. command
    ' so this method is only here to keep in order with the abstract method
    ' and allows it to be polymorphic
    Public Overrides Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal) As Decimal
        ' The expected frequency is ignored, and a plain read is made.
        Return GetMeasuredFreq()
    End Function

    ''' <summary>
    ''' Maps the requested resolution to a decade code and applies it before reading: 0.5 Hz selects
    ''' _100milliHz and sends "RES 2".
    ''' </summary>
    Public Overrides Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal, _
                                              ByVal resolutionInHz As Decimal) As Decimal
        ' Convert resolution to the counter's setting
        Dim resolution As FrequencyResolution = ConvertResolutionInHzToEnum(resolutionInHz)

        ' Set resolution of Freq Counter
        SetResolution(resolution)

        Return GetMeasuredFreq()
    End Function

    ''' <summary>
    ''' The channel is set first, so the resolution change and the read both apply to the selected
    ''' input.
    ''' </summary>
    Public Overrides Function GetMeasuredFreq(ByVal channelNumber As FrequencyCounter_Base.ChannelNumber, _
                                              ByVal expectedFreqInHz As Decimal, _
                                              ByVal resolutionInHz As Decimal) As Decimal
        ' Select channel
        SetActiveChannel(channelNumber)

        Return GetMeasuredFreq(expectedFreqInHz, resolutionInHz)

    End Function

    ''' <summary>
    ''' The channel enum is sent as its integer value, and a one-second pause follows before any
    ''' later command.
    ''' </summary>
    Public Overrides Sub SetActiveChannel(ByVal channelNumber As FrequencyCounter_Base.ChannelNumber)
        ' For MF2400A, channel can be 0 or 1, which matches the Enum mapping
        WriteOPC("INPCH " & CInt(channelNumber), 60)
        ' Must wait for 1 second as MF24004A changes channel
        System.Threading.Thread.Sleep(1000)

    End Sub

    ' MEAN: mean value
    ' SDV: standard deviation value
    ' MAX: maximum value
    ' MIN: minimum value
    ' MMM: maximum, mean, and minimum values
    Public Overrides Sub SetStatisticalFunctionType(ByVal funcType As FrequencyCounter_Base.StatisticalFunctionType)
        ' Sends the integer value of the statistic type after STS. SetStatisticalFunctionState
        ' uses the same STS command, so whichever of the two is called last decides the
        ' instrument's setting.
        WriteOPC("STS " & CInt(funcType), 60)
    End Sub

    ''' <summary>
    ''' STSBLK 0 is sent before STSMPL so that the count code is read in discrete mode.
    ''' </summary>
    Public Sub SetDiscreteStatisticalSampleCount(ByVal sampleCount As Rendalor_MF2400x.SampleCountDiscrete)
        ' Set to discrete mode
        WriteOPC("STSBLK 0", 60)
        ' Set sample count
        WriteOPC("STSMPL " & CInt(sampleCount), 60)

    End Sub

    ''' <summary>
    ''' STSBLK 1 is sent first, so the same STSMPL codes select overlap counts of 2 to 64.
    ''' </summary>
    Public Sub SetOverlapStatisticalSampleCount(ByVal sampleCount As Rendalor_MF2400x.SampleCountOverlap)
        ' Set to overlap mode
        WriteOPC("STSBLK 1", 60)
        ' Set sample count
        WriteOPC("STSMPL " & CInt(sampleCount), 60)

    End Sub
    ' MF2400A Counter uses a continuous method of sampling
    Public Overrides Sub SetStatisticalSampleCount(ByVal sampleCount As Integer)

        ' Reads the current mode and maps a raw sample count to the code for that mode. The reply
        ' must look like "STSBLK 0" or "STSBLK 1"; anything else throws.
        Dim actualSampleCount As Integer
        Dim response As String = String.Empty

        Query("STSBLK?", response)
        Dim statisticSampleExtractionResponse As String() = response.Split(" "c)

        If (statisticSampleExtractionResponse(0).Trim.ToUpper = "STSBLK" And statisticSampleExtractionResponse(1).Trim.ToUpper = "0") Then
            ' Discrete Value Method
            If sampleCount < 100 Then
                actualSampleCount = 1
            ElseIf sampleCount >= 100 And sampleCount < 1000 Then
                actualSampleCount = 2
            ElseIf sampleCount >= 1000 And sampleCount < 10000 Then
                actualSampleCount = 3
            ElseIf sampleCount >= 10000 And sampleCount < 100000 Then
                actualSampleCount = 4
            ElseIf sampleCount >= 100000 And sampleCount < 1000000 Then
                actualSampleCount = 5
            ElseIf sampleCount >= 1000000 Then
                actualSampleCount = 6
            End If
        ElseIf (statisticSampleExtractionResponse(0).Trim.ToUpper = "STSBLK" And statisticSampleExtractionResponse(1).Trim.ToUpper = "1") Then
            ' Overlap Value Method
            If sampleCount < 4 Then
                actualSampleCount = 1
            ElseIf sampleCount >= 4 And sampleCount < 8 Then
                actualSampleCount = 2
            ElseIf sampleCount >= 8 And sampleCount < 16 Then
                actualSampleCount = 3
            ElseIf sampleCount >= 16 And sampleCount < 32 Then
                actualSampleCount = 4
            ElseIf sampleCount >= 32 And sampleCount < 64 Then
                actualSampleCount = 5
            ElseIf sampleCount >= 64 Then
                actualSampleCount = 6
            End If
        Else
            Throw New InstrumentException("Failed to get statistic sample extraction method from Rendalor MF2400x Frequency Counter", "STSBLK?")
        End If

        ' Any code outside 1 to 6 is rejected before anything is written.
        If (actualSampleCount < 1 Or actualSampleCount > 6) Then
            Throw New ArgumentOutOfRangeException("sampleCount", sampleCount, "Valid sample count for Rendalor MF2400x Frequency Counter is between 1 and 6")
        End If

        ' Only STSMPL is sent, so the mode read above stays in effect.
        WriteOPC("STSMPL " & CStr(actualSampleCount), 60)
    End Sub

    Public Overrides Sub SetStatisticalFunctionState(ByVal state As InstrumentObject.State)
        ' Off sends STS 0, and any other state sends STS 1.
        If state = InstrumentObject.State.Off Then
            WriteOPC("STS 0", 60)
        Else
            WriteOPC("STS 1", 60)
        End If
    End Sub

    Public Sub SetResolution(ByVal resolution As Rendalor_MF2400x.FrequencyResolution)
        WriteOPC("RES " & CInt(resolution), 60)
    End Sub

    Public Sub SetInput1Attenuation(ByVal attenuation As Rendalor_MF2400x.Input1Attenuator)
        WriteOPC("AD " & CInt(attenuation), 60)
    End Sub

    ' In mean window N, N is sample count number of times
    Public Overrides Function GetStatisticalMean() As Decimal
        Dim response As String = String.Empty
        Dim readAttempts As Integer = 0

        ' The mean type is selected before clear and trigger, so the reading taken afterwards is a
        ' mean. Up to 121 placeholder replies are allowed, about 60.5 s of sleep.
        SetStatisticalFunctionType(FrequencyCounter_Base.StatisticalFunctionType.MEAN)
        WriteOPC("*CLS", 60)
        WriteOPC("*TRG", 60)
        Do
            Query("MSTA?", response)
            If response.Trim = "0HZ" Then
                readAttempts = readAttempts + 1
                System.Threading.Thread.Sleep(500)
            End If
        Loop Until (response.Trim <> "0HZ") Or readAttempts > 120

        ' Check for frequency measurement failure
        If response.Trim = "0HZ" And readAttempts > 120 Then
            Throw New InstrumentException("Failed to get statistical Mean from Rendalor MF2400x Frequency Counter", "MSTA?")
        End If
        ' The same suffix strip as GetMeasuredFreq: "2500HZ" becomes "2500".
        response = response.Substring(0, response.Length - 2)
        If String.IsNullOrEmpty(response) Then
            Return 0
        Else
            Return ConvertStringToDecimal(response)
        End If

    End Function

    ' In max window N, N is sample count number of times
    Public Overrides Function GetStatisticalMax() As Decimal
        Dim response As String = String.Empty
        Dim readAttempts As Integer = 0
        Dim dataArray As String()

        ' For max, the placeholder has two comma-separated fields, "0HZ,0HZ", and polling
        ' continues while the whole reply equals it.
        SetStatisticalFunctionType(FrequencyCounter_Base.StatisticalFunctionType.MAX)
        WriteOPC("*CLS", 60)
        WriteOPC("*TRG", 60)
        Do
            Query("MSTA?", response)
            If response.Trim = "0HZ,0HZ" Then
                readAttempts = readAttempts + 1
                System.Threading.Thread.Sleep(500)
            End If
        Loop Until (response.Trim <> "0HZ,0HZ") Or readAttempts > 120

        ' Check for frequency measurement failure
        If response.Trim = "0HZ,0HZ" And readAttempts > 120 Then
            Throw New InstrumentException("Failed to get statistical Max from Rendalor MF2400x Frequency Counter", "MSTA?")
        End If
        ' Only the first field is kept, with its suffix removed: "5000HZ,4000HZ" yields 5000.
        dataArray = response.Split(","c)
        dataArray(0) = dataArray(0).Substring(0, dataArray(0).Length - 2)
        If String.IsNullOrEmpty(dataArray(0)) Then
            Return 0
        Else
            Return ConvertStringToDecimal(dataArray(0))
        End If
    End Function

    ' In min window N, N is sample count number of times
    Public Overrides Function GetStatisticalMin() As Decimal
        Dim response As String = String.Empty
        Dim readAttempts As Integer = 0
        Dim dataArray As String()

        ' Works the same way as GetStatisticalMax, but selects the MIN type and keeps the first
        ' field of the reply.
        SetStatisticalFunctionType(FrequencyCounter_Base.StatisticalFunctionType.MIN)
        WriteOPC("*CLS", 60)
        WriteOPC("*TRG", 60)
        Do
            Query("MSTA?", response)
            If response.Trim = "0HZ,0HZ" Then
                readAttempts = readAttempts + 1
                System.Threading.Thread.Sleep(500)
            End If
        Loop Until (response.Trim <> "0HZ,0HZ") Or readAttempts > 120

        ' Check for frequency measurement failure
        If response.Trim = "0HZ,0HZ" And readAttempts > 120 Then
            Throw New InstrumentException("Failed to get statistical Min from Rendalor MF2400x Frequency Counter", "MSTA?")
        End If
        dataArray = response.Split(","c)
        dataArray(0) = dataArray(0).Substring(0, dataArray(0).Length - 2)
        If String.IsNullOrEmpty(dataArray(0)) Then
            Return 0
        Else
            Return ConvertStringToDecimal(dataArray(0))
        End If
    End Function

    Public Overrides Sub SetFilterLowerLimit(ByVal lowerLimit As Decimal)
        ' The invariant culture gives a dot separator, and HZ is appended. 1000.5 sends
        ' "LMTL 1000.5HZ".
        WriteOPC("LMTL " & lowerLimit.ToString(System.Globalization.CultureInfo.InvariantCulture) & "HZ", 60)
    End Sub

    Public Overrides Sub SetFilterUpperLimit(ByVal upperLimit As Decimal)
        ' The number is formatted the same way as SetFilterLowerLimit, with a dot separator and HZ
        ' added.
        WriteOPC("LMTU " & upperLimit.ToString(System.Globalization.CultureInfo.InvariantCulture) & "HZ", 60)
    End Sub

    Public Overrides Sub SetStatisticFilterState(ByVal state As InstrumentObject.State)
        ' The integer value of the state enum is sent directly, whereas the other state setters in
        ' this class map Off to 0 explicitly.
        WriteOPC("LMT " & CInt(state), 60)
    End Sub

    Public Sub SetSamplingRate(ByVal rate As Rendalor_MF2400x.SamplingRate)
        'sampling rate does not exist on MF2412/MF2414I instruments for remote control
        WriteOPC("SMP " & CInt(rate), 60)
    End Sub

    'EC Gate Button on MF2412 instruments - Burst Mode Trigger. Leave it disable for normal operation.
    Public Sub SetBurstModeState(ByVal state As InstrumentObject.State)
        ' Off sends BST 0, and any other state sends BST 1.
        If state = InstrumentObject.State.Off Then
            WriteOPC("BST 0", 60)
        Else
            WriteOPC("BST 1", 60)
        End If
    End Sub

    'SamplePeriod operated for the MF2414B counter.
    Public Function GetMeasuredFreqWithSampleRate(Optional ByVal sampleRate As SamplingRate = SamplingRate._500mSec) As Decimal
        ' In simulation, this returns the same kind of random reading as GetMeasuredFreq.
        If SimulationMode Then
            Return ConvertStringToDecimal(CStr(InstrumentObject.GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound, Nothing)))
        Else
            Dim samplePeriodToMilliSecond As Integer = 0
            ' Converts the enum to milliseconds so the waits below match the gate period; any
            ' value that is not defined falls back to 500 ms.
            Select Case sampleRate
                Case SamplingRate._1mSec
                    samplePeriodToMilliSecond = 1
                Case SamplingRate._2mSec
                    samplePeriodToMilliSecond = 2
                Case SamplingRate._5mSec
                    samplePeriodToMilliSecond = 5
                Case SamplingRate._10mSec
                    samplePeriodToMilliSecond = 10
                Case SamplingRate._20mSec
                    samplePeriodToMilliSecond = 20
                Case SamplingRate._50mSec
                    samplePeriodToMilliSecond = 50
                Case SamplingRate._100mSec
                    samplePeriodToMilliSecond = 100
                Case SamplingRate._200mSec
                    samplePeriodToMilliSecond = 200
                Case SamplingRate._500mSec
                    samplePeriodToMilliSecond = 500
                Case SamplingRate._1Sec
                    samplePeriodToMilliSecond = 1000
                Case SamplingRate._2Sec
                    samplePeriodToMilliSecond = 2000
                Case SamplingRate._5Sec
                    samplePeriodToMilliSecond = 5000
                Case SamplingRate._10Sec
                    samplePeriodToMilliSecond = 10000
                Case Else
                    samplePeriodToMilliSecond = 500
            End Select

            Dim response As String = ""
            Dim count As Integer = 0
            WriteOPC("*CLS", 60)
            WriteOPC("TRM 1", 60)
            ' Triggers, then waits one period plus 200 ms before the first poll, and each retry
            ' waits one period. With _500mSec, that is 700 ms, then up to 201 polls of 500 ms,
            ' about 100.5 s.
            WriteOPC("*TRG", 60)
            System.Threading.Thread.Sleep(samplePeriodToMilliSecond + 200)
            Do
                Query("MCW?", response)
                If response.Trim = "0HZ" Then
                    count = count + 1
                    System.Threading.Thread.Sleep(samplePeriodToMilliSecond)
                End If
            Loop Until (response.Trim <> "0HZ") Or count > 200

            ' Check for frequency measurement failure
            If response.Trim = "0HZ" And count > 200 Then
                Throw New InstrumentException("Failed to get frequency from Rendalor MF2400x Frequency Counter", "MCW?")
            End If
            ' Removes the two-character suffix before conversion, as in the other reads.
            response = response.Substring(0, response.Length - 2)
            If String.IsNullOrEmpty(response) Then
                Return 0
            Else
                Return ConvertStringToDecimal(response)
            End If
        End If
    End Function
#End Region

#Region "Utilities"
    ' Counter takes in Resolution command string and not Resolution Frequency Value
    Private Function ConvertResolutionInHzToEnum(ByVal resolutionInHz As Decimal) As FrequencyResolution
        ' Rounds down to a decade, with each lower bound inclusive. 0.009 gives _1milliHz, 0.01
        ' gives _10milliHz, 1000000 or more gives _1MHz, and zero or negative values give
        ' _1milliHz.
        If CDbl(resolutionInHz) < 0.01 Then            ' res is less than 0.01 Hz
            Return FrequencyResolution._1milliHz
        ElseIf CDbl(resolutionInHz) >= 0.01 And CDbl(resolutionInHz) < 0.1 Then       ' res >= 0.01 Hz, res < 0.1 Hz
            Return FrequencyResolution._10milliHz
        ElseIf CDbl(resolutionInHz) >= 0.1 And resolutionInHz < 1 Then        ' res >= 0.1 Hz, res < 1 Hz
            Return FrequencyResolution._100milliHz
        ElseIf resolutionInHz >= 1 And resolutionInHz < 10 Then
            Return FrequencyResolution._1Hz
        ElseIf resolutionInHz >= 10 And resolutionInHz < 100 Then
            Return FrequencyResolution._10Hz
        ElseIf resolutionInHz >= 100 And resolutionInHz < 1000 Then
            Return FrequencyResolution._100Hz
        ElseIf resolutionInHz >= 1000 And resolutionInHz < 10000 Then
            Return FrequencyResolution._1kHz
        ElseIf resolutionInHz >= 10000 And resolutionInHz < 100000 Then
            Return FrequencyResolution._10kHz
        ElseIf resolutionInHz >= 100000 And resolutionInHz < 1000000 Then
            Return FrequencyResolution._100kHz
        Else
            Return FrequencyResolution._1MHz
        End If

    End Function
#End Region

#Region "Constructors"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        ' The base is set up first, so simulation bounds are stored on a fully built instance.
        MyBase.New(interfaceType, address)
        InitializeForSimulation()
    End Sub

    Public Sub New(ByVal resourceName As String)
        ' Mirrors the other constructor, so the simulation range is set whichever way the instance
        ' is created.
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub
#End Region

End Class
