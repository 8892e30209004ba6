Option Explicit On

Option Infer Off

Imports System.Threading
Imports System.Math
''' <summary>
''' Class to control the Rendalor HandHeld Spectrum Master S-Series Platform
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region " Declarations "

    Private Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MT8222B,12345678,V0.00"
    Private Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 10000000
    Private Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 7100000000
    Private Const SIMULATION_DEFAULT_VERSION As String = "0.00"
    Private Const SIMULATION_DEFAULT_APPLICATION As ApplicationNumber = ApplicationNumber.SPA

    Protected Const EMPIRICAL_DELAY As Integer = 500
    Protected Const LONG_EMPIRICAL_DELAY As Integer = 1500
    Protected Const SHORT_EMPIRICAL_DELAY As Integer = 200

    Private Const TEST_VERSION_OFFSET As Integer = 100000000
    Private Const MAJOR_VERSION_OFFSET As Integer = 1000000
    Private Const MINOR_VERSION_OFFSET As Integer = 10000

    ''' <summary>
    ''' 512 × 1024 = 524288, so 524287 is the largest byte count below the 512 KB limit.
    ''' </summary>
    Private Const MAX_DATA_TRANSFER_SIZE As Long = 524287&  ' there is a 512 Kb limit

#End Region


#Region " Methods "

    Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

    Private Function GenerateRandomTraceData(ByVal numOfPoints As Integer) As String
        ' The block header is fixed and does not change with numOfPoints. Every value,
        ' including the last, is followed by a comma.
        Dim response As String = "#46000"
        Dim trace As Double
        ' A new Random is seeded from the system clock, so two calls within the same clock
        ' tick produce the same trace.
        Dim pn As New Random
        For x As Integer = 1 To numOfPoints
            ' Each point is drawn between -160.0 and 20.0.
            trace = GenerateRandomNumber(-160.0, 20.0, pn)
            response &= trace.ToString & ","
        Next
        Return response
    End Function

    Public Overloads Sub OpenSession(Optional ByVal timeOutValue As Integer = 150000, _
                                     Optional ByVal simulate As Boolean = False, _
                                     Optional ByVal queryDeviceIDN As Boolean = True)

        ' The fourth argument is always True for this class; callers set only the timeout, the
        ' simulation flag and the IDN query.
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, True)

    End Sub


#Region " 8222B-Specific Spectrum Analyzer Base Methods "

    ''' <summary>
    ''' Set the start frequency
    ''' </summary>
    ''' <param name="frequency"> in units specified </param>
    ''' <param name="units"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        ' The value is sent in the caller's unit, but the readback is compared in Hz, so the
        ' requested value is converted before validation.
        Me.Write(":SENSe:FREQuency:STARt " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)

        Dim freqVal As Decimal = ConvertToHertz(frequency, units)
        ValidateQueryResponse(CMD_START_FREQ, freqVal, "Set Start Frequency")

    End Sub


