' Drives a handheld analyzer's PIM, power-meter, spot and rover functions by sending text commands
' through the inherited Write, Read, Query, QueryInteger and IdentityQuery calls. Setters format a
' command string, and most then block the calling thread with a fixed Thread.Sleep, so the next
' command is not sent until that pause ends. Getters parse the reply into a number, string, State
' or enum, and throw InstrumentException or a conversion exception on text they don't recognise.
' Several setters confirm the change by reading it back, either through ValidateQueryResponse or a
' matching getter. ModelNumber and SimulationMode are the only shared state consulted, to skip
' instrument traffic for one model or to fabricate trace data.
Imports Rendalor.Instrument.IPConnectivity.VISA
Imports System.Threading

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "Enums"

#End Region

#Region "Constants"
    ' Constants

#End Region

#Region "Structures"

#End Region

#Region "Commands"
    ''' <summary>
    ''' Sleeps LONG_EMPIRICAL_DELAY after the write, like the other DEBug DAC and gain setters here,
    ''' and returns without confirming that the value took effect.
    ''' </summary>
    Public Overridable Sub PIM_SetRefChannelIfDac(ByVal dac As Integer)
        Write("DEBug:PIManalyzer:REFR:IFDAcpot " & dac.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SetTestChannelIfGain(ByVal gain As Integer)
        Write("DEBug:PIManalyzer:TEST:IFGAin " & gain.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SetRefChannelIfGain(ByVal gain As Integer)
        Write("DEBug:PIManalyzer:REFR:IFGAin " & gain.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sends the self-test query and waits 2000 ms before a separate Read. Querying in one call
    ''' would not give the instrument this pause before the reply is collected.
    ''' </summary>
    Public Overridable Sub PIM_SelfTest(ByRef response As String, ByRef selfTestResult As PimMBSelfTestStruct)
        Dim items() As String
        Write("BASe:SELFtest?")
        Thread.Sleep(2000)
        response = ""
        Read(response)

        ' The reply must hold at least 19 comma-separated fields, indexes 0 to 18, or the indexing
        ' below throws IndexOutOfRangeException. Fields alternate as a value followed by its fail
        ' flag.
        items = Split(response, ",")

        ' The first field goes straight to CInt without Val, so blank or non-numeric text throws
        ' here instead of becoming 0.
        selfTestResult.OverallFailureCode = CInt(items(0))

        ' Val reads the leading number and the result is divided by 1000, so a field of "3300"
        ' becomes 3.3. CBool on the next field accepts numeric text such as "0" (False) or "1"
        ' (True), as well as "True" and "False".
        selfTestResult.VSys = CSng(Val(items(1)) / 1000)
        selfTestResult.VSysFailFlag = CBool(items(2))
        selfTestResult.V3_3 = CSng(Val(items(3)) / 1000)
        selfTestResult.V3_3FailFlag = CBool(items(4))
        selfTestResult.V5_0 = CSng(Val(items(5)) / 1000)
        selfTestResult.V5_0FailFlag = CBool(items(6))
        selfTestResult.V5_8 = CSng(Val(items(7)) / 1000)
        selfTestResult.V5_8FailFlag = CBool(items(8))
        selfTestResult.Vn5_0 = CSng(Val(items(9)) / 1000)
        selfTestResult.Vn5_0FailFlag = CBool(items(10))
        ' The D-prefixed readings are kept as whole numbers with no scaling. CInt rounds any
        ' fraction that Val returns.
        selfTestResult.D3_3 = CInt(Val(items(11)))
        selfTestResult.D3_3FailFlag = CBool(items(12))
        selfTestResult.D5_0 = CInt(Val(items(13)))
        selfTestResult.D5_0FailFlag = CBool(items(14))
        selfTestResult.D15_18 = CInt(Val(items(15)))
        selfTestResult.D15_18FailFlag = CBool(items(16))
        selfTestResult.D12_25 = CInt(Val(items(17)))
        selfTestResult.D12_25FailFlag = CBool(items(18))
    End Sub

    ''' <summary>
    ''' Waits 8000 ms before reading, which is longer than the 2000 ms used for the base self test.
    ''' The field layout also differs from PIM_SelfTest.
    ''' </summary>
    Public Overridable Sub PIM_PimSelfTest(ByRef response As String, ByRef selfTestResult As PimAppSelfTestStruct)
        Dim items() As String
        Write("INITiate:PIManalyzer:SELFtest?")
        Thread.Sleep(8000)
        response = ""
        Read(response)

        ' Field 0 is never read. The overall failure code is the last field, index 17, so at least
        ' 18 fields are required.
        items = Split(response, ",")

        ' The two ID fields are divided by 1000, while the voltage and temperature fields below
        ' are divided by 100. For example, "2800" becomes 28.0 in V28_0.
        selfTestResult.RfBoardId = CSng(Val(items(1)) / 1000)
        selfTestResult.RfBoardIdFailFlag = CBool(items(2))
        selfTestResult.MBid = CSng(Val(items(3)) / 1000)
        selfTestResult.MBidFailFlag = CBool(items(4))
        selfTestResult.V28_0 = CSng(Val(items(5)) / 100)
        selfTestResult.V28_0FailFlag = CBool(items(6))
        selfTestResult.F1Temp = CSng(Val(items(7)) / 100)
        selfTestResult.F1TempFailFlag = CBool(items(8))
        selfTestResult.F2Temp = CSng(Val(items(9)) / 100)
        selfTestResult.F2TempFailFlag = CBool(items(10))
        selfTestResult.MBTemp = CSng(Val(items(11)) / 100)
        selfTestResult.MBTempFailFlag = CBool(items(12))
        ' The four lock fields carry no fail flag and are stored unscaled.
        selfTestResult.F1Lock = CInt(Val(items(13)))
        selfTestResult.F2Lock = CInt(Val(items(14)))
        selfTestResult.LO1Lock = CInt(Val(items(15)))
        selfTestResult.LO2Lock = CInt(Val(items(16)))
        selfTestResult.OverallFailureCode = CInt(items(17))
    End Sub

    Public Overridable Sub PIM_SetSweepStep(ByVal freqStep As Double)
        Write("PIManalyzer:FREQuency:STEP " & freqStep.ToString)
        Thread.Sleep(2500)
    End Sub

    Public Overridable Function PIM_GetSweepStep() As Double
        Dim response As String = String.Empty

        Query("PIManalyzer:FREQuency:STEP?", response)
        Return Convert.ToDouble(response)
    End Function

    Public Overridable Sub PIM_SetSweepPower(ByVal power As Double)
        Write("PIManalyzer:SWEEp:OUTPut:POWer " & power.ToString)
        Thread.Sleep(2000)
    End Sub

    Public Overridable Function PIM_GetSweepPower() As Double
        Dim response As String = String.Empty

        Query("PIManalyzer:SWEEp:OUTPut:POWer?", response)
        Return Convert.ToDouble(response)
    End Function

    Public Overridable Sub PIM_SetSweepDuration(ByVal duration As Integer)
        Write("PIManalyzer:SWEEp:TESt:DURation " & duration.ToString)
        Thread.Sleep(2500)
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 throws FormatException if the reply is not plain integer text, for example
    ''' if it contains a decimal point.
    ''' </summary>
    Public Overridable Function GetSweepDuration() As Integer
        Dim response As String = String.Empty
        Query("PIManalyzer:SWEEp:TESt:DURation?", response)
        Return Convert.ToInt32(response)
    End Function

    Public Overridable Sub PIM_SetRfTripDac(ByVal dac As Integer)
        Write("DEBug:PIManalyzer:RFTRip:DAC " & dac.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SetRfAmpDac(ByVal dac As Integer)
        Write("DEBug:PIManalyzer:RFAMp:DAC " & dac.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Stores a DAC value against a power level as a comma-separated pair. PIM_GetRfTripDacCal
    ''' reads it back by passing the same power value.
    ''' </summary>
    Public Overridable Sub PIM_SaveRfTripDac(ByVal power As Integer, ByVal dac As Integer)
        Write("DEBug:PIManalyzer:RFTRip:DACCal " & power.ToString & "," & dac.ToString)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function PIM_GetRfTripDacCal(ByVal power As Integer) As Integer
        Dim response As String = String.Empty

        Query("DEBug:PIManalyzer:RFTRip:DACCal? " & power.ToString, response)
        Return Convert.ToInt32(response)
    End Function

    ''' <summary>
    ''' Only an integer reply of exactly 1 counts as tripped. Zero or any other value returns False.
    ''' </summary>
    Public Overridable Function PIM_IsHighReflectionTripped() As Boolean
        Dim result As Integer

        QueryInteger("DEBug:PIManalyzer:HIGHrefl?", result)

        If result = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Starts the residual calibration, then blocks for 20 seconds. Completion is not checked;
    ''' PIM_GetResidualPimCalStatus can be used to check the result afterwards.
    ''' </summary>
    Public Overridable Sub PIM_DoResidualPimCal()
        Write("INITiate:PIManalyzer:RESidual:CAL")
        Thread.Sleep(20000)
    End Sub

    ''' <summary>
    ''' Only the text "ON", in any letter case and with surrounding spaces ignored, maps to 1. A
    ''' reply of "1", or anything else, maps to 0.
    ''' </summary>
    Public Overridable Function PIM_GetResidualPimCalStatus() As Integer
        Dim response As String = String.Empty

        Query("PIManalyzer:RESidual:CAL?", response)

        If (response.Trim.ToUpper = "ON") Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns one Decimal per trace point. In SimulationMode the reply is generated locally
    ''' instead of queried, so the same parsing and count check apply to both paths.
    ''' </summary>
    Public Overridable Function PIM_ReadTraceData(ByVal traceName As String, Optional ByVal numOfPoints As Integer = 551) As Decimal()
        Dim response As String = String.Empty
        Dim items() As String

        If (SimulationMode) Then
            response = GenerateRandomTraceData(numOfPoints)
        Else
            Query(":TRACe:DATA? " & traceName, response)
        End If

        Dim traceData As New List(Of Decimal)

        items = Split(response, ",")
        ' The point count must match exactly. With the default of 551, a reply holding 550 values,
        ' or one ending in a trailing comma (which Split turns into an extra empty item), throws
        ' before any value is parsed.
        If (items.Length <> numOfPoints) Then
            Throw New InstrumentException("Number of trace points received is not equal to " & numOfPoints)
        Else
            ' Any conversion failure is rethrown as InstrumentException, keeping the original
            ' exception as the inner exception. Callers therefore get either a full array or an
            ' exception, never a partial array.
            Try
                For index = 0 To numOfPoints - 1
                    traceData.Add(ConvertStringToDecimal(items(index)))
                Next

            Catch ex As Exception
                Throw New InstrumentException("Error while parsing trace data", ex)
            End Try

            Return traceData.ToArray
        End If
    End Function

    Public Overridable Sub PIM_SetCalStatusFlag(ByVal calId As PIMCalID, ByVal calState As State)
        Dim calStatus As Integer

        ' Encodes On as 66 and every other State as 255. PIM_GetCalStatusFlag decodes only 66 as
        ' On.
        If (calState = State.On) Then
            calStatus = 66
        Else
            calStatus = 255
        End If

        Write("PIManalyzer:CAL:STATus " & CInt(calId) & "," & calStatus)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function PIM_GetCalStatusFlag(ByVal calId As PIMCalID) As State
        Dim response As String = String.Empty
        Query("PIManalyzer:CAL:STATus? " & CInt(calId), response)
        ' Val returns 0 for non-numeric text, so an unreadable reply yields State.Off rather than
        ' an exception.
        If (Val(response) = 66) Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    Public Overridable Sub PIM_Set700RFPath(ByVal path As PIMRFPath)
        ' The PIMRFPath enum's integer value is sent as the argument. PIM_SetIMBand maps the same
        ' enum to the text HIGH or LOW instead.
        Write("DEBug:PIManalyzer:HIGHband " & CInt(path))
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SendSpeakerBeep()
        Write("DEBug:PIManalyzer:BEEP")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Passes the command header without the trailing '?' to ValidateQueryResponse, together with
    ''' the expected value and a label.
    ''' </summary>
    Public Overridable Sub PIM_SetRxCalibrationVersion(ByVal version As Integer)
        Write("DEBug:PIManalyzer:RX:CALibration:VERsion " & version)
        ValidateQueryResponse("DEBug:PIManalyzer:RX:CALibration:VERsion", version, "Set Rx Calibration Version")
    End Sub

    ''' <summary>
    ''' The string reply is converted implicitly to Integer on return. Non-numeric text raises an
    ''' InvalidCastException here.
    ''' </summary>
    Public Overridable Function PIM_GetRxCalibrationVersion() As Integer
        Dim response As String = String.Empty
        Query("DEBug:PIManalyzer:RX:CALibration:VERsion?", response)
        Return response
    End Function

    Public Overridable Sub PIM_SetTxCalibrationVersion(ByVal version As Integer)
        Write("DEBug:PIManalyzer:TX:CALibration:VERsion " & version)
        ValidateQueryResponse("DEBug:PIManalyzer:TX:CALibration:VERsion", version, "Set Tx Calibration Version")
    End Sub

    Public Overridable Function PIM_GetTxCalibrationVersion() As Integer
        Dim response As String = String.Empty
        Query("DEBug:PIManalyzer:TX:CALibration:VERsion?", response)
        Return response
    End Function

    Public Overridable Sub PIM_SetIMBand(ByVal path As PIMRFPath)
        Dim band As String

        ' Every path other than High_Band, including any future enum member, selects LOW.
        If (path = PIMRFPath.High_Band) Then
            band = "HIGH"
        Else
            band = "LOW"
        End If

        Write("SENSe:PIManalyzer:IMFReq:BAND " & band)
        ' Waits 3000 ms so the band switch can happen before ValidateQueryResponse queries it
        ' back.
        Thread.Sleep(3000)
        ValidateQueryResponse("SENSe:PIManalyzer:IMFReq:BAND", band, "Set PIM IM Band")
    End Sub

    Public Overridable Function PIM_GetIMBand() As String
        Dim response As String = String.Empty
        Query("SENSe:PIManalyzer:IMFReq:BAND?", response)
        Return response
    End Function

    Public Overridable Sub PIM_DoAnalyzerFullCal()
        Write("CALibration:PIManalyzer:FULL")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Unlike most setters here, this one neither sleeps nor reads back after writing.
    ''' </summary>
    Public Overridable Sub PIM_SetAnalyzerFullCalStatus(ByVal state As State)
        If (state = State.On) Then
            Write("CALibration:PIManalyzer:FULL ON")
        Else
            Write("CALibration:PIManalyzer:FULL OFF")
        End If
    End Sub

    Public Overridable Function PIM_GetAnalyzerFullCalStatus() As State
        Dim response As String = String.Empty

        Query("CALibration:PIManalyzer:FULL?", response)

        ' Accepts three spellings for each state (numeric, word, or prefixed with "CAL"), compared
        ' case-insensitively after trimming. Any other reply throws.
        Select Case response.Trim.ToUpper
            Case "0", "OFF", "CAL OFF"
                Return State.Off

            Case "1", "ON", "CAL ON"
                Return State.On

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
    End Function

    ''' <summary>
    ''' The calibration string is appended verbatim, so the caller must supply it already in the
    ''' instrument's expected format. The 5000 ms sleep is the only wait for the download.
    ''' </summary>
    Public Overridable Sub PIM_DownloadTxPowerVdacCalSupplemental(ByVal calData As String)
        Write("DEBug:PIManalyzer:LOAD:TX2Dac:SUPP " & calData)
        Thread.Sleep(5000)
    End Sub

    Public Overridable Function PIM_GetTxPowerVdacCalSupplemental(ByVal index As Integer) As Double
        Dim response As String = String.Empty

        Query("DEBug:PIManalyzer:TXCal:SUPP:DAC? " & index.ToString, response)
        Return Convert.ToDouble(response)
    End Function

    Public Overridable Sub PIM_SetLeakageTestMode()
        Write("DEBug:PIManalyzer:TEST:LEAKage")
    End Sub

    Public Overridable Sub PIM_DownloadTxFlatnessCalSupplemental(ByVal calData As String)
        Write("DEBug:PIManalyzer:LOAD:SUPP:TXFReqcal " & calData)
        Thread.Sleep(5000)
    End Sub

    Public Overridable Function PIM_GetTxFlatnessCalSupplemental(ByVal index As Integer) As Double
        Dim response As String = String.Empty

        Query("DEBug:PIManalyzer:SUPP:TXCal:FREQ? " & index.ToString, response)
        Return Convert.ToDouble(response)
    End Function

    ''' <summary>
    ''' The mapping is inverted on the wire: State.On sends 0 and State.Off sends 1.
    ''' </summary>
    Public Overridable Sub PIM_SetCalDueDateState(ByVal state As State)
        If state = State.On Then
            Write("DEBug:PIManalyzer:CAL:DUEDate:CHECk 0")
        Else
            Write("DEBug:PIManalyzer:CAL:DUEDate:CHECk 1")
        End If

        Thread.Sleep(2000)
    End Sub

    Public Overridable Sub PIM_SetFactoryCalDate(ByVal calDate As Double)
        Write("DEBug:PIManalyzer:CAL:FACTorydate " & CStr(calDate))
        ValidateQueryResponse("DEBug:PIManalyzer:CAL:FACTorydate", calDate, "Set PIM Factory Cal Date")
    End Sub

    Public Overridable Function PIM_GetFactoryCalDate() As Double
        Dim response As String = String.Empty
        Query("DEBug:PIManalyzer:CAL:FACTorydate?", response)
        Return Convert.ToDouble(response)
    End Function

    Public Overridable Sub PIM_DownloadTxFlatnessCalSupplemental2(ByVal calData As String)
        Write("DEBug:PIManalyzer:LOAD:SUPP2:TXFReqcal " & calData)
        Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Uses the same query header as PIM_GetTxFlatnessCalSupplemental, but sends a table number and
    ''' an index separated by a comma instead of the index alone.
    ''' </summary>
    Public Overridable Function PIM_GetTxFlatnessCalSupplementalTable(ByVal tableNumber As Integer, ByVal index As Integer) As Double
        Dim response As String = String.Empty

        Query("DEBug:PIManalyzer:SUPP:TXCal:FREQ? " & tableNumber.ToString & "," & index.ToString, response)
        Return Convert.ToDouble(response)
    End Function

    ''' <summary>
    ''' Blocks the calling thread for 60 seconds after starting the calibration, the longest fixed
    ''' wait here.
    ''' </summary>
    Public Overridable Sub PIM_DoPvtAllPowerCal()
        Write("INITiate:PIManalyzer:PVT:ALLPower:CAL")
        Thread.Sleep(60000)
    End Sub

    ''' <summary>
    ''' For this one model number the method returns without sending anything. The trailing ",1"
    ''' argument is what distinguishes this call from PIM_SetPowerRangeAuto, which sends ",0".
    ''' </summary>
    Public Overridable Sub PIM_SetPowerRange(ByVal range As Integer)
        If (ModelNumber = "MW82119A") Then
            Return
        End If

        Write("DEBug:PIManalyzer:MEASure:RANGe " & range & ",1")
        Thread.Sleep(3000)
    End Sub

    Public Overridable Function PIM_GetPowerRange() As String
        Dim response As String = String.Empty

        ' For the same model no query is made, and the fixed text "LOW" is returned.
        If (ModelNumber = "MW82119A") Then
            Return "LOW"
        End If

        Query("DEBug:PIManalyzer:MEASure:RANGe?", response)
        Return response
    End Function

    Public Overridable Sub PIM_SetAverageMode(ByVal mode As PIMAverageMode)
        ' Sends the enum member's name. PIM_GetAverageMode parses the reply back with Enum.Parse,
        ' so a round trip only works if the instrument echoes that same name.
        Write("PIManalyzer:AVERaging " & mode.ToString)
        Thread.Sleep(2000)
    End Sub

    Public Overridable Function PIM_GetAverageMode() As PIMAverageMode
        Dim response As String = String.Empty
        Query("PIManalyzer:AVERaging?", response)
        ' Enum.Parse here is case-sensitive and throws ArgumentException when the trimmed reply is
        ' not a PIMAverageMode member name.
        Return CType(System.Enum.Parse(GetType(PIMAverageMode), response.Trim), PIMAverageMode)
    End Function

    Public Overridable Function PIM_IsHighPowerHardware() As Boolean
        If (ModelNumber = "MW82119A") Then
            Return False
        End If

        Dim response As String = String.Empty
        Query("DEBug:PIManalyzer:MEASure:RANGe:CAPability?", response)

        ' True when "HIGH" appears anywhere in the upper-cased reply, so a reply listing both LOW
        ' and HIGH also counts as high-power hardware.
        If (InStr(UCase(response), "HIGH") > 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Sub PIM_DownloadRxFlatnessCalSpecial(ByVal calData As String)
        Write("DEBug:PIManalyzer:LOAD:RXFReqcal:SPECial " & calData)
        Thread.Sleep(5000)
    End Sub

    Public Overridable Function PIM_GetRxFlatnessCalSpecial(ByVal index As Integer) As Double
        Dim response As String = String.Empty

        ' Sends the index with a fixed second argument of 1, so the query targets the same data
        ' that PIM_DownloadRxFlatnessCalSpecial loads.
        Query("DEBug:PIManalyzer:RXCal:FREQ? " & index.ToString & ", 1", response)
        Return Convert.ToDouble(response)
    End Function

    Public Overridable Sub PIM_SetPowerRangeAuto(ByVal range As Integer)
        If ModelNumber = "MW82119A" Then
            Return
        End If

        Write("DEBug:PIManalyzer:MEASure:RANGe " & range & ",0")
        Thread.Sleep(3000)
    End Sub

    ''' <summary>
    ''' Returns the trace reply unparsed and does not check its point count. In SimulationMode the
    ''' generated trace always has 551 points.
    ''' </summary>
    Public Overridable Function PIM_ReadTraceDataRaw(ByVal traceName As String) As String
        Dim response As String = String.Empty

        If (SimulationMode) Then
            response = GenerateRandomTraceData(551)
        Else
            Query(":TRACe:DATA? " & traceName, response)
        End If

        Return response
    End Function

    Public Overridable Sub PIM_SetCalTimerState(ByVal state As State)
        ' Remove(0, 1) drops the first character of the State member's name before it is sent.
        ' PIM_GetCalTimerState expects the reply as ON or OFF.
        Write("DEBug:PIManalyzer:CAL:TIMer:STATe " & state.ToString.Remove(0, 1))
        Thread.Sleep(2000)
    End Sub

    Public Overridable Function PIM_GetCalTimerState() As State
        Dim response As String = String.Empty

        Query("DEBug:PIManalyzer:CAL:TIMer:STATe?", response)

        If (response.Trim.ToUpper = "ON") Then
            Return State.On
        ElseIf (response.Trim.ToUpper = "OFF") Then
            Return State.Off
        Else
            Throw New InstrumentException("Invalid response received in PIM_GetCalTimerState() method", "DEBug:PIManalyzer:CAL:TIMer:STATe?")
        End If
    End Function

    Public Overridable Sub PIM_SetHiReflectionBypassState(ByVal state As State)
        If (state = State.On) Then
            Write("PIManalyzer:HIReflection:BYPass ON")
        Else
            Write("PIManalyzer:HIReflection:BYPass OFF")
        End If

        Thread.Sleep(LONG_EMPIRICAL_DELAY)

        ' Reads the state back after the delay and throws if it differs. The getter can also throw
        ' first if the reply is neither ON nor OFF.
        If (state <> PIM_GetHiReflectionBypassState()) Then
            Throw New InstrumentException("Failed to set High Reflection Bypass state to " & state.ToString)
        End If
    End Sub

    Public Overridable Function PIM_GetHiReflectionBypassState() As State
        Dim response As String = String.Empty

        Query("PIManalyzer:HIReflection:BYPass?", response)

        Select Case response.Trim.ToUpper()
            Case "OFF"
                Return State.Off

            Case "ON"
                Return State.On

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
    End Function

    ''' <summary>
    ''' The Single is concatenated using the current culture's formatting. There is no sleep or
    ''' read-back after the write.
    ''' </summary>
    Public Overridable Sub PIM_SetDTP2PortOffset(ByVal offset As Single)
        'DEBug:PIManalyzer:DTPMeas:TWOPort:OFFSet <Offset>
        Dim cmd As String = "DEBug:PIManalyzer:DTPMeas:TWOPort:OFFSet " & offset
        Write(cmd)
    End Sub

    Public Overridable Function PIM_GetDTP2PortOffset() As Single
        'DEBug:PIManalyzer:DTPMeas:TWOPort:OFFSet?
        Dim result As Object
        Dim response As String = String.Empty
        Query("DEBug:PIManalyzer:DTPMeas:TWOPort:OFFSet?", response)
        ' Convert.ToSingle throws on a reply that is not numeric text, and the boxed value is
        ' unboxed back to Single on return.
        result = Convert.ToSingle(response)
        Return result
    End Function

    Public Overridable Sub PIM_SetDTPMeasUnit(ByVal unit As DTPUnit)
        Dim cmd As String = ":CALCulate:DTPMeas:UNIT "
        ' Only FEET and METERs are handled. Any other DTPUnit value sends nothing and raises no
        ' error.
        Select Case unit
            Case DTPUnit.FEET
                Write(cmd & "FEET")
            Case DTPUnit.METERs
                Write(cmd & "METers")
        End Select
    End Sub

    Public Overridable Function PIM_GetDTPMeasUnit() As DTPUnit
        Dim response As String = String.Empty
        Query(":CALCulate:DTPMeas:UNIT?", response)

        Select Case response.Trim.ToUpper
            Case "FEET"
                Return DTPUnit.FEET

            ' The reply is upper-cased before comparison, so the instrument's "METers" spelling
            ' matches "METERS" here.
            Case "METERS"
                Return DTPUnit.METERs

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "DTPUnit"))
        End Select
    End Function

    ''' <summary>
    ''' The Double is concatenated into the command and also passed to ValidateQueryResponse, along
    ''' with the header without its '?'.
    ''' </summary>
    Public Overridable Sub PM_SetMinAmplitude(ByVal minValue As Double)
        Write("SENSe:PWRMeter:MIN " & minValue)
        ValidateQueryResponse("SENSe:PWRMeter:MIN", minValue, "Set PM Min Amplitude")
    End Sub

    Public Overridable Sub PM_SetMaxAmplitude(ByVal maxValue As Double)
        Write("SENSe:PWRMeter:MAX " & maxValue)
        ValidateQueryResponse("SENSe:PWRMeter:MAX", maxValue, "Set PM Max Amplitude")
    End Sub

    Public Overridable Function PM_GetReading() As Double
        Dim response As String = String.Empty
        Query("CALCulate:PWRMeter:VALue?", response)
        Return Convert.ToDouble(response)
    End Function

    ''' <summary>
    ''' The self-test reply is returned unparsed through the ByRef argument, and the same applies to
    ''' ROVER_SelfTest.
    ''' </summary>
    Public Overridable Sub SPOT_SelfTest(ByRef response As String)
        Query("INITiate:SPOT:SELFtest?", response)
    End Sub

    ''' <summary>
    ''' Writes the antenna model parameter, waits only when it equals 2, and then makes an identity
    ''' query whose reply is discarded. With the default of 20 seconds the sleep is 20000 ms.
    ''' </summary>
    Public Overridable Sub SPOT_InitializeUSB(ByVal modelParam As Integer, Optional ByVal roverGUIWaitTimeInSec As Integer = 20)
        Write("SENSe:DIRFind:ANTenna " & modelParam)
        'SP-189 Spot: Wait for ROVER GUI to start
        '--> Requirement: Waiting time can be set according to the required time for USB installation of a new device
        If modelParam = 2 Then
            Thread.Sleep(roverGUIWaitTimeInSec * 1000)
        End If
        Dim response As String = String.Empty
        IdentityQuery(response)
    End Sub

    Public Overridable Sub SPOT_SetPreampState(ByVal preampState As State)
        ' Substring(1) drops the first character of the State member's name for the write. The
        ' check then compares against the State's integer value instead of text.
        Write("INITiate:SPOT:PREAmp " & preampState.ToString.Substring(1))
        ValidateQueryResponse("INITiate:SPOT:PREAmp", CInt(preampState), "Set Spot Preamp State")
        Thread.Sleep(2000)
    End Sub

    Public Overridable Function SPOT_GetPreampState() As State
        Dim response As String = String.Empty
        Query("INITiate:SPOT:PREAmp?", response)

        ' Accepts 0/1 or OFF/ON in any letter case, and throws on anything else.
        ' SPOT_GetSwitchState uses the same mapping.
        Select Case response.Trim.ToUpper()
            Case "0", "OFF"
                Return State.Off

            Case "1", "ON"
                Return State.On

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
    End Function

    ''' <summary>
    ''' The bearing, location and serial-number getters return the trimmed reply text without
    ''' parsing it.
    ''' </summary>
    Public Overridable Function SPOT_GetCompassBearing() As String
        Dim response As String = String.Empty
        Query("SENSe:SPOT:BEARing?", response)
        Return response.Trim
    End Function

    Public Overridable Function SPOT_GetGPSLocation() As String
        Dim response As String = String.Empty
        Query("SENSe:SPOT:LOCAtion?", response)
        Return response.Trim
    End Function

    Public Overridable Function SPOT_GetInternalSN() As String
        Dim response As String = String.Empty
        Query("INITiate:SPOT:INTSerialnumber?", response)
        Return response.Trim
    End Function

    Public Overridable Function SPOT_GetExternalSN() As String
        Dim response As String = String.Empty
        Query("INITiate:SPOT:EXTSerialnumber?", response)
        Return response.Trim
    End Function

    Public Overridable Function SPOT_GetSwitchState() As State
        Dim response As String = String.Empty
        Query("SENSe:SPOT:SWITch?", response)

        Select Case response.Trim.ToUpper()
            Case "0", "OFF"
                Return State.Off

            Case "1", "ON"
                Return State.On

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
    End Function

    Public Overridable Function SPOT_GetSerialNumbers() As String
        Dim response As String = String.Empty
        Query("SENSe:SPOT:SERIalnumber?", response)
        Return response.Trim
    End Function
    Public Overridable Sub ROVER_SelfTest(ByRef response As String)
        Query("INITiate:ROVer:SELFtest?", response)
    End Sub

    ''' <summary>
    ''' Sends a single command with no wait or response.
    ''' </summary>
    Public Overridable Sub ROVER_StartTask()
        Write("INITiate:ANTenna:CONTroller")
    End Sub

    Public Overridable Sub ROVER_SetAntennaPath(ByVal pathNumber As Integer)
        ' Valid paths are 1 to 9 inclusive. A value such as 0 or 10 throws before anything is
        ' written.
        If (pathNumber < 1) Or (pathNumber > 9) Then
            Throw New ArgumentException("Invalid antenna/path number (" & pathNumber & ")!  Valid antenna/path number is between 1-9.", "antennaNumber")
        Else
            Write("CONFigure:ANTenna " & pathNumber)
        End If
    End Sub

    ''' <summary>
    ''' Path validation runs before the write, so an invalid path sends nothing. The three integers
    ''' are sent comma-separated in the order frequency in MHz, path, then offset from path one.
    ''' </summary>
    Public Overridable Sub ROVER_SetCalibrationData(ByVal frequencyInMHz As Integer, ByVal pathNumber As Integer, ByVal diffFromPathOne As Integer)
        If (pathNumber < 1) Or (pathNumber > 9) Then
            Throw New ArgumentException("Invalid antenna/path number (" & pathNumber & ")!  Valid antenna/path number is between 1-9.", "antennaNumber")
        Else
            Write("CONFigure:ROVer:PATH:CAL " & frequencyInMHz & "," & pathNumber & "," & diffFromPathOne)
        End If
    End Sub

#End Region

#Region "Queries"

#End Region

End Class