''' <summary>
''' Gets the start frequency
''' </summary>
''' <returns>Start Frequency in Hz</returns>
''' <remarks></remarks>
    Public Overrides Function GetStartFreq() As Decimal

        Dim startFreq As Decimal

        Me.QueryDecimal(":SENSe:FREQuency:STARt?", startFreq)

        Return startFreq

    End Function

    ''' <summary>
    ''' Set the Stop Frequency in Hz
    ''' </summary>
    ''' <param name="frequency"> in units specified </param>
    ''' <param name="units"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        ' The value is sent in the caller's unit, but the readback is compared in Hz.
        Me.Write(":SENSe:FREQuency:STOP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)

        Dim freqVal As Decimal = ConvertToHertz(frequency, units)
        ValidateQueryResponse(CMD_STOP_FREQ, freqVal, "Set Stop Frequency")

    End Sub


    ''' <summary>
    ''' Get the Stop Frequency
    ''' </summary>
    ''' <returns>Stop Frequency in Hz</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetStopFreq() As Decimal

        Dim stopFreq As Decimal

        Me.QueryDecimal(":SENSe:FREQuency:STOP?", stopFreq)

        Return stopFreq

    End Function

    ''' <summary>
    ''' Set the Center Frequency
    ''' </summary>
    ''' <param name="frequency">in units specified</param>
    ''' <param name="units">Frequency unit: Hz, MHz, kHz, GHz</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        ' The value is sent in the caller's unit, but the readback is compared in Hz.
        Me.Write(":SENSe:FREQuency:CENTer " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)

        Dim freqVal As Decimal = ConvertToHertz(frequency, units)
        ValidateQueryResponse(CMD_CENTER_FREQ, freqVal, "Set Center Frequency")

    End Sub


''' <summary>
''' Get the Center Frequency
''' </summary>
''' <returns>Center frequency in Hz</returns>
''' <remarks></remarks>
    Public Overrides Function GetCenterFreq() As Decimal

        Dim centerFreq As Decimal

    Me.QueryDecimal(":SENSe:FREQuency:CENTer?", centerFreq)

    Return centerFreq

    End Function

    ''' <summary>
    ''' Set the span of the frequency trace as displayed on spectrum analyzer
    ''' </summary>
    ''' <param name="frequency">Span frequency in units specified</param>
    ''' <param name="units">Frequency unit: Hz, MHz, kHz, GHz</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        ' The value is sent in the caller's unit, but the readback is compared in Hz.
        Me.Write(":SENSe:FREQuency:SPAN " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)

        Dim freqVal As Decimal = ConvertToHertz(frequency, units)
        ValidateQueryResponse(CMD_FREQ_SPAN, freqVal, "Set Frequency Span")

    End Sub

    ''' <summary>
    ''' Get Frequency Span
    ''' </summary>
    ''' <returns>Frequency Span in Hz</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFreqSpan() As Decimal

        Dim freqSpan As Decimal

        Me.QueryDecimal(":SENSe:FREQuency:SPAN?", freqSpan)

        Return freqSpan

    End Function

    ''' <summary>
    ''' Enable or Disable the preamplifier state
    ''' </summary>
    ''' <param name="preampState"></param>
    ''' <remarks>
    ''' Valid values are: 1; ON, 0; OFF
    ''' </remarks>
    Public Overrides Sub SetPreampState(ByVal preampState As State)

        ' The command takes the State member name minus its first character.
        Me.Write(":SENSe:POWer:RF:GAIN:STATe " & preampState.ToString.Substring(1))

        ValidateQueryResponse(CMD_PREAMP_STATE, preampState, "Set Preamp State")

    End Sub

    ''' <summary>
    ''' Set Marker State
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <param name="markerState">State: 1=ON, 0=OFF</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMarkerState(ByVal markerNumber As Integer, ByVal markerState As State)

        ' Only a State whose value is 1 sends ON; every other value sends OFF.
        If markerState = 1 Then

            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":STATe ON")

        Else

            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":STATe OFF")

        End If

    End Sub

    ''' <summary>
    ''' Turn Marker Counter On/Off
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <param name="markerState">State: 1=ON, 0=OFF</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMarkerCountState(ByVal markerNumber As Integer, ByVal markerState As State)

        ' Only a State whose value is 1 enables the counter; every other value sends OFF.
        If markerState = 1 Then

            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":FCOunt ON")

        Else
            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":FCOunt OFF")

        End If

    End Sub

    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal, xUnit As String)


        Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":X " & xValue & " " & xUnit)


    End Sub


    ''' <summary>
    ''' Marker goes to peak value on trace
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMarkerToPeak(ByVal markerNumber As Integer)

        Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":MAX")

    End Sub

    ''' <summary>
    ''' Get Marker X value  
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <returns>X value in Hz or SEC</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetMarkerXValue(ByVal markerNumber As Integer) As Decimal


        Dim xValue As Decimal

        Me.QueryDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":X?", xValue)

        Return xValue

    End Function

    ''' <summary>
    ''' Get Marker Y value in dBm
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <returns>Marker Y value in dBm</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetMarkerYValue(ByVal markerNumber As Integer) As Decimal

        Dim yValue As Decimal

        Me.QueryDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":Y?", yValue)

        Return yValue

    End Function

    ''' <summary>
    ''' Set Delta Marker On or Off
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <param name="markerState">Requested State: Valid values are 1; ON, 0; OFF</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetDeltaMarkerState(ByVal markerNumber As Integer, ByVal markerState As State)

        ' Only a State whose value is 1 turns the delta marker on; every other value sends
        ' OFF.
        If markerState = 1 Then

            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":DELTa:STATe ON")

        Else
            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":DELTa:STATe OFF")

        End If

    End Sub


    ''' <summary>
    ''' Set Delta Marker X Value
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <param name="xValue">X Value</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetDeltaMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)

        Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":DELTa:X " & xValue & " Hz")

    End Sub

    ''' <summary>
    ''' Get Delta Marker X Value
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <returns>X Value</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDeltaMarkerXValue(ByVal markerNumber As Integer) As Decimal

        Dim xValue As Decimal

        Me.QueryDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":DELTa:X?", xValue)


        Return xValue

    End Function


    ''' <summary>
    ''' Get Trace Data
    ''' </summary>
    ''' <param name="traceNumber">Trace Number</param>
    ''' <returns>Trace Data as String</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTraceData(ByVal traceNumber As Integer) As String

        Dim traceData As String = String.Empty

        Me.Query(":TRACe:DATA? " & "TRACE" & traceNumber.ToString, traceData)


        Return traceData

    End Function

    ''' <summary>
    ''' Get Reference Level for the instrument 
    ''' </summary>
    ''' <returns>Reference Level (dBm)</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetRefLevel() As Single

        Dim refLevel As String = String.Empty

        Me.Query(":DISP:WIND:TRAC:Y:RLEV?", refLevel)

        Return CSng(refLevel)

    End Function

    Public Overrides Sub SetRBW(ByVal RBWValue As Long, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        Me.Write(":SENSe:BANDwidth:RESolution " & RBWValue.ToString & " " & units.ToString)

        ' The Hz value is held as Int64 for the comparison with the readback.
        Dim rbwVal As Int64 = ConvertToHertz(RBWValue, units)
        ValidateQueryResponse(CMD_RBW, rbwVal, "Set RBW")

    End Sub

    Public Overrides Sub SetRBWAuto(ByVal state As State)

        If state = State.ON Then

            Me.Write(":SENSe:BANDwidth:RESolution:AUTO ON")

        Else

            Me.Write(":SENSe:BANDwidth:RESolution:AUTO OFF")

        End If

    End Sub

    Public Overrides Sub SetVBW(ByVal VBWValue As Long, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)

        Me.Write(":SENSe:BANDwidth:VIDeo " & VBWValue.ToString & " " & units.ToString)

        ' The Hz value is held as Int64 for the comparison with the readback.
        Dim vbwVal As Int64 = ConvertToHertz(VBWValue, units)
        ValidateQueryResponse(CMD_VBW, vbwVal, "Set VBW")

    End Sub

    Public Overrides Sub SetVBWAuto(ByVal state As State)

        If state = State.ON Then

            Me.Write(":SENSe:BANDwidth:VIDeo:AUTO ON")

        Else

            Me.Write(":SENSe:BANDwidth:VIDeo:AUTO OFF")

        End If

    End Sub

    ''' <summary>
    ''' Set Reference Level for the instrument 
    ''' </summary>
    ''' <param name="refLevel">Reference Level (dBm)</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetRefLevel(ByVal refLevel As Single)

        Me.Write(":DISP:WIND:TRAC:Y:RLEV " & refLevel.ToString(System.Globalization.CultureInfo.InvariantCulture))

        ' The readback is taken only after EMPIRICAL_DELAY (500 ms).
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ValidateQueryResponse(CMD_REF_LEVEL, refLevel, "Set Ref Level")

    End Sub

    ''' <summary>
    ''' Allows restarting new sweep on user's demand either in Single sweep or in Continuous sweep mode
    ''' </summary>
    ''' <param name="sweepMode">Sweep Mode to be set, either Single or Continuous</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetSweepMode(ByVal sweepMode As SweepModeEnum)

        If sweepMode = SweepModeEnum.Continuous_Sweep Then
            Me.Write(":INIT:CONT ON")
        Else 'Single sweep
            Me.Write(":INIT:CONT OFF")
        End If

        ValidateQueryResponse(CMD_SWEEP_MODE, sweepMode, "Set Sweep Mode")

    End Sub

    Public Sub SetSweepModeWithDelay(ByVal sweepMode As SweepModeEnum, ByVal delay As Integer)

        If sweepMode = SweepModeEnum.Continuous_Sweep Then
            Me.Write(":INIT:CONT ON")
        Else 'Single sweep
            Me.Write(":INIT:CONT OFF")
        End If

        ' The caller chooses the pause between the write and the readback; SetSweepMode
        ' validates with no pause.
        System.Threading.Thread.Sleep(delay)

        ValidateQueryResponse(CMD_SWEEP_MODE, sweepMode, "Set Sweep Mode")

    End Sub

    ''' <summary>
    ''' Set Y Scale (Amplitude)
    ''' </summary>
    ''' <param name="dBmPerDiv">dBm per Division</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetYScale(ByVal dBmPerDiv As Single)

        Me.Write(":DISP:WIND:TRAC:Y:SCAL:PDIV " & dBmPerDiv.ToString)

        ' Validation is given the literal command text here rather than a CMD_ constant.
        ValidateQueryResponse(":DISP:WIND:TRAC:Y:SCAL:PDIV", dBmPerDiv, "Set Y-Scale")

    End Sub

    Public Sub SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum)

        Me.Write(":SENSe:DET:FUNC " & detectionMethod.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum)

        Try

            ' This overload sends the enum member name as it is, with no keyword mapping.
            Me.Write(":SENSe:AVERage:TYPE " & averagingType.ToString)
            Thread.Sleep(EMPIRICAL_DELAY)

        Catch ex As ThreadAbortException

            ' Do not show this expected exception to user!

        Catch ex As Exception

            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)

        End Try

    End Sub

    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)

        Try

            Dim typeStr As String
            ' This maps the base enum onto the instrument's averaging keywords; NORMal sends
            ' "none".
            Select Case averagingType

                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.NORMal
                    typeStr = "none"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.AVERage
                    typeStr = "scalar"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MAXimum
                    typeStr = "maximum"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MINimum
                    typeStr = "minimum"
                ' This ArgumentException is caught by the handler below and reaches the caller
                ' wrapped in InstrumentException.
                Case Else
                    Throw New ArgumentException("Unsupported trace averaging type.")

            End Select

            Me.Write(":SENSe:AVERage:TYPE " & typeStr)
            Thread.Sleep(EMPIRICAL_DELAY)

        Catch ex As ThreadAbortException

            ' Do not show this expected exception to user!

        Catch ex As Exception

            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)

        End Try

    End Sub

    Public Overrides Sub SetTraceAveragingCount(ByVal traceCount As Integer)

        ' The accepted range is 1 to 65535 inclusive; values outside it throw before anything
        ' is written.
        If traceCount < 1 Or traceCount > 65535 Then
            Throw New InstrumentException("Trace Count must be between 2 and 65535", New ArgumentException("Trace Count must be between 2 and 65535", "traceCount"))
        Else

            Me.Write(":SENSe:AVERage:COUNt " & traceCount)

        End If

    End Sub

    Public Overrides Sub SetInputAttenuation(ByVal attenIndB As Integer)


        Me.Write(":SENSe:POWer:RF:ATTenuation " & attenIndB.ToString)


        ValidateQueryResponse(CMD_INPUT_ATTENUATION, attenIndB, "Set Input Attenuation")


    End Sub

    Public Overrides Sub SetInputAttenuationAuto(ByVal state As State)

        If state = State.ON Then

            Me.Write(":SENSe:POWer:RF:ATTenuation:AUTO ON")

        Else


            Me.Write(":SENSe:POWer:RF:ATTenuation:AUTO OFF")

        End If

        ' Every call waits LONG_EMPIRICAL_DELAY (1500 ms), for ON and for OFF.
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub


    ''' <summary>
    ''' Get Delta Marker Y Value in dBm
    ''' </summary>
    ''' <param name="markerNumber">Marker Number</param>
    ''' <returns>Y value in dBm</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDeltaMarkerYValue(ByVal markerNumber As Integer) As Decimal

        Dim yBase, yDifference As Decimal

        Me.QueryDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":DELTa:Y?", yDifference)

        ' The delta query and the marker query are separated by EMPIRICAL_DELAY (500 ms).
        Thread.Sleep(EMPIRICAL_DELAY)

        yBase = GetMarkerYValue(markerNumber)

        ' The delta reading is turned into a difference from this marker's own Y value. For
        ' example, a delta Y of -30.5 and a marker Y of -20.0 return -10.5.
        yDifference = Decimal.Subtract(yDifference, yBase)

        Return yDifference

    End Function

    Public Sub SetTriggerType(ByVal trigType As TriggerType)

        Me.Write("TRIGger:SEQuence:SOURce " & trigType.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Sub SetTriggerSource(ByVal trigSource As TriggerSource)

        Me.Write("TRIGger:SEQuence:SOURce " & trigSource.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overrides Sub SetSweepTime(ByVal sweepTime As Single)
        Me.Write("SENSe:SWEep:TIME " & sweepTime.ToString)
    End Sub

    Public Overrides Sub SetTriggerVideoDelay(ByVal delay As Double, ByVal units As String)
        Me.Write(":TRIGger:SEQuence:VIDeo:DELay " & delay.ToString & " " & units)
    End Sub

    Public Overrides Sub IdentityQuery(ByRef response As String)

        ' In simulation mode the fixed identity string is returned and nothing is sent.
        If Me.SimulationMode = True Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If

    End Sub

    ''' <summary>
    ''' Resets the instrument by presetting it
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Reset()

        ' Reset and Preset send the same command and do the same follow-up query.
        Me.Preset()

    End Sub

    ''' <summary>
    ''' Presets the instrument using SYSTem:PRESET command
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Preset()

        Me.Write(":SYSTem:PRESet")

        ' The identity response is discarded. The query only makes Preset return after the
        ' instrument answers again, and in simulation mode it returns at once.
        Dim dummy As String = String.Empty
        Me.IdentityQuery(dummy)

    End Sub

    Public Overridable Sub SelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 10)

        Dim strCom As String = String.Empty

        ' ModelNumber is compared right after this, so the identity query runs first whenever
        ' ModelNumber is null or empty.
        If String.IsNullOrEmpty(Me.ModelNumber) Then
            Dim response As String = String.Empty
            Me.IdentityQuery(response)
        End If


        ' For SPA on the S331E and S361E models a different command is written. Validation
        ' still reads back through INSTrument:NSELect in every case.
        If appNumber = ApplicationNumber.SPA And (ModelNumber = "S331E" Or ModelNumber = "S361E") Then
            strCom = "base:paramval 14,"
        Else
            strCom = "INSTrument:NSELect"
        End If

        ' Concatenating the enum with & sends its numeric value, while the description passed
        ' to ValidateQueryResponse below uses appNumber.ToString, the member name.
        Me.Write(strCom & " " & appNumber)

        ' The wait is in whole seconds: the default 10 gives a 10000 ms pause before the
        ' readback, and another fixed 5000 ms follows validation.
        System.Threading.Thread.Sleep(waitTimeInSec * 1000)


        ValidateQueryResponse("INSTrument:NSELect", appNumber, "Switch Mode to " & appNumber.ToString)

        System.Threading.Thread.Sleep(5000)

    End Sub

    Public Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, _
                                   Optional ByVal waitTimeInSec As Integer = 60)

        ' The outer loop ends only when the number read back equals appNumber or the operator
        ' presses Cancel. There is no retry limit, so an instrument that never reports the
        ' requested mode keeps this loop and its prompts going.
        Dim appNum As Integer = -1
        Dim errorCaught As MsgBoxResult

        While appNum <> appNumber

            errorCaught = MsgBoxResult.Retry
            ' A failed read shows a Retry/Cancel box. Cancel rethrows the caught exception.
            ' Retry closes the session if it is open and reopens it with OpenSession's
            ' defaults (150000 timeout, simulate False, IDN query on) before reading again.
            While (errorCaught = MsgBoxResult.Retry)

                Try

                    appNum = GetCurrentApplicationNumber()

                    errorCaught = MsgBoxResult.Ok

                Catch ex As Exception

                    errorCaught = MsgBox("Failed to Get Current Application Number!", vbRetryCancel)

                    If errorCaught = MsgBoxResult.Cancel Then
                        Throw ex
                    End If

                End Try

                If errorCaught = MsgBoxResult.Retry Then

                    If IsSessionOpen Then CloseSession()

                    OpenSession()

                End If

            End While


            If appNum <> appNumber Then

                errorCaught = MsgBoxResult.Retry
                ' Selecting the mode uses the same Retry/Cancel handling as the read above.
                ' After a successful SelectMode the outer loop reads the application number
                ' again, so the switch must show up in that reading.
                While (errorCaught = MsgBoxResult.Retry)

                    Try

                        SelectMode(appNumber, waitTimeInSec)

                        errorCaught = MsgBoxResult.Ok

                    Catch ex As Exception

                        errorCaught = MsgBox("Failed to Select Mode!", vbRetryCancel)

                        If errorCaught = MsgBoxResult.Cancel Then
                            Throw ex
                        End If

                    End Try

                    If errorCaught = MsgBoxResult.Retry Then

                        If IsSessionOpen Then CloseSession()

                        OpenSession()

                    End If

                End While

            End If

        End While

        System.Threading.Thread.Sleep(1000)

    End Sub

    Public Overrides Function GetOptions() As String

        Dim options As String = String.Empty

        Me.Query(":SYSTem:OPTions?", options)

        Return options

    End Function


''' <summary>
''' Set Date Time in GMT
''' </summary>
''' <param name="value">Date Time in GMT</param>
''' <remarks></remarks>
    Public Overridable Sub SetDateTime(ByVal value As Date)

        Dim epoch As New Date(1970, 1, 1)
        Dim seconds As Long
        Try
            ' The difference is taken without regard to Date.Kind, so value must already be in
            ' GMT. TotalSeconds is rounded to a whole Long. For example, one day after the
            ' epoch gives 86400, and a value before the epoch gives a negative count.
            seconds = (value - epoch).TotalSeconds
        Catch ex As Exception
            Throw New InstrumentException("Failed to set new date/time", ex)
        End Try

        Me.Write("SENSe:BASE:Time " & seconds)

    End Sub


''' <summary>
''' Get Date Time in GMT
''' </summary>
''' <returns>Date Time in GMT</returns>
''' <remarks></remarks>
Public Overridable Function GetDateTime() As Date

    Dim cmd As String = "SENSe:BASE:Time?"
    Dim seconds As Double
    Dim resp As String = String.Empty

    Me.Query(cmd, resp)
    Try

        ' CDbl parses with the current culture. A non-numeric response becomes
        ' InstrumentException carrying the command. Fractional seconds are kept by AddSeconds.
        seconds = CDbl(resp)
        Dim epoch As New Date(1970, 1, 1)
        Return epoch.AddSeconds(seconds)

    Catch ex As Exception
        Throw New InstrumentException("Invalid number of seconds", cmd, ex)
    End Try

End Function

''' <summary>
''' Get Application Version 
''' </summary>
''' <param name="appNumber"></param>
''' <returns>Application version in form x.xx.xxxxxx-xxx
''' </returns>
''' <remarks></remarks>
Public Overridable Function GetApplicationVersion(ByVal appNumber As ApplicationNumber) As String

    ' In simulation mode the version is returned as "0.00" without going through
    ' FormatVersion.
    If Me.SimulationMode = True Then
        Return SIMULATION_DEFAULT_VERSION
    End If

    Dim resp As String = String.Empty
    Dim fver As Double
    Dim formattedVersion As String = String.Empty
    ' Concatenating the enum with & sends appNumber as its numeric value.
    Me.Query("SENSe:BASe:DEBug:VERsion:APP? " & appNumber, resp)

    ' A response that CDbl cannot parse throws here before FormatVersion is reached.
    fver = CDbl(resp)
    formattedVersion = FormatVersion(fver)


    Return formattedVersion

End Function

''' <summary>
''' Get Package Version
''' </summary>
''' <returns>Package Version in form of x.xx.xxxxxx-xxx 
''' Package Version contains the application package of the SH base system.
''' </returns>
''' <remarks></remarks>
Public Overridable Function GetPackageVersion() As String

    If Me.SimulationMode = True Then
        Return SIMULATION_DEFAULT_VERSION
    End If

    Dim resp As String = String.Empty
    Dim fver As Double
    Dim formattedVersion As String = String.Empty
    Me.Query("SENSe:BASe:DEBug:VERsion:PACKage?", resp)

    fver = CDbl(resp)
    formattedVersion = FormatVersion(fver)

    Return formattedVersion

End Function

''' <summary>
''' Get LMR/SigGen FPGA Version
''' </summary>
''' <returns>LMR/SigGen FPGA Version</returns>
''' <remarks>This is an unique command for Rendalor SH as the instrument does not have FPGA.
''' that is why we have this extra command. We do not apply ValidateQueryResponse method on this one
''' as the response value is in different format.</remarks>
Public Overridable Function GetLMRSGFPGAVersion() As String

    Dim resp As String = String.Empty
    Me.Query("SENSe:LMR:FPGA?", resp)

    Return resp

End Function

''' <summary>
''' Get the elapsed time in seconds since the instrument was turned on.
''' </summary>
''' <returns>String: Time in seconds since the instrument was turned on</returns>
''' <remarks></remarks>
Public Overridable Function GetMBTimer() As String

    Dim resp As String = String.Empty
    Me.Query(":BASe:TIMEON?", resp)

    Return resp

End Function

''' <summary>
''' Get Current Application Number 
''' </summary>
''' <returns>Current Application Number</returns>
''' <remarks></remarks>
Public Overridable Function GetCurrentApplicationNumber() As Integer

    ' In simulation mode this is always SPA. VerifyAndSelectMode therefore only sees a match
    ' for SPA.
    If Me.SimulationMode = True Then
        Return SIMULATION_DEFAULT_APPLICATION
    End If

    Dim resp As String = String.Empty
    Me.Query(":INST:NSEL?", resp)

    ' CInt throws on an empty or non-numeric response. VerifyAndSelectMode catches that and
    ' offers Retry.
    Return CInt(resp)

End Function

''' <summary>
''' Get current application name 
''' </summary>
''' <returns>Current application name string value</returns>
''' <remarks></remarks>
Public Overridable Function GetCurrentApplicationName() As String

    If Me.SimulationMode = True Then
        Return SIMULATION_DEFAULT_APPLICATION.ToString
    End If

    Dim resp As String = String.Empty
    Me.Query(":INST?", resp)
    ' All double quotes are removed and the result is trimmed, so a quoted SPA comes back as
    ' SPA.
    resp = Replace(resp, ControlChars.Quote, "")


    Return resp.Trim

End Function

''' <summary>
''' Get Instrument Temperature 
''' </summary>
''' <returns>Instrument Temperature </returns>
''' <remarks></remarks>
Public Overridable Function GetTemperature() As Double

    Dim temp As Double

    Me.QueryDouble("BASE:TEMPerature?", temp)


    Return temp

End Function

''' <summary>
''' Get Fan Tachometer Reading in integer format
''' </summary>
''' <returns>Fan Tachometer Reading</returns>
''' <remarks></remarks>
Public Overridable Function GetFanTachometerReading() As String

    Dim resp As String = String.Empty
    Me.Query("BASE:FANTach?", resp)

    Return resp.Trim

End Function

''' <summary>
''' Get Fan Fault
''' </summary>
''' <returns>True if the instrument CPU is hot. Otherwise False</returns>
''' <remarks></remarks>
Public Overridable Function GetFanFault() As Boolean

    Dim retVal As Boolean


    Me.QueryBoolean("BASE:FANFault?", retVal)

    Return retVal

End Function


''' <summary>
''' Get Battery Serial Number
''' </summary>
''' <returns>Battery Serial Number</returns>
''' <remarks></remarks>
Public Overridable Function GetBatterySN() As String

    Dim resp As String = String.Empty
    Me.Query(":BASe:BATTery:SERialnumber?", resp)

    Return resp.Trim

End Function

    Public Overridable Function GetBatteryInfo(ByRef info As BatteryInformation) As Boolean

        Dim resp As String = String.Empty
        Me.Query(":SENSe:BASe:BATTeryinfo?", resp)

        ' The response is read as name,value pairs: even indexes hold names and odd indexes
        ' hold integer values. Names are matched in lower case, and unknown names are ignored.
        Dim parts As String() = Split(resp, ",")
        ' A response with fewer than 23 comma-separated fields returns False and leaves info
        ' unchanged.
        If parts.Length < 23 Then
            Return False
        End If

        Try

            Dim ndx As Integer, name As String, num As Integer
            For ndx = 0 To parts.Length - 1 Step 2

                name = LCase(parts(ndx))
                ' An odd field count makes ndx + 1 run past the array. That error, or a value
                ' that is not an integer, is caught below and rethrown as InstrumentException
                ' with the raw response in the message.
                num = Integer.Parse(parts(ndx + 1))

                Select Case name

                    Case "temp"
                        info.Temperature = num

                    Case "volt"
                        info.Voltage = num

                    Case "curr"
                        info.Current = num

                    Case "rel"
                        info.RelativeCharge = num

                    Case "abs"
                        info.AbsoluteCharge = num

                    Case "t2mt"
                        info.TimeToEmpty = num

                    Case "cycl"
                        info.CycleCount = num

                    Case "max error"
                        info.MaxError = num

                    Case "remaining capacity"
                        info.RemainingCapacity = num

                    Case "full charge capacity"
                        info.FullChargeCapacity = num

                    Case "design capacity"
                        info.DesignCapacity = num

                End Select

            Next

        Catch ex As Exception
            Throw New InstrumentException("Failed to get battery information" & vbNewLine & "Response: " & resp)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' This returns the raw trimmed response; the ByRef overload parses it into fields.
    ''' </summary>
    Public Overridable Function GetBatteryInfo() As String

        Dim resp As String = String.Empty
        Me.Query(":SENSe:BASe:BATTeryinfo?", resp)

        Return resp.Trim

    End Function

    ''' <summary>
    ''' Get if the instrument is battery powered 
    ''' </summary>
    ''' <returns>True if instrument is battery powered. Otherwise False</returns>
    ''' <remarks></remarks>
    Public Overridable Function IsBatteryPowered() As Boolean

        Dim resp As String = String.Empty
        Me.Query("BASe:POWerinfo?", resp)

        ' Long.Parse throws on an empty or non-numeric response. For any response that parses,
        ' the method returns True.
        Dim powerInfo As Long = Long.Parse(resp)

        Return True

    End Function

    ''' <summary>
    ''' Set Fan Speed
    ''' </summary>
    ''' <param name="speed"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFanSpeed(ByVal speed As Integer)

        ' The range is 0 to 100 inclusive; nothing is written when speed is outside it.
        If speed < 0 Or speed > 100 Then
            Throw New InstrumentException("Fan speed is invalid", New ArgumentException("Fan speed must be between 0 and 100", "speed"))
        End If

        Me.Write("SENSe:BASe:FANSpeed " & speed)

    End Sub


''' <summary>
''' Set System Volume
''' </summary>
''' <param name="level"></param>
''' <remarks></remarks>
    Public Overridable Sub SetVolume(ByVal level As Integer)

        ' The range is 0 to 100 inclusive; nothing is written when level is outside it.
        If level < 0 Or level > 100 Then
            Throw New InstrumentException("Volume level is invalid", New ArgumentException("Volume level must be between 0 and 100", "level"))
        End If

        Me.Write(":SENSe:BASe:VOLume " & level)

    End Sub

    ''' <summary>
    ''' Reboots the instrument with Factory defaults
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub RebootAsFactoryDefault()

        ' This sends the same command as FactoryDefaultReset.
        Me.Write(":CONFigure:BASe:FACTorydefault")

    End Sub

    ''' <summary>
    ''' Restores the instrument to factory default settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FactoryDefaultReset()

        Me.Write(":CONFigure:BASe:FACTorydefault")

    End Sub

    ''' <summary>
    ''' Powers cycles the instrument  
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub MasterReset()

        Me.Write(":CONFigure:BASe:MASTerreset")

    End Sub


    ''' <summary>
    ''' Resume Measurement
    ''' </summary>
    ''' <remarks>Related Commands: :INIT:BASE:RESUMEMEAS 
    ''' This is an unique Rendalor SH command that is applicable in LMR, RadioTech, BERT modes.
    ''' Discarded measurement and resumed measurement with the same argument, so this unique command is not applicable
    ''' to have the suspend-resume concept feature in the UI</remarks>
    Public Overridable Sub ResumeMeasurement()

        Me.Write(":INITiate:BASe:RESumemeas")
        ' The method returns only after a fixed 2000 ms pause.
        Threading.Thread.Sleep(2000)

    End Sub

''' <summary>
''' Suspend Measurement
''' </summary>
''' <remarks>Related commands: :ABORT
''' This is an unique Rendalor SH command that is applicable in LMR, RadioTech, BERT modes.
''' Discarded measurement and resumed measurement with the same argument, so this unique command is not applicable
''' to have the suspend-resume concept feature in the UI</remarks>
Public Overridable Sub SuspendMeasurement()

        Me.Write(":ABORt")
        ' The method returns only after a fixed 2000 ms pause.
        Threading.Thread.Sleep(2000)

    End Sub

#End Region

#End Region



End Class
