' Drives a handheld spectrum analyzer and related test sets by sending text commands through the
' inherited Write, Query, Read and WriteOPC calls. It drives an antenna mux board through
' WriteSerial and ReadSerial, and each serial reply is read as a fixed 64-byte frame. Most setters
' write a command and then sleep a fixed delay; many then read the value back, either through a
' matching getter or through ValidateQueryResponse, and throw InstrumentException on a mismatch.
' Getters parse the text reply by splitting on commas or equals signs, so they depend on the reply
' layout. When SimulationMode is set, a few methods return preset values or generated trace data
' instead of querying. The mode and application selection methods loop on Retry/Cancel message
' boxes and reopen the session before each retry, so they need an interactive desktop.
Imports System.IO
Imports System.Threading
Imports System.Web.Script.Serialization

''' <summary>
''' Adds model-specific commands on top of SpectrumAnalyzer_Base. The session, ModelNumber,
''' SimulationMode and the read/write primitives all come from the base class. The only instance
''' field declared here is the serial reply length.
''' </summary>
<Serializable()> _
Public Class Rendalor_Handheld
    Inherits SpectrumAnalyzer_Base
    Implements IRendalorHandheldSpectrumAnalyzer

#Region " Private Members "
    Private Const TEST_VERSION_OFFSET As Double = 100000000 '1e8 
    Private Const MAJOR_VERSION_OFFSET As Double = 1000000 '1e6 
    Private Const MINOR_VERSION_OFFSET As Double = 10000
    ''' <summary>
    ''' ReadSerial asks for exactly this many bytes on every mux board read. It treats any read that
    ''' does not report a full max-count read as a failure, so each reply must fill the whole
    ''' 64-byte frame.
    ''' </summary>
    Private MUX_BOARD_RESPONSE_LENGTH As Integer = 64
    ''' <summary>
    ''' The 100 ms delay is used after quick settings. SaveRefLevelCalDataToInstrument also uses it
    ''' as a loop bound: 0 To 100 gives 101 one-second sleeps.
    ''' </summary>
    Protected Const SHORT_EMPIRICAL_DELAY = 100
    ''' <summary>
    ''' 500 ms is the default settle time that most setters and serial writes wait after a command.
    ''' </summary>
    Protected Const EMPIRICAL_DELAY As Integer = 500
    ''' <summary>
    ''' 1500 ms is used where a measurement mode is switched on or off before its state is read
    ''' back, and after GPS and OTDR settings.
    ''' </summary>
    Protected Const LONG_EMPIRICAL_DELAY As Integer = 1500

    ''' <summary>
    ''' GetPackageVersion returns this text in simulation mode instead of querying the firmware
    ''' version.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_VERSION As String = "0.00"
    ''' <summary>
    ''' Simulation default for the application queries. GetCurrentApplicationNumber returns 1, and
    ''' GetCurrentApplicationName returns the digit text "1" rather than a name.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_APPLICATION As ApplicationNumber = ApplicationNumber.SPA
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Passes the interface type and address straight to the base constructor; nothing else is
    ''' initialised here.
    ''' </summary>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    ''' <summary>
    ''' Resource-name form of the constructor; it only forwards to the base.
    ''' </summary>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region " Private functions "
    ''' <summary>
    ''' Builds simulation data in the same shape as a real trace. The "#46000" prefix is cut by
    ''' GetTraceDataParsed through its length digit, and the values are separated by commas.
    ''' </summary>
    Private Function GenerateRandomTraceData(ByVal numOfPoints As Integer) As String
        ' The prefix has no trailing comma, so the first generated value is joined to it and
        ' becomes part of field 0. GetTraceDataParsed strips the header from field 0 alone.
        Dim randomTraceData As String = "#46000"
        Dim randomValue As Double
        ' One Random instance serves the whole loop, so successive points come from one sequence
        ' instead of from separately seeded generators.
        Dim generator As Random = New Random()
        For ctr As Integer = 1 To numOfPoints
            ' Bounds of -160 and 20 and the shared generator are handed to GenerateRandomNumber
            ' for each point.
            randomValue = GenerateRandomNumber(-160, 20, generator)
            randomTraceData += randomValue.ToString() & ","
        Next
        ' Dropping the last comma makes the split in GetTraceDataParsed yield exactly numOfPoints
        ' fields, the count it checks. With numOfPoints 0 the result is the bare prefix, which is
        ' one field, so that check then throws.
        Return randomTraceData.TrimEnd(","c)
    End Function
#End Region

#Region " Set/GetMethodsAll "

    ''' <summary>
    ''' Interface implementation taking this class's nested TraceAvgTypeEnum. The enum member name
    ''' is sent as text, so NORMal sends ":SENSe:AVERage:TYPE NORMal".
    ''' </summary>
    Public Overridable Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum) Implements IRendalorHandheldSpectrumAnalyzer.SetTraceAveragingType
        Try
            Write(":SENSe:AVERage:TYPE " & averagingType.ToString)
            ' A thread abort is let out of the method without wrapping; any other failure is
            ' wrapped in InstrumentException with the original kept as inner exception.
            Thread.Sleep(EMPIRICAL_DELAY)
        Catch ex As Threading.ThreadAbortException
            Exit Sub
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the current measurement, then waits a fixed 200 ms before returning, with no check of
    ''' the result.
    ''' </summary>
    Public Overridable Sub SuspendMeasurement() Implements IRendalorHandheldSpectrumAnalyzer.SuspendMeasurement
        Write(":ABORt")
        Thread.Sleep(200)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0, waits the short delay, then reads the state back through
    ''' GetReferenceOutputState. A mismatch throws, so a model that always reports Off makes any
    ''' request for On fail.
    ''' </summary>
    Public Overridable Sub SetReferenceOutputState(ByVal refState As State) Implements IRendalorHandheldSpectrumAnalyzer.SetReferenceOutputState
        'Note: Ext Ref Out not supported on MS272x/73x; so this should always return false (OFF)
        If refState = State.On Then
            Write(":DEBug:REFerence:EXTernal 1")
        Else
            Write(":DEBug:REFerence:EXTernal 0")
        End If
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)

        If refState <> GetReferenceOutputState() Then
            Throw New InstrumentException("Failed to set External Reference Output state to " & refState.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Only a reply of exactly "1" maps to On. "ON", "1" with padding, or an empty reply all map to
    ''' Off.
    ''' </summary>
    Public Overridable Function GetReferenceOutputState() As State Implements IRendalorHandheldSpectrumAnalyzer.GetReferenceOutputState
        Dim response As String = String.Empty
        'Note: Ext Ref Out not supported on MS272x/73x; so this should always return OFF
        Query(":DEBug:REFerence:EXTernal?", response)
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    ''' <summary>
    ''' Sends a system preset, waits a fixed 5 seconds, then issues an identity query. The identity
    ''' reply goes into a local and is discarded.
    ''' </summary>
    Public Overrides Sub Preset()
        Write(":SYSTem:PRESet")
        Thread.Sleep(5000)

        Dim response As String = String.Empty
        IdentityQuery(response)
    End Sub

    ''' <summary>
    ''' Starts one sweep and waits 500 ms. TriggerSweepAndWaitForSweepToComplete calls this, so that
    ''' delay comes before its first status poll.
    ''' </summary>
    Public Overrides Sub TriggerSweep()
        Write(":INITiate:IMMediate")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Same as TriggerSweep but for all sweeps, with the same 500 ms wait.
    ''' </summary>
    Public Overridable Sub TriggerSweepAll()
        Write(":INITiate:IMMediate:ALL")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Clears all traces with no delay and no check; the command has no leading colon.
    ''' </summary>
    Public Overridable Sub ClearAllTraces()
        Write("TRACe:CLEAr:ALL")
    End Sub

    ''' <summary>
    ''' Same sweep command as TriggerSweep but returns at once. Callers must do their own waiting,
    ''' for example through IsSweepComplete.
    ''' </summary>
    Public Overridable Sub TriggerSweepNoDelay()
        Write(":INITiate:IMMediate")
    End Sub

    ''' <summary>
    ''' Clears the instrument's failure counters that GetFailCountersDict reads, then waits 500 ms.
    ''' </summary>
    Public Overridable Sub ClearFailCounters()
        Write("DEBug:CLRCounters")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    '---Rendalor MUX test board utility APIs going through serial port server:
    Public Overridable Sub COM_SetMUXBoardSN(ByVal serialNumber As String)
        Dim cmd As String = "SET_SERIAL_NUM"
        Dim response As String = String.Empty
        ' Rejects a non-numeric serial number before any serial traffic. The InstrumentException
        ' carries an ArgumentException as inner exception.
        If Not IsNumeric(serialNumber) Then
            Throw New InstrumentException("Internal serial number is invalid", New ArgumentException("Internal serial number is not numeric: " & serialNumber, " intSN"))
        End If

        ' The serial number is sent inside double quotes, so 1234 becomes SET_SERIAL_NUM "1234".
        WriteSerial(cmd & " """ & serialNumber & """")
        ReadSerial(response)
        ' The trimmed reply must equal "OK" exactly. The calibration date and time setters accept
        ' any reply that merely contains "OK".
        If response <> "OK" Then
            Throw New InstrumentException("Failed to set Mux Board Serial Number")
        End If
    End Sub

    ''' <summary>
    ''' Uses the serial mux board. It selects the port, asks the board to report its antenna, and
    ''' compares the reported number with the request. Both writes are followed by 500 ms on top of
    ''' WriteSerial's own 250 ms.
    ''' </summary>
    Public Overridable Sub COM_SetMuxAntennaPort(ByVal port As Integer)
        Dim cmd As String = "ANT"
        Dim response As String = String.Empty

        WriteSerial(cmd & " " & port.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
        WriteSerial("REPORT_ANTENNA")
        Thread.Sleep(EMPIRICAL_DELAY)
        ReadSerial(response)
        response = response.Trim
        ' The reply is expected as name=value. For example, "ANTENNA=3" splits into two parts and
        ' the second gives 3. A reply without '=' has no second part, so the index fails before
        ' any comparison.
        Dim str() As String = Split(response, "=")
        Dim resp As Integer = CInt(str(1).Trim)
        If resp <> port Then
            Dim errStr As String = "Expected = " & port.ToString & ", Actual = " & str(1).Trim
            ' Both the requested and reported port appear in the message, and the serial command
            ' name is passed as the failing command.
            Throw New InstrumentException("Failed to Set Antenna Port Number (Parameter mismatch: " & errStr & ")", cmd)
        End If
    End Sub
    ''' <summary>
    ''' Routes the antenna input through the instrument's command set instead of the serial board.
    ''' It does no readback; IsMuxAntennaPortSet performs that check separately.
    ''' </summary>
    Public Overridable Sub SetMuxAntennaPort(ByVal port As Integer)
        Dim cmd As String = ":ROUTe:INPut:CLOSe"
        Write(cmd & " " & port.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Asks whether the given port is closed. Only an exact "1" reply counts as set.
    ''' </summary>
    Public Overridable Function IsMuxAntennaPortSet(ByVal port As Integer) As Boolean
        Dim cmd As String
        Dim response As String = String.Empty
        cmd = ":ROUTe:INPut:CLOSe? " & port.ToString
        Query(cmd, response)
        If response = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reply is name=value; "BANK=2" yields 2. A reply without '=' fails on the second index, and
    ''' non-numeric text fails in CInt.
    ''' </summary>
    Public Overridable Function COM_GetMuxBankNumber() As Integer
        Dim bank As Integer
        Dim bankStr() As String
        Dim portNum As String = ""

        WriteSerial("BANK?")
        ReadSerial(portNum)
        portNum = portNum.Trim()
        bankStr = Split(portNum, "=")
        bank = CInt(bankStr(1).Trim)
        Return bank
    End Function
    ''' <summary>
    ''' The date text is sent unquoted and unchanged. After 500 ms the reply passes if "OK" appears
    ''' anywhere in it, because InStr returns 0 only when the text is absent.
    ''' </summary>
    Public Overridable Sub COM_SetMuxCalibrationDate(ByVal calDate As String)
        Dim cmd As String = "SET_CAL_DATE"
        Dim response As String = String.Empty

        WriteSerial(cmd & " " & calDate)
        Thread.Sleep(EMPIRICAL_DELAY)

        ReadSerial(response)
        If InStr(response, "OK") <= 0 Then
            Throw New InstrumentException("Failed to set Mux Cal Date", cmd)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as COM_SetMuxCalibrationDate: the time text is sent raw, and the reply passes
    ''' if it contains "OK" anywhere.
    ''' </summary>
    Public Overridable Sub COM_SetMuxCalibrationTime(ByVal calTime As String)
        Dim cmd As String = "SET_CAL_TIME"
        Dim response As String = String.Empty

        WriteSerial(cmd & " " & calTime)
        Thread.Sleep(EMPIRICAL_DELAY)

        ReadSerial(response)
        If InStr(response, "OK") <= 0 Then
            Throw New InstrumentException("Failed to set Mux Cal Time", cmd)
        End If
    End Sub

    ''' <summary>
    ''' The reply must contain '='. Only the part between the first and second '=' is converted, and
    ''' CDate reads it with the current culture's date rules.
    ''' </summary>
    Public Overridable Function COM_GetMuxCalibrationDate() As Date
        Dim cmd As String = "CAL_DATE?"
        Dim response As String = String.Empty
        Dim calDate As Date

        WriteSerial(cmd)
        Thread.Sleep(EMPIRICAL_DELAY)

        ReadSerial(response)
        If response.Contains("=") Then
            calDate = CDate(Split(response.Trim, "=")(1))
        Else
            Throw New InstrumentException("Invalid response received from instrument: " & response.Trim, cmd)
        End If

        Return calDate
    End Function

    ''' <summary>
    ''' Same parsing as COM_GetMuxCalibrationDate. The text after the first '=' goes through CDate,
    ''' so a time-only value comes back as a Date on the default day.
    ''' </summary>
    Public Overridable Function COM_GetMuxCalibrationTime() As Date
        Dim cmd As String = "CAL_TIME?"
        Dim response As String = String.Empty
        Dim calTime As Date

        WriteSerial(cmd)
        Thread.Sleep(EMPIRICAL_DELAY)

        ReadSerial(response)
        If response.Contains("=") Then
            calTime = CDate(Split(response.Trim, "=")(1))
        Else
            Throw New InstrumentException("Invalid response received from instrument: " & response.Trim, cmd)
        End If

        Return calTime
    End Function

    ''' <summary>
    ''' Stores one calibration value for a port at a frequency, then reads it back for checking. The
    ''' frequency, port and amplitude are sent comma-separated in that order, each formatted with
    ''' its default ToString.
    ''' </summary>
    Public Overridable Sub COM_StoreMuxAntennaPathCalData(ByVal frequency As Double, ByVal port As Integer, ByVal calData As Double)
        Dim cmd As String = "SET_PATH_CAL"
        Dim calDataCMD As String
        Dim resp As String = String.Empty
        calDataCMD = String.Empty

        Dim path() As String
        Dim response As String = String.Empty
        Dim temp1 As String = ""
        ReDim path(12)

        WriteSerial(cmd & " " & frequency.ToString & "," & port.ToString & "," & calData.ToString) '<f>,<port>,<amplitude>
        ReadSerial(resp)
        If InStr(resp, "OK") > 0 Then
            ' The same PATH_CAL? query is sent twice and two replies are read. As the inline notes
            ' state, the first reply holds ports 0 to 5 and the second holds ports 6 to 12.
            WriteSerial("PATH_CAL? " & frequency.ToString) 'Port 0-5
            ReadSerial(calDataCMD)
            WriteSerial("PATH_CAL? " & frequency.ToString) 'Port 6-12
            ReadSerial(response)

            ' The port picks the reply and the field within it. For example, port 8 uses the
            ' second reply, field 8 - 6 = 2. A port outside 0 to 12 leaves temp1 empty, so the
            ' later CInt fails.
            Select Case port
                Case 0 To 5
                    path = Split(calDataCMD.Trim, ",")
                    temp1 = path(port).Trim
                Case 6 To 12
                    path = Split(response.Trim, ",")
                    temp1 = path(port - 6).Trim
            End Select

            ' NUL characters are removed from the field before the integer conversion, since CInt
            ' cannot parse them.
            temp1 = Replace(temp1, vbNullChar, "")
            ' Both sides are compared as integers after CInt rounding. For example, a calData of
            ' 12.4 and a stored "12" match, so fractional differences are not detected.
            If CInt(temp1) <> CInt(calData) Then
                Dim errStr As String = "Expected = " & calData.ToString & ", Actual = " & temp1
                Throw New InstrumentException("Failed to Store Antenna Port Cal Data (Parameter mismatch: " & errStr & ")", cmd)
            End If
        Else
            Throw New InstrumentException("Failed to Store Mux Antenna Path Cal Data Set", cmd)
        End If
    End Sub

    ''' <summary>
    ''' Clears every stored path calibration value on the mux board. Any reply containing "OK"
    ''' counts as success.
    ''' </summary>
    Public Overridable Sub COM_ResetMuxPortPathCalData()
        Dim cmd As String = "RESET_PATH_CAL"
        Dim response As String = String.Empty

        WriteSerial(cmd)
        ReadSerial(response)

        If InStr(response, "OK") <= 0 Then
            Throw New InstrumentException("Failed to reset Mux Port Cal Data", cmd)
        End If
    End Sub
    ''' <summary>
    ''' Parses a counter list such as "a=1,b=2". Replacing '=' with ',' gives "a,1,b,2", and the
    ''' loop then alternates between key and value.
    ''' </summary>
    Public Overridable Function GetFailCountersDict() As Dictionary(Of String, Integer)
        Dim response As String = String.Empty
        Query(":DEBug:COUNters?", response)
        response = response.Replace("=", ",")
        Dim parsedResult As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim isCounterKey As Boolean = True
        Dim key As String = String.Empty
        ' An empty reply splits into one empty field that is taken as a key, so the result is an
        ' empty dictionary. An odd trailing field is likewise kept as a key with no value and
        ' dropped.
        For Each paramValue As String In Split(response, ",")
            If (isCounterKey) Then
                key = paramValue
            ElseIf (Not parsedResult.ContainsKey(key)) Then
                parsedResult.Add(key, CInt(paramValue))
            Else
                ' A repeated counter name stops parsing with an error instead of overwriting the
                ' earlier value.
                Throw New InstrumentException("Error Counter Dictionary contains key: " & key)
            End If
            isCounterKey = Not isCounterKey
        Next
        Return parsedResult
    End Function

    ''' <summary>
    ''' Sends the enum member name, LINear or LOGarithmic, as the video bandwidth type, then waits
    ''' 500 ms.
    ''' </summary>
    Public Overridable Sub SetVBWType(ByVal vbwType As VBWType)
        Write(":SENSe:BANDwidth:VIDeo:TYPE " & vbwType.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub SetOccupiedBandwidthMethod(ByVal occBWMethod As OccupiedBandwidthMethodEnum)
        Dim cmd As String = ":SENSe:OBWidth:METHod "
        ' Only Percent is mapped explicitly; every other value, including dBc, sends XDB.
        Select Case occBWMethod
            Case OccupiedBandwidthMethodEnum.Percent
                cmd += "Percent"
            Case Else
                cmd += "XDB"
        End Select
        Write(cmd)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Puts the instrument into occupied-bandwidth measurement configuration and waits 500 ms;
    ''' there is no readback.
    ''' </summary>
    Public Overridable Sub SetOccupiedBandwidthConfiguration()
        Dim cmd As String = ":CONFigure:OBWidth"
        Write(cmd)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' The dBc level is appended as an integer, so 26 sends ":SENSe:OBWidth:XDB 26".
    ''' </summary>
    Public Overridable Sub SetOccupiedBandwidthPower(ByVal powerIndBc As Integer)
        Write(":SENSe:OBWidth:XDB " & powerIndBc)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Uses Write, a 500 ms wait and Read instead of Query. The bandwidth is the first comma field
    ''' of the reply.
    ''' </summary>
    Public Overridable Function GetOccupiedBandwidth() As Decimal
        Write(":FETCh:OBWidth?")
        Thread.Sleep(EMPIRICAL_DELAY)
        Dim response As String = String.Empty
        Dim occBW As Decimal
        Read(response)
        ' Both an empty reply and an empty first field are treated as no response. Otherwise only
        ' the first field goes to ConvertStringToDecimal.
        If Not String.IsNullOrEmpty(response) AndAlso Split(response, ",")(0).Trim.Length > 0 Then
            occBW = ConvertStringToDecimal(Split(response, ",")(0))                                            'BW value is the first return param
        Else
            Throw New InstrumentException("No response received from DUT", ":FETCh:OBWidth?")
        End If
        Return occBW
    End Function
    ''' <summary>
    ''' Switches ACP mode, waits 1.5 seconds, then reads the state back through GetACPModeState and
    ''' throws on a mismatch.
    ''' </summary>
    Public Overridable Sub SetACPModeState(ByVal state As State)
        If state = State.On Then
            Write(":SENSe:ACPower:STATe 1")
        Else
            Write(":SENSe:ACPower:STATe 0")
        End If
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

        If state <> GetACPModeState() Then
            Throw New InstrumentException("Failed to set ACP Mode state to " & state.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Only an exact "1" maps to On; any other reply is Off.
    ''' </summary>
    Public Overridable Function GetACPModeState() As State
        Dim response As String = String.Empty
        Query(":SENSe:ACPower:STATe?", response)
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    ''' <summary>
    ''' Returns the nine ACP values in reply order. In simulation mode the structure is returned
    ''' with every field at its default of 0.
    ''' </summary>
    Public Overridable Function WCDMA_GetACPReading() As WCDMA_ACPData
        Dim cmd As String = ":FETCh:ACPower?"      'Command to get WCDMA ACP
        Dim WCDMADataStruct As WCDMA_ACPData
        Dim ACPArray() As String

        If SimulationMode Then
            Return WCDMADataStruct
        End If
        Dim response As String = String.Empty

        Query(cmd, response)
        ' The fields are read by position, so the reply must hold at least nine comma-separated
        ' values in the order assigned below.
        ACPArray = Split(response, ",")

        Try
            WCDMADataStruct.main_channel_power = CSng(ACPArray(0))
            WCDMADataStruct.absolute_lower_adjacent_channel_power = CSng(ACPArray(1))
            WCDMADataStruct.absolute_upper_adjacent_channel_power = CSng(ACPArray(2))
            WCDMADataStruct.absolute_lower_alternate_channel_power = CSng(ACPArray(3))
            WCDMADataStruct.absolute_upper_alternate_channel_power = CSng(ACPArray(4))
            WCDMADataStruct.relative_lower_adjacent_channel_power = CSng(ACPArray(5))
            WCDMADataStruct.relative_upper_adjacent_channel_power = CSng(ACPArray(6))
            WCDMADataStruct.relative_lower_alternate_channel_power = CSng(ACPArray(7))
            WCDMADataStruct.relative_upper_alternate_channel_power = CSng(ACPArray(8))
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse ACP response", cmd, ex)
        End Try

        Return WCDMADataStruct
    End Function

    ''' <summary>
    ''' Same switch-then-verify pattern as SetACPModeState, applied to occupied-bandwidth mode, with
    ''' a 1.5 second wait before the readback.
    ''' </summary>
    Public Overridable Sub SetOccupiedBandwidthModeState(ByVal state As State)
        If state = State.On Then
            Write(":SENSe:OBWidth:STATe 1")
        Else
            Write(":SENSe:OBWidth:STATe 0")
        End If
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

        If state <> GetOccupiedBandwidthModeState() Then
            Throw New InstrumentException("Failed to set Occupied Bandwidth Mode state to " & state.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Only an exact "1" maps to On.
    ''' </summary>
    Public Overridable Function GetOccupiedBandwidthModeState() As State
        Dim response As String = String.Empty
        Query(":SENSe:OBWidth:STATe?", response)
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    ''' <summary>
    ''' Reads the peak as "frequency,amplitude". The frequency is returned through an optional
    ''' ByRef, so callers that want only the amplitude can omit it.
    ''' </summary>
    Public Overridable Sub GetPeakValues(ByRef value As Decimal, Optional ByRef frequency As Decimal = Nothing)
        Dim response As String = String.Empty
        Query(":FETCh:PEAK?", response)
        ' A reply containing "NAN" means no valid trace and is rejected before any number
        ' conversion.
        If InStr(response, "NAN") > 0 Then
            Throw New InstrumentException("Trace data is invalid", ":FETCh:PEAK?")
        End If
        Dim splitVal() As String = Split(response, ",")
        frequency = CDec(splitVal(0))
        value = CDec(splitVal(1))
    End Sub
    ''' <summary>
    ''' The frequency is appended with the default Decimal formatting, and the reply is a single
    ''' amplitude value.
    ''' </summary>
    Public Overridable Function GetAmplitude(ByVal frequencyInHz As Decimal) As Decimal
        Dim response As String = String.Empty
        Query(":FETCh:AMPLitude? " & frequencyInHz, response)
        If InStr(response, "NAN") > 0 Then
            Throw New InstrumentException("Trace data is invalid", ":FETCh:AMPLitude?")
        End If
        Dim amplitude As Decimal = CDec(response.Trim)
        Return amplitude
    End Function

    ''' <summary>
    ''' Sends the DAC value as an integer and waits 500 ms; nothing reads it back here.
    ''' </summary>
    Public Overridable Sub SetTCXO_DAC(ByVal value As Integer)
        Write(":DEBug:REFerence:DAC " & value)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Returns exactly numOfPoints values, 551 by default. In simulation mode the reply text comes
    ''' from GenerateRandomTraceData instead of the instrument.
    ''' </summary>
    Public Overridable Function GetTraceDataParsed(ByVal traceName As String, Optional ByVal numOfPoints As Integer = 551) As Decimal()
        Dim response As String = String.Empty
        If SimulationMode Then
            response = GenerateRandomTraceData(numOfPoints)
        Else
            Query(":TRACe:DATA? " & traceName, response)
        End If
        Dim traceDataList As New List(Of Decimal)
        Dim parsedData() As String = Split(response, ",")
        ' The field count is checked before parsing. A trace with a different point setting fails
        ' here with a plain InstrumentException outside the parse try block.
        If (parsedData.Length <> numOfPoints) Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If
        Try
            ' The second character of field 0 gives the header's digit count. For "#46000-12.5"
            ' that digit is 4, so buff is 6. Right keeps the last 11 - 6 = 5 characters, "-12.5".
            Dim buff As Integer = 2 + CInt(Mid(parsedData(0), 2, 1))
            traceDataList.Add(ConvertStringToDecimal(Right(parsedData(0), parsedData(0).Length - buff)))
            For i As Integer = 1 To numOfPoints - 1
                traceDataList.Add(ConvertStringToDecimal(parsedData(i)))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try
        Return traceDataList.ToArray()
    End Function

    ''' <summary>
    ''' The trimmed operation status must equal "256" exactly. Any other value, including a
    ''' combination such as "257", reports the sweep as not complete.
    ''' </summary>
    Public Overrides Function IsSweepComplete() As Boolean
        Dim response As String = String.Empty
        Query(":STATus:OPERation?", response)
        If response.Trim() = "256" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Continuous sweep writes 1 and any other mode writes 0. The sweep-mode command and the
    ''' requested mode are then passed to ValidateQueryResponse.
    ''' </summary>
    Public Overrides Sub SetSweepMode(ByVal sweepMode As SweepModeEnum)
        If sweepMode = SweepModeEnum.Continuous_Sweep Then
            Write(":INIT:CONT 1")
        Else
            Write(":INIT:CONT 0")
        End If
        ValidateQueryResponse(CMD_SWEEP_MODE, sweepMode, "Set Sweep Mode")
    End Sub

    Public Overrides Sub SetPreampState(ByVal preampState As State)
        Dim cmd As String = CMD_PREAMP_STATE
        ' For the model matched by this check, the options list decides whether a preamp exists.
        ' Without the required option, Off is silently accepted and On raises a plain Exception
        ' rather than InstrumentException.
        If ModelNumber.ToUpper.Contains("MS2070") Then
            Dim Options As String = GetOptions()
            ' Options are split on commas, spaces and slashes with empty parts removed. For
            ' example, "0008/0025, 0031" gives the tokens 0008, 0025 and 0031.
            Dim desiredOptionList As New List(Of String)(Options.Split(New Char() {","c, " "c, "/"c}, StringSplitOptions.RemoveEmptyEntries))
            If Not desiredOptionList.Contains("0008") Then
                If preampState = State.Off Then
                    Exit Sub
                Else
                    Throw New Exception("Unable to set Preamp state ON for MS2070x without op.0008")
                End If
            End If
        End If

        ' Models matched by this second check use the IF gain state command in place of
        ' CMD_PREAMP_STATE. The later validation then queries that same command.
        If ModelNumber.ToUpper().Contains("MS276") Then
            cmd = ":SENSe:POWer:IF:GAIN:STATe"
        End If

        If preampState = State.On Then
            Write(cmd & " 1")
        Else
            Write(cmd & " 0")
        End If

        ' A fixed 5 second wait precedes the readback for every model.
        System.Threading.Thread.Sleep(5000)
        ValidateQueryResponse(cmd, preampState, "Set Preamp State")
    End Sub

    Public Overrides Sub SetRefLevel(ByVal refLevel As Single)
        ' Invariant culture keeps a '.' decimal separator, so -10.5 is sent as "-10.5" even where
        ' the local culture uses commas.
        Write(":DISPlay:WINDow:TRACe:Y:SCALe:RLEVel " & refLevel.ToString(System.Globalization.CultureInfo.InvariantCulture))
    End Sub
    Public Overrides Sub SetDataPoints(ByVal dataPoints As Integer)
        ' Writes the point count and passes the same command and value to ValidateQueryResponse.
        Write(":DISPlay:POINtcount " & dataPoints.ToString)
        ValidateQueryResponse(":DISPlay:POINtcount", dataPoints, "Set Data Points")
    End Sub
    Public Overridable Sub SetFFTSweepMode(ByVal fftSweepMode As FFTSweepModeEnum)
        ' Sends the member name FFT or NoFFT with no delay or check.
        Write("SWEep:MODE " & fftSweepMode.ToString)
    End Sub

    ''' <summary>
    ''' Reads the serial number from the mux board through the serial path. For a reply like
    ''' SERIAL="1234", the part after '=' has its quotes removed and is trimmed to 1234.
    ''' </summary>
    Public Overridable Function COM_GetMuxBoardSN() As String
        Dim serial As String = ""
        Dim serialNo() As String
        Dim modSerial As String
        WriteSerial("SERIAL_NUM?")
        ReadSerial(serial)
        serialNo = Split(serial, "=")
        modSerial = serialNo(1)
        modSerial = modSerial.Replace("""", "").Trim()
        Return modSerial
    End Function

    ''' <summary>
    ''' Ports 1 to 12 query board index 0 and ports 13 to 24 query board index 1. Anything else
    ''' throws before any query is sent.
    ''' </summary>
    Public Overridable Function GetMuxBoardSN(ByVal antennaPortNumber As Integer) As String
        Dim serial As String = ""
        Dim cmd As String = ":DEBug:ANTMux:SERial?"

        Select Case antennaPortNumber
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12
                'HPPM Mux board
                Query(cmd & " 0", serial)
            Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24
                'VNA Mux Board
                Query(cmd & " 1", serial)
            Case Else
                Throw New InstrumentException("Invalid antenna port number. It has to be between 1 and 24.", cmd)
        End Select
        Return serial
    End Function

    ''' <summary>
    ''' QueryDouble fills the value; the method adds no conversion of its own.
    ''' </summary>
    Public Overridable Function GetSystemTemperature() As Double
        Dim temperature As Double
        QueryDouble(":DEBug:SYST:TEMPerature?", temperature)
        Return temperature
    End Function
    ''' <summary>
    ''' Returns the system temperature unchanged.
    ''' </summary>
    Public Overridable Function GetOverallTemperature() As Double
        Dim overallTemperature As Double = Me.GetSystemTemperature()
        Return overallTemperature
    End Function
    ''' <summary>
    ''' Returns the reference temperature through GetRefTemperature.
    ''' </summary>
    Public Overridable Function GetMixerTemperature() As Double
        Return Me.GetRefTemperature()
    End Function

    ''' <summary>
    ''' CDbl converts the raw reply with the current culture; non-numeric text throws
    ''' InvalidCastException unwrapped.
    ''' </summary>
    Public Overridable Function GetRefTemperature() As Double
        Dim response As String = String.Empty
        Query(":DEBug:REF:TEMPerature?", response)
        Dim temperature As Double = CDbl(response)
        Return temperature
    End Function
    ''' <summary>
    ''' Only a trimmed reply of exactly "EXT" counts as locked to the external reference.
    ''' </summary>
    Public Overrides Function IsLockedToExtRef() As Boolean
        Dim cmd As String = ""
        Dim reference As String = ""
        cmd = ":FREQuency:REFerence:SOURce?"
        Query(cmd, reference)
        Select Case reference.Trim()
            Case "EXT"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Sends the same reference-source query as IsLockedToExtRef but checks for "GPS" instead.
    ''' </summary>
    Public Overridable Function IsGPSLocked() As Boolean
        Dim cmd As String = ""
        Dim isGps As String = ""
        cmd = ":FREQuency:REFerence:SOURce?"
        Query(cmd, isGps)
        Select Case isGps.Trim()
            Case "GPS"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Uses the GPS service status; only a trimmed "GFIX" reply counts as a fix.
    ''' </summary>
    Public Overridable Function IsGPSLocked_CAA() As Boolean
        Dim cmd As String = ""
        Dim isGps As String = ""
        cmd = ":SYSTem:SERVice:GPS:STATus?"
        Query(cmd, isGps)
        Select Case isGps.Trim()
            Case "GFIX"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns False without touching the ByRef arguments when the first field is "NO FIX".
    ''' Otherwise fields 2 and 3 become latitude and longitude, so the reply needs at least four
    ''' fields.
    ''' </summary>
    Public Overridable Function GetGPSLocation(ByRef Latitude As Double, ByRef longitude As Double) As Boolean
        Dim response As String = String.Empty
        Dim splitVal() As String
        Query(":FETCh:GPS?", response)
        splitVal = Split(response, ",")
        If splitVal(0) = "NO FIX" Then
            Return False
        Else
            Latitude = CDbl(splitVal(2))
            longitude = CDbl(splitVal(3))
        End If
        Return True
    End Function

    Public Overridable Sub ToggleGPS(ByVal gpsState As State)
        ' The text sent is the State name with its first character removed, then a 1.5 second wait
        ' follows.
        Write(":SENSe:GPS " & gpsState.ToString.Substring(1))
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Override taking the base class's TraceAvgTypeEnum. It sends the member name the same way as
    ''' the interface overload above.
    ''' </summary>
    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)
        Try
            Write(":SENSe:AVERage:TYPE " & averagingType.ToString)
            Thread.Sleep(EMPIRICAL_DELAY)
        Catch ex As Threading.ThreadAbortException
            Exit Sub
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the self-test query, waits 3 seconds, then reads the reply. Groups are separated by
    ''' "}," and fields by ','. In each field, the text after the first ':' is kept with quotes
    ''' removed.
    ''' </summary>
    Public Overridable Function SPASelfTest(Optional ByRef response As String = "") As Dictionary(Of String, List(Of String))
        Write("INITiate:SPA:SELFtest?")
        Thread.Sleep(3000)
        Read(response)
        Dim parsedValues As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        Dim resultParams As String() = Split(response, "},")
        For Each resultParam As String In resultParams
            Dim params As String() = Split(resultParam, ",")
            ' Field 0 of each group supplies the dictionary key. For example, the group
            ' "id:A,t1:PASS,t2:FAIL" gives key A with values PASS and FAIL. A repeated key makes
            ' Dictionary.Add throw.
            Dim id As String() = Split(params(0), ":")
            Dim subTestDict As New List(Of String)
            For index As Integer = 1 To params.Length - 1
                Dim subTestParam As String() = Split(params(index), ":")
                subTestDict.Add(subTestParam(1).Replace("""", "").Trim)
            Next
            parsedValues.Add(id(1).Replace("""", "").Trim, subTestDict)
        Next
        Return parsedValues
    End Function
    Public Sub SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum)
        ' Sends the detection enum name through WriteOPC with 60 as its second argument, the same
        ' value every WriteOPC call here uses.
        WriteOPC(":SENSe:DET:FUNC " & detectionMethod.ToString, 60)
    End Sub

    Public Overrides Sub SetExtRefState(ByVal state As State)
        Dim setVal As Integer
        ' Any state with a nonzero numeric value is sent as 1 and zero is sent as 0.
        If CInt(state) <> 0 Then
            setVal = 1
        Else
            setVal = 0
        End If
        WriteOPC(":SENSe:REFerence:EXTernal " & setVal, 60)
    End Sub
    '--CT Project Pret Tune using Modified APIs
    Public Overridable Sub PerformPretuneCal()
        ' Starts the pretune calibration and blocks for a fixed 20 seconds; nothing checks the
        ' outcome.
        Write("DEBug:CALibration:PRETunecal")
        Thread.Sleep(20000)
    End Sub

    ''' <summary>
    ''' Writes ON or OFF text rather than digits, then waits 2 seconds. GetIFCalibrationStateFlag
    ''' expects "1" when reading it back.
    ''' </summary>
    Public Overridable Sub SetIFCalValidFlag(ByVal calState As State)
        If calState = State.On Then
            Write(":DEBug:CALibration:IFGCal:STATe ON")
        Else
            Write(":DEBug:CALibration:IFGCal:STATe OFF")
        End If
        Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Only an exact "1" is On; every other reply is Off.
    ''' </summary>
    Public Overridable Function GetIFCalibrationStateFlag() As State
        Dim response As String = String.Empty
        Query("DEBug:CALibration:IFGCal:STATe?", response)
        If response = "1" Then
            Return State.On
        End If
        Return State.Off
    End Function
    Public Overridable Sub SaveRefLevelCalDataToInstrument(ByVal data As String)
        ' The calibration data is wrapped in double quotes by Chr(34), so the data itself must not
        ' contain a double quote.
        Dim Command As String = "DEBug:CALibration:RLCal:FACTors " & Chr(34) & data & Chr(34)
        Write(Command)
        Dim empiricalDelay As Integer = 0
        ' Loops from 0 to SHORT_EMPIRICAL_DELAY (100) with a one-second sleep each time, about 101
        ' seconds in all.
        For empiricalDelay = 0 To SHORT_EMPIRICAL_DELAY Step 1
            System.Threading.Thread.Sleep(1000)
        Next
    End Sub
    ''' <summary>
    ''' Runs one reference-level calibration step and parses the reply into calResult. A Nothing
    ''' dictionary is created, and missing keys are added with zero or empty lists.
    ''' </summary>
    Public Overridable Sub PerformRefLevelCalWithMeasStatus(ByVal frequencyPoint As Integer, ByVal powerLevelStep As Integer, ByVal frequencyInHz As Decimal, ByVal powerLevel As Single, ByRef calResult As Dictionary(Of String, Object))
        Write(":DEBug:CALibration:RLCal? " & frequencyPoint & ", " & powerLevelStep & ", " & frequencyInHz & ", " & powerLevel)
        Dim response As String = String.Empty
        Read(response)
        If (calResult Is Nothing) Then
            calResult = New Dictionary(Of String, Object)
        End If
        If (Not calResult.ContainsKey("CalStatus")) Then
            calResult.Add("CalStatus", New Integer())
        End If
        If (Not calResult.ContainsKey("MeasStatus")) Then
            calResult.Add("MeasStatus", New Integer())
        End If
        If (Not calResult.ContainsKey("FreqIndex")) Then
            calResult.Add("FreqIndex", New Integer())
        End If
        If (Not calResult.ContainsKey("PreampStatus")) Then
            calResult.Add("PreampStatus", New List(Of Integer))
        End If
        If (Not calResult.ContainsKey("AttenStatus")) Then
            calResult.Add("AttenStatus", New List(Of Integer))
        End If
        If (Not calResult.ContainsKey("CalPointValue")) Then
            calResult.Add("CalPointValue", New List(Of Decimal))
        End If

        Dim parsedUut As String() = Split(response, ",")
        ' In simulation mode the instrument reply is still read first, then replaced by 39 fixed
        ' "R=n" fields so the parsing below has data.
        If (SimulationMode) Then
            parsedUut = New String() { _
                    "R=0", "R=1", "R=2", "R=3", "R=4", "R=5", "R=6", "R=7", "R=8", "R=9", _
                    "R=10", "R=11", "R=12", "R=13", "R=14", "R=15", "R=16", "R=17", "R=18", "R=19", _
                    "R=20", "R=21", "R=22", "R=23", "R=24", "R=25", "R=26", "R=27", "R=28", "R=29", _
                    "R=30", "R=31", "R=32", "R=33", "R=34", "R=35", "R=36", "R=37", "R=38"}
        End If
        ' The first three fields hold the calibration status, measurement status and frequency
        ' index, each as name=value with the value after '='.
        calResult("CalStatus") = CInt(Split(parsedUut(0), "=")(1))
        calResult("MeasStatus") = CInt(Split(parsedUut(1), "=")(1))
        calResult("FreqIndex") = CInt(Split(parsedUut(2), "=")(1))

        Dim count As Integer = 0
        ' Reads twelve triples at indexes 3+3k, 4+3k and 5+3k for k from 0 to 11, so the last
        ' field read is index 38 and the reply needs 39 fields.
        While (count <= 11)
            ' The lists are reached through late-bound Object calls. Each call appends 12 entries
            ' to each list, so a reused dictionary keeps growing while the three scalars are
            ' overwritten.
            calResult("PreampStatus").add(CInt(Split(parsedUut(count * 3 + 3), "=")(1)))
            calResult("AttenStatus").add(CInt(Split(parsedUut(count * 3 + 4), "=")(1)))
            calResult("CalPointValue").add(ConvertStringToDecimal(Split(parsedUut(count * 3 + 5), "=")(1)))
            count += 1
        End While
    End Sub
    ''' <summary>
    ''' Sends the same command as SetRefLevelCalValidFlag, then blocks for 31 one-second sleeps (0
    ''' To 30).
    ''' </summary>
    Public Overridable Sub SetCalibrationSTateFlag(ByVal calState As State)
        If calState = State.On Then
            Write(":DEBug:CALibration:RLCal:STAT ON")
        Else
            Write(":DEBug:CALibration:RLCal:STAT OFF")
        End If
        Dim empiricalDelay As Integer = 0
        For empiricalDelay = 0 To 30 Step 1
            System.Threading.Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>
    ''' Only an exact "1" maps to On.
    ''' </summary>
    Public Overridable Function GetRLCalibrationStateFlag() As State
        Dim response As String = String.Empty
        Query("DEBug:CALibration:RLCal:STATe?", response)
        If response = "1" Then
            Return State.On
        End If
        Return State.Off
    End Function
    ''' <summary>
    ''' Reads the reference-level factors as a length-prefixed block through GetBlockResponse and
    ''' trims the result.
    ''' </summary>
    Public Overridable Function GetReferenceLevelCalData() As String
        Dim modlCalData As String = ""
        modlCalData = GetBlockResponse(":DEBug:CALibration:RLCal:FACTors?")
        Return modlCalData.Trim
    End Function
    ''' <summary>
    ''' Same command as SetCalibrationSTateFlag but returns immediately, with no wait.
    ''' </summary>
    Public Overridable Sub SetRefLevelCalValidFlag(ByVal calState As State)
        If calState = State.On Then
            Write(":DEBug:CALibration:RLCal:STAT ON")
        Else
            Write(":DEBug:CALibration:RLCal:STAT OFF")
        End If
    End Sub

    Public Overridable Sub SetAntennaMuxCalValidFlag(ByVal calState As State)
        If calState = State.On Then
            Write("DEBug:CALibration:ANTCal:STATe ON")
        Else
            Write("DEBug:CALibration:ANTCal:STATe OFF")
        End If
        ' The expected readback is the State name with its first character removed, matching the
        ' text form this command reports.
        ValidateQueryResponse("DEBug:CALibration:ANTCal:STATe", calState.ToString.Substring(1), "Set Antenna Mux Cal Valid Flag")
    End Sub
    ''' <summary>
    ''' Both outputs are set to -1 before anything is sent. If a later step throws, the caller's
    ''' variables hold -1 instead of earlier values.
    ''' </summary>
    Public Overridable Sub PerformIFGainCal(ByRef calStatus As Integer, ByRef measStatus As Integer)
        calStatus = -1
        measStatus = -1

        Dim cmd As String = ":DEBug:CALibration:IFGCal?"
        Write(cmd)
        ' Blocks 20 seconds after the query before reading. The reply is then split as
        ' "calStatus,measStatus" and each part is converted with CInt.
        System.Threading.Thread.Sleep(20000)
        Dim response As String = String.Empty
        Dim calResult() As String

        Read(response)
        calResult = Split(response, ",")
        calStatus = CInt(calResult(0).Trim)
        measStatus = CInt(calResult(1).Trim)

    End Sub
    ''' <summary>
    ''' Reads the IF gain factors as a length-prefixed block and trims them.
    ''' </summary>
    Public Overridable Function GetIFGainCalData() As String
        Dim modlCalData As String = ""
        modlCalData = GetBlockResponse(":DEBug:CALibration:IFGCal:FACTors?")
        Return modlCalData.Trim
    End Function
    Public Overridable Sub AdjustTCXO_DAC(ByVal frequencyInHz As Decimal, Optional ByVal waitTimeInSec As Integer = 25, Optional ByRef response As String = "")
        Dim curTime As Integer
        Write(":DEBug:CALibration:XOCal? " & frequencyInHz.ToString)
        ' Runs waitTimeInSec + 1 one-second sleeps, 26 by default. DoEvents before each sleep lets
        ' a Windows Forms thread keep handling messages while it waits.
        For curTime = 0 To waitTimeInSec Step 1
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(1000)
        Next
        Read(response)
    End Sub
    Public Overridable Function GetTCXOValue(ByVal parameter As TCXOParameter) As Decimal
        ' The enum is sent as its integer value, so FIELD_TCXO sends 4. The reply is read after
        ' 500 ms and converted to Decimal.
        Write(":DEBug:CALibration:XOCal:PARameter? " & CInt(parameter))
        Thread.Sleep(EMPIRICAL_DELAY)
        Dim response As String = String.Empty
        Read(response)
        Return ConvertStringToDecimal(response)
    End Function
    'CT CALIBRATION END
    Public Overridable Function GetPackageVersion() As String
        ' In simulation mode the fixed version text is returned and no query is sent.
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If
        Dim response As String = String.Empty
        Query("SYSTem:FIRMware:VERSion?", response)
        Return response
    End Function

    Private Function FormatVersion(ByVal versionNumber As Double) As String
        Dim version As String
        Dim MINOR_VERSION As Integer
        Dim MAJOR_VERSION As Integer
        Dim TEST_VERSION As Integer

        If versionNumber > TEST_VERSION_OFFSET Then
            versionNumber -= TEST_VERSION_OFFSET
            version = "T"
        Else
            version = "V"
        End If

        MINOR_VERSION = versionNumber Mod MINOR_VERSION_OFFSET
        MAJOR_VERSION = ((versionNumber - MINOR_VERSION) Mod MAJOR_VERSION_OFFSET) / MINOR_VERSION_OFFSET
        TEST_VERSION = (versionNumber - (versionNumber Mod MAJOR_VERSION_OFFSET)) / MAJOR_VERSION_OFFSET

        version &= CStr(TEST_VERSION) & _
                "." & _
                MAJOR_VERSION.ToString.PadLeft(2, "0"c)

        If MINOR_VERSION <> 0 Then
            version &= "." & MINOR_VERSION.ToString.PadLeft(4, "0"c)

        End If
        Return version
    End Function

    Public Overridable Sub SetSystemWatchdog(ByVal watchDogState As State)
        If watchDogState = State.On Then
            Write(":DEBug:WATChdog ON")
        Else
            Write(":DEBug:WATChdog OFF")
        End If
    End Sub
    ''' <summary>
    ''' The three parts are joined with commas and sent unchecked.
    ''' </summary>
    Public Overridable Sub SetDate(ByVal year As String, ByVal month As String, ByVal day As String)
        Write(":SYSTem:DATe " & year & "," & month & "," & day)
    End Sub
    Public Overridable Function GetDate() As String
        Dim response As String = String.Empty
        Dim dataString As String = String.Empty
        Query(":SYSTem:DATe?", response)
        ' The comma-separated reply is returned with slashes in place of commas.
        dataString = response.Replace(",", "/")
        Return dataString
    End Function
    ''' <summary>
    ''' Writes the attenuation in dB and hands the same command and value to ValidateQueryResponse.
    ''' </summary>
    Public Overridable Sub SetIFSerialAttenuation(ByVal attenIndB As Integer)
        Write(":DEBug:GAIN:SERial:IF " & attenIndB.ToString)
        ValidateQueryResponse(":DEBug:GAIN:SERial:IF", attenIndB, "Set IF Serial Attenuation")
    End Sub
    ''' <summary>
    ''' Hour, minute and second are joined with commas and sent unchecked.
    ''' </summary>
    Public Overridable Sub SetTime(ByVal hour As String, ByVal min As String, ByVal sec As String)
        Write(":SYSTem:TIMe " & hour & "," & min & "," & sec)
    End Sub
    Public Overridable Function GetTime() As String
        Dim response As String = String.Empty
        Dim dataString As String = String.Empty
        Query(":SYSTem:TIMe?", response)
        ' Commas become colons, so "13,5,9" is returned as "13:5:9"; single digits are not padded.
        dataString = response.Replace(",", ":")
        Return dataString
    End Function
    Public Overridable Sub SetDHCPState(ByVal DHCP_State As State)
        If DHCP_State = State.On Then
            Write(":SYSTem:COMMunicate:LAN:DHCP ON")
        Else
            Write(":SYSTem:COMMunicate:LAN:DHCP OFF")
        End If
    End Sub
    ''' <summary>
    ''' Any reply that contains "ON" counts as On; anything else is Off.
    ''' </summary>
    Public Overridable Function GetDHCPState() As State
        Dim response As String = String.Empty
        Query(":SYSTem:COMMunicate:LAN:DHCP?", response)
        If InStr(response, "ON") > 0 Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    ''' <summary>
    ''' Returns the first comma field of the current LAN configuration, which this method treats as
    ''' the IP address.
    ''' </summary>
    Public Overridable Function GetStaticIP() As String
        Dim response As String = String.Empty
        Dim ipAddress As String = String.Empty
        Query(":SYSTem:COMMunicate:LAN:CONFig:CURRent?", response)
        Dim splitval() As String
        splitval = Split(response, ",")
        ipAddress = splitval(0)
        Return ipAddress
    End Function
    Public Overridable Sub SetStaticLANConfiguration(ByVal IPAddress As String, ByVal gateway As String, ByVal subnet As String)
        ' Each of the three values is wrapped in double quotes and the values are separated by
        ' commas.
        Write(":SYSTem:COMMunicate:LAN:CONFig " & Chr(34) & IPAddress & Chr(34) & "," & Chr(34) & gateway & Chr(34) & "," & Chr(34) & subnet & Chr(34))
    End Sub
    Public Overridable Sub SetDNSServerAddress(ByVal serverNumber As String, ByVal serverIPAddress As String)
        ' The server number is inserted into the command header, so "1" produces DNSS1.
        Write(":SYSTem:COMMunicate:LAN:DNSS" & serverNumber & " " & Chr(34) & serverIPAddress & Chr(34))
    End Sub
    Public Overridable Function GetDNSServerAddress(ByVal serverNumber As String) As String
        Dim response As String = String.Empty
        Query(":SYSTem:COMMunicate:LAN:DNSS" & serverNumber & "?", response)
        Return response
    End Function
    ''' <summary>
    ''' Returns the raw GPS reply that GetGPSLocation parses. This version sends the query without a
    ''' leading colon.
    ''' </summary>
    Public Overridable Function GetGPSInfo() As String
        Dim response As String = String.Empty
        Query("FETCh:GPS?", response)
        Return response
    End Function
    Public Overridable Function GetStorageDevices() As String
        Dim response As String = String.Empty
        Query(":MMEMory:CATalog:MSUSs?", response)
        Return response
    End Function
    Public Overridable Function GetStorageDeviceDirectory(ByVal directory As String, ByVal device As String) As String
        Dim response As String = String.Empty
        ' Directory and device are each quoted, with the directory first.
        Query(":MMEMory:CATalog:DIRectory? " & Chr(34) & directory & Chr(34) & "," & Chr(34) & device & Chr(34), response)
        Return response
    End Function
    Public Overridable Sub StoreTraceOnStorageDevice(ByVal label As String, ByVal filePath As String, ByVal device As String)
        ' Sends the label, file path and device, each quoted, in that order.
        Write(":MMEMory:STORe:TRACe " & Chr(34) & label & Chr(34) & "," & Chr(34) & filePath & Chr(34) & "," & Chr(34) & device & Chr(34))
    End Sub
    Public Overridable Sub DeleteStorageDevicesDirectory(ByVal directory As String, ByVal device As String)
        ' Deletes a directory with a plain write, with no wait or check.
        Write(":MMEMory:DELete:DIRectory " & Chr(34) & directory & Chr(34) & "," & Chr(34) & device & Chr(34))
    End Sub
    Public Overridable Sub IO_WriteFile(ByVal msusDevice As String, ByVal targetFile As String, ByVal data As String)
        ' Builds a definite-length block: '#', then the number of digits in the length, then the
        ' length, then the data. For example, 1234 characters give "#41234" followed by the data.
        ' The length counts characters, not bytes.
        Dim length As String = data.Length
        WriteOPC(":MMEMory:DATA " & Chr(34) & targetFile & Chr(34) & "," & Chr(34) & msusDevice & Chr(34) & "," & "#" & length.Length & length & data, 60)
    End Sub
    Public Overridable Sub IO_DeleteFile(ByVal device As String, ByVal file As String)
        ' Deletes a file with WriteOPC. CPRI_IO_DeleteFile sends the same command with a plain
        ' write and a 3 second wait.
        WriteOPC(":MMEMory:DELete:File " & Chr(34) & file & Chr(34) & "," & Chr(34) & device & Chr(34), 60)
    End Sub
    Public Overridable Function IO_FileExists(ByVal device As String, ByVal fileName As String) As Boolean
        ' The last '/' part is the file name. The parent folder is rebuilt from parts 1 through
        ' n-2, so "/a/b/f.txt" gives parent "/a/b".
        Dim pathParts() As String = Split(fileName, "/")
        Dim targetFile As String = pathParts(pathParts.Length - 1)
        Dim parentFolder As String = "/"
        ' Part 0 is always skipped, so a relative "dir/f.txt" is looked up in "/" instead of
        ' "/dir".
        If pathParts.Length > 1 Then
            For strIndex As Integer = 1 To pathParts.Length - 2
                parentFolder = parentFolder.TrimEnd("/"c) & "/" & pathParts(strIndex)
            Next
        End If
        Dim response As String = GetStorageDeviceDirectory(parentFolder, device)
        ' Uses a substring test on the whole listing, so "f.txt" also matches a listing that
        ' contains "af.txt.bak".
        If (InStr(response, targetFile) > 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Function GetTraceSweepCount() As Integer
        Dim sweepCount As Integer
        ' QueryInteger fills the sweep count directly.
        QueryInteger("TRACE:SWEEP:COUNT?", sweepCount)
        Return sweepCount
    End Function
    Public Overridable Function GetCurrentApplicationNumber() As Integer
        ' Simulation returns the SPA number without querying.
        If SimulationMode Then
            Return CInt(SIMULATION_DEFAULT_APPLICATION)
        End If
        Dim response As String = String.Empty
        Query(":INST:NSEL?", response)
        ' CInt of the raw reply; non-numeric text throws InvalidCastException.
        Return CInt(response)
    End Function
    Public Overridable Function GetCurrentApplicationName() As String
        If SimulationMode Then
            Return CStr(CInt(SIMULATION_DEFAULT_APPLICATION))
        End If
        Dim response As String = String.Empty
        Query(":INST?", response)
        ' Quotes are removed and the text is trimmed, so a quoted name comes back bare.
        ' SelectMode_OM compares this value with "NONE".
        response = Replace(response, """", "")
        Return (response.Trim)
    End Function

    ''' <summary>
    ''' Turns the named application on or off by name with 1 or 0, then waits 1 second. The result
    ''' is not checked.
    ''' </summary>
    Private Sub SetCurrentApplicationName(ByVal currentApplication As String, ByVal state As State)
        If (state = State.On) Then
            Write(":INSTrument:APPLication:STATe " & currentApplication.ToString & ",1")
        Else
            Write(":INSTrument:APPLication:STATe " & currentApplication.ToString & ",0")
        End If
        Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub SelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 10)
        ' The current application is switched off first, whatever its name, before the new one is
        ' selected.
        Dim curAppName As String = GetCurrentApplicationName()
        SetCurrentApplicationName(curAppName, State.Off)
        'do not verify the return response for select application, as there could be no response in the above command for older model numbers
        Dim Command As String = "INSTrument:NSELect"
        ' If ModelNumber is still empty, an identity query is run before the switch. The identity
        ' text itself is discarded.
        If String.IsNullOrEmpty(Me.ModelNumber) Then
            Dim idnString As String = String.Empty
            IdentityQuery(idnString)
        End If
        Write(Command & " " & CInt(appNumber))
        ' Waits waitTimeInSec seconds (10 by default) before validating, then 5 more seconds
        ' afterwards. With the defaults the method blocks at least 16 seconds.
        Threading.Thread.Sleep(waitTimeInSec * 1000)
        ValidateQueryResponse(Command, CInt(appNumber), "Switch Mode to " & appNumber.ToString)
        Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Repeats until the instrument reports the requested application number, with no attempt
    ''' limit. Each failed query or selection shows a Retry/Cancel box; Cancel rethrows the caught
    ''' exception.
    ''' </summary>
    Public Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
        Dim curAppNumber As Integer = -1
        While curAppNumber <> appNumber
            Dim result As MsgBoxResult = MsgBoxResult.Retry
            While (result = MsgBoxResult.Retry)
                Try
                    curAppNumber = GetCurrentApplicationNumber()
                    result = MsgBoxResult.Ok
                Catch ex As Exception
                    result = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If (result = MsgBoxResult.Cancel) Then
                        Throw ex
                    End If
                End Try
                ' Before each retry an open session is closed and reopened with the arguments
                ' 60000, False, True, True, so a broken connection is rebuilt before the next
                ' attempt.
                If (result = MsgBoxResult.Retry) Then
                    If IsSessionOpen Then
                        CloseSession()
                    End If
                    OpenSession(60000, False, True, True)
                End If
            End While
            ' Selection runs only when the number differs. After a successful SelectMode the outer
            ' loop queries again, so a mode that does not take effect is selected repeatedly.
            If (curAppNumber <> appNumber) Then
                result = MsgBoxResult.Retry
                While (result = MsgBoxResult.Retry)
                    Try
                        SelectMode(appNumber, waitTimeInSec)
                        result = MsgBoxResult.Ok
                    Catch ex As Exception
                        result = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If (result = MsgBoxResult.Cancel) Then
                            Throw ex
                        End If
                    End Try
                    If (result = MsgBoxResult.Retry) Then
                        If IsSessionOpen Then
                            CloseSession()
                        End If
                        OpenSession(60000, False, True, True)
                    End If
                End While
            End If
        End While
        ' A further 1 second pause after the instrument reports the target mode.
        System.Threading.Thread.Sleep(1000)
    End Sub


    Public Overridable Sub LockModelForService(ByVal lockState As State)
        If lockState = State.On Then
            ' The same lock command carries 1 for On and 0 for Off; nothing reads back the result
            ' here.
            Write(":DEBug:SYSTem:LOCK 'SERVICE_PASSWORD',1")
        Else
            Write(":DEBug:SYSTem:LOCK 'SERVICE_PASSWORD',0")
        End If
    End Sub
    Public Overridable Function GetLockModelState() As SystemLockLevel
        Dim response As String = String.Empty
        Query(":DEBug:SYSTem:LOCK:LEVel?", response)
        ' The digits 0, 1 and 2 map to the three lock levels. Any other reply falls out of the
        ' Select and returns the enum default 0, Normal_Locked.
        Select Case Trim(response)
            Case "0"
                Return SystemLockLevel.Normal_Locked
            Case "1"
                Return SystemLockLevel.Unlocked_Service
            Case "2"
                Return SystemLockLevel.Unlocked_Debug
        End Select
    End Function

    Public Overridable Function GetExternalSN() As String
        Dim response As String = String.Empty
        Query(":DEBug:SYSTem:EXTSerial?", response)
        ' Returns the external serial number trimmed of surrounding spaces.
        Return Trim(response)
    End Function
    ''' <summary>
    ''' Writes the value for one DAC path, then reads the whole table back as a block and looks for
    ''' "name=value". A DACPath value outside the four members sends nothing.
    ''' </summary>
    Public Overridable Sub StoreOverPowerDAC(ByVal DACPath As DACPath, ByVal value As Integer)
        Dim response As String = ""
        Select Case DACPath
            Case DACPath.dacHighAttenNoPreamp
                Write(":DEBug:OP:DAC:VAL dacHighAttenNoPreamp," & value.ToString)
                response = GetBlockResponse(":DEBug:OP:DAC:VAL?")
                ' The check is a substring test, so storing 4 also passes if the table reads
                ' "dacHighAttenNoPreamp=42".
                If (InStr(response, "dacHighAttenNoPreamp=" & value.ToString)) <= 0 Then
                    Dim errStr As String = "Expected = " & value.ToString
                    Throw New InstrumentException("Failed to Store Over Power DAC & (Parameter mismatch: " & errStr & ")", ":DEBug:OP:DAC:VAL")
                End If
            Case DACPath.dacHighAttenWPreamp
                Write(":DEBug:OP:DAC:VAL dacHighAttenWPreamp," & value.ToString)
                response = GetBlockResponse(":DEBug:OP:DAC:VAL?")
                If (InStr(response, "dacHighAttenWPreamp=" & value.ToString)) <= 0 Then
                    Dim errStr As String = "Expected = " & value.ToString
                    Throw New InstrumentException("Failed to Store Over Power DAC & (Parameter mismatch: " & errStr & ")", ":DEBug:OP:DAC:VAL")
                End If
            Case DACPath.dacLowAttenNoPreamp
                Write(":DEBug:OP:DAC:VAL dacLowAttenNoPreamp," & value.ToString)
                response = GetBlockResponse(":DEBug:OP:DAC:VAL?")
                If (InStr(response, "dacLowAttenNoPreamp=" & value.ToString)) <= 0 Then
                    Dim errStr As String = "Expected = " & value.ToString
                    Throw New InstrumentException("Failed to Store Over Power DAC & (Parameter mismatch: " & errStr & ")", ":DEBug:OP:DAC:VAL")
                End If
            Case DACPath.dacLowAttenWPreamp
                Write(":DEBug:OP:DAC:VAL dacLowAttenWPreamp," & value.ToString)
                response = GetBlockResponse(":DEBug:OP:DAC:VAL?")
                If (InStr(response, "dacLowAttenWPreamp=" & value.ToString)) <= 0 Then
                    Dim errStr As String = "Expected = " & value.ToString
                    Throw New InstrumentException("Failed to Store Over Power DAC & (Parameter mismatch: " & errStr & ")", ":DEBug:OP:DAC:VAL")
                End If
        End Select
    End Sub

    Public Overridable Sub SetOverPowerRelayState(ByVal state As State)
        ' Off sends OPEN and On sends CLOSed. Any other state writes nothing, but the 500 ms wait
        ' still runs.
        Select Case state
            Case state.Off
                Write(":INPut:OPOWer:RELay:STATe OPEN")
            Case state.On
                Write(":INPut:OPOWer:RELay:STATe CLOSed")
        End Select
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Function IsOverPower() As Boolean
        Dim response As String = String.Empty
        Query(":INPut:OPOWer:RELay:STATe?", response)
        ' Only a trimmed "CLOS" reply means not over power. OPEN, an empty reply or any other text
        ' returns True.
        If response.Trim = "CLOS" Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Overridable Function GetMACAddress() As String
        Dim response As String = String.Empty
        Dim returnValue As String = String.Empty
        Query(":SYSTem:MACaddress?", response)
        ' Takes two characters at offsets 0, 3, 6, 9, 12 and 15. A 17-character reply with a
        ' separator every third character yields twelve hex digits in upper case; a shorter reply
        ' makes Substring throw.
        For i As Integer = 0 To 15 Step 3
            returnValue &= response.Substring(i, 2)
        Next
        Return UCase(returnValue)
    End Function
    Public Overrides Function GetOptions() As String
        Dim response As String = String.Empty
        ' Returns the raw option list. SetPreampState splits it on commas, spaces and slashes.
        Query(":SYSTem:OPTions?", response)
        Return response
    End Function
    Public Overridable Sub RebootAsFactoryDefault()
        ' Sends the factory-default reset with no wait; the session may be unusable until the
        ' instrument restarts.
        Write(":SYSTem:DEFault:RESet:FACTory")
    End Sub
    Public Overridable Sub MasterReset()
        ' Master reset, sent the same way with no wait.
        Write(":SYSTem:DEFault:RESet:MASTer")
    End Sub
    Public Overridable Function GetModelNumber() As String
        Dim response As String = String.Empty
        ' Returns the model text from the debug model query, trimmed.
        Query(":DEBug:SYSTem:MODel?", response)
        Return response.Trim
    End Function
    ''' <summary>
    ''' Reads a definite-length block: character 1 is the digit count n, the next n characters give
    ''' the byte length L, and the data starts at index n + 2. For example, "#15hello" gives n = 1,
    ''' L = 5 and data "hello".
    ''' </summary>
    Public Overridable Function GetBlockResponse(ByVal SCPI As String) As String
        Dim numBytes As Integer
        Dim resp As String = ""
        Dim returnValue As String = ""
        Try
            Write(SCPI)
            Read(resp)
            numBytes = CInt(resp.Substring(1, 1))
            ' A digit count of 0 shows an information box and leaves through Exit Try, so an empty
            ' string is returned instead of an exception.
            If (numBytes) = 0 Then
                MsgBox("No data is returned from the SCPI command" & SCPI & ". Please check DUT connections.", MsgBoxStyle.Information, "Get Block Response")
                Exit Try
            End If

            Dim traceDataLength As Integer
            Dim bytes As Byte() = New Byte() {}
            traceDataLength = CInt(resp.Substring(2, numBytes))
            returnValue = resp.Remove(0, numBytes + 2)
            If (returnValue <> "") Then
                bytes = System.Text.Encoding.UTF8.GetBytes(returnValue)
            End If
            ' UBound + 1 is the UTF-8 byte count of the data read so far, and 0 for the initial
            ' empty array. Further reads are appended until L bytes have arrived.
            Dim bytesRemaining As Integer = traceDataLength - (UBound(bytes) + 1)
            While (bytesRemaining > 0)
                If returnValue = "" Then
                    resp = ""
                End If
                Read(resp)
                bytes = System.Text.Encoding.UTF8.GetBytes(resp)
                bytesRemaining = bytesRemaining - (UBound(bytes) + 1)
                returnValue &= resp
            End While
        Catch ex As Exception
            ' Any failure in the block read is wrapped with the trace-data message, whichever
            ' command was sent.
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Aggregation is sent as 1 or 0, then a 1 second wait follows; CPRI_GetAggregation reads it
    ''' back.
    ''' </summary>
    Public Overridable Sub CPRI_SetAggregation(ByVal aggregationState As State)
        If aggregationState = State.On Then
            Write("SENSe:CPRI:AGGRegation 1")
        Else
            Write("SENSe:CPRI:AGGRegation 0")
        End If
        System.Threading.Thread.Sleep(1000)
    End Sub
    ''' <summary>
    ''' Test tone is sent as 1 or 0, then a 1 second wait follows.
    ''' </summary>
    Public Overridable Sub CPRI_SetTestToneState(ByVal toneState As State)
        If toneState = State.On Then
            Write("DIAGnostic:CPRI:TSIGnal 1")
        Else
            Write("DIAGnostic:CPRI:TSIGnal 0")
        End If
        System.Threading.Thread.Sleep(1000)
    End Sub
    Public Overridable Sub CPRI_SetReserveBits(ByVal reserveBits As Integer)
        ' Writes the value and passes the same command and value to ValidateQueryResponse.
        Write("SENSe:CPRI:IQ:BITS:REServe " & reserveBits.ToString)
        ValidateQueryResponse("SENSe:CPRI:IQ:BITS:REServe", reserveBits, "CPRI Set Reserve Bits")
    End Sub
    Public Overridable Sub CPRI_SetIQBitWidth(ByVal iqBitWidth As Integer)
        Write("SENSe:CPRI:IQ:BITS " & iqBitWidth.ToString)
        ValidateQueryResponse("SENSe:CPRI:IQ:BITS", iqBitWidth, "CPRI Set IQ Bit Width")
    End Sub
    Public Overridable Sub CPRI_SetAxcNumber(ByVal axcNo As Integer)
        Write("SENSe:CPRI:AXC " & axcNo.ToString)
        ValidateQueryResponse("SENSe:CPRI:AXC", axcNo, "CPRI Set Axc Number")
    End Sub
    Public Overridable Sub CPRI_SetLinkRate(ByVal linkRate As CPRI_LinkRate)
        ' The enum value is the rate times 1000. RATE_2457_6 = 2457600 is sent as 2457.6, and the
        ' Double is formatted with the current culture.
        Write("SENSe:CPRI:LRATe " & linkRate / 1000)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ValidateQueryResponse("SENSe:CPRI:LRATe", linkRate / 1000, "CPRI Set Link Rate")
    End Sub
    Public Overridable Sub CPRI_SetBandwidth(ByVal bandWidth As CPRI_Bandwidth)
        ' The bandwidth is sent as its Hz value; BW_10MHz sends 10000000.
        Write("SENSe:CPRI:BANDwidth " & bandWidth)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ValidateQueryResponse("SENSe:CPRI:BANDwidth", bandWidth, "CPRI Set Bandwidth")
    End Sub
    Public Overridable Sub CPRI_SetFrequencyOffset(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz)
        ' The frequency is formatted with the invariant culture and followed by the unit name,
        ' such as Hz. Validation compares only the number.
        Write("SENSe:FREQ:OFFSET " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ValidateQueryResponse("SENSe:FREQ:OFFSET", frequency, "CPRI Set Frequency offset")
    End Sub
    Public Overridable Function CPRI_GetAggregation() As State
        Dim response As String = String.Empty
        Query("SENSe:CPRI:AGGRegation?", response)
        ' Any reply that contains the character "1" counts as On, so "10" would also read as On.
        If InStr(response, "1") > 0 Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    Public Overridable Function CPRI_GetTestToneState() As State
        Dim response As String = String.Empty
        Query("DIAGnostic:CPRI:TSIGnal?", response)
        ' Same containment test as CPRI_GetAggregation.
        If InStr(response, "1") > 0 Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    Public Overridable Function CPRI_GetReserveBits() As Integer
        Dim response As String = String.Empty
        Query("SENSe:CPRI:IQ:BITS:REServe?", response)
        ' Convert.ToInt32 throws on non-numeric or padded text that it cannot parse.
        Return Convert.ToInt32(response)
    End Function
    Public Overridable Function CPRI_GetIQBitWidth() As Integer
        Dim response As String = String.Empty
        Query("SENSe:CPRI:IQ:BITS?", response)
        Return Convert.ToInt32(response)
    End Function
    Public Overridable Function CPRI_GetAxcNumber() As Integer
        Dim response As String = String.Empty
        Query("SENSe:CPRI:AXC?", response)
        Return Convert.ToInt32(response)
    End Function
    Public Overridable Function CPRI_GetLinkRate() As CPRI_LinkRate
        Dim response As String = String.Empty
        Query("SENSe:CPRI:LRATe?", response)
        ' Multiplies the reply by 1000 to rebuild the enum value. For example, "2457.6" becomes
        ' "2457600", which parses as RATE_2457_6. Enum.Parse accepts a numeric string even if no
        ' member has that value.
        response = Convert.ToString(Convert.ToDouble(response) * 1000)
        Return [Enum].Parse(GetType(CPRI_LinkRate), response)
    End Function
    Public Overridable Function CPRI_GetBandwidth() As CPRI_Bandwidth
        Dim response As String = String.Empty
        Query("SENSe:CPRI:BANDwidth?", response)
        ' Parses the reply either as the Hz number or as a member name; for example, "10000000"
        ' gives BW_10MHz.
        Return [Enum].Parse(GetType(CPRI_Bandwidth), response)
    End Function
    Public Overridable Function CPRI_GetRendalorFpgaVersion() As String
        Dim response As String = String.Empty
        Query(":DIAG:CPRI:VERS:FPGA?", response)
        Return response
    End Function
    Public Overridable Function CPRI_GetRendalorCpldVersion() As String
        Dim response As String = String.Empty
        Query("DIAG:CPRI:VERS:CPLD?", response)
        Return response
    End Function
    Public Overridable Function CPRI_GetAceFpgaVersion() As String
        Dim response As String = String.Empty
        Query(":DIAG:CPRI:VERS:FPGA:CORE?", response)
        Return response
    End Function
    Public Overridable Function CPRI_GetSfpInformation(ByVal port As Integer, ByVal parameter As String) As String
        Dim response As String = String.Empty
        ' The port number goes into the header, so port 2 queries ":CPRI:PORT2:SFP?" followed by
        ' the parameter text.
        Query(":CPRI:PORT" & port & ":SFP? " & parameter, response)
        Return response
    End Function
    Public Overridable Sub CPRI_SetSfpPortNumber(ByVal portNumber As Integer)
        ' Closes the SFP port route and validates it through ValidateQueryResponse with the same
        ' command.
        Write("ROUTe:CPRI:CLOSe " & portNumber.ToString)
        ValidateQueryResponse("ROUTe:CPRI:CLOSe", portNumber, "CPRI Set SFP Port Number")
    End Sub
    Public Overridable Sub CPRI_SetSfpPortNumber(ByVal portNumber As Integer, ByVal isSystemLevel As Boolean)
        Dim cmd As String = "ROUTe:CPRI:CLOSe"
        If isSystemLevel Then
            ' For system level, the header is prefixed with ROUTe and the selected application
            ' index, so index 3 gives "ROUTe3:ROUTe:CPRI:CLOSe".
            Dim appNumber As Integer = MT1000_GetSelectedApp()
            cmd = "ROUTe" & appNumber & ":ROUTe:CPRI:CLOSe"
        End If

        Write(cmd & " " & portNumber.ToString)
        ValidateQueryResponse(cmd, portNumber, "CPRI Set SFP Port Number")
    End Sub
    Public Overridable Function CPRI_GetSfpPortNumber() As Integer
        Dim response As String = String.Empty
        ' Reads the route without an application prefix.
        Query("ROUTe:CPRI:CLOSe?", response)
        Return Convert.ToInt32(response)
    End Function
    Public Overridable Function CPRI_GetSfpPortNumber(ByVal isSystemLevel As Boolean) As Integer
        Dim response As String = String.Empty
        ' Uses the same prefixed form as the matching setter when isSystemLevel is True.
        If isSystemLevel Then
            Dim appNumber As Integer = MT1000_GetSelectedApp()
            Query("ROUTe" & appNumber & ":ROUTe:CPRI:CLOSe?", response)
        Else
            Query("ROUTe:CPRI:CLOSe?", response)
        End If

        Return Convert.ToInt32(response)
    End Function

    Public Overridable Function CPRI_GetFrequencyOffset() As Decimal
        Dim offset As Decimal
        ' QueryDecimal fills the offset directly.
        QueryDecimal("SENSe:FREQ:OFFSET?", offset)
        Return offset
    End Function
    ''' <summary>
    ''' Sends the same self-test as SPASelfTest with the short header. Groups without a comma are
    ''' skipped instead of being parsed, so a trailing empty group does not fail.
    ''' </summary>
    Public Overridable Function CPRI_SelfTest(Optional ByRef response As String = "") As Dictionary(Of String, List(Of String))
        Write("INIT:SPA:SELFtest?")
        Thread.Sleep(3000)
        Read(response)
        Dim parsedValues As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        Dim resultParams As String() = Split(response, "},")
        For Each resultParam As String In resultParams
            If (InStr(resultParam, ",")) Then
                Dim params As String() = Split(resultParam, ",")
                Dim id As String() = Split(params(0), ":")
                Dim subTestDict As New List(Of String)
                For index As Integer = 1 To params.Length - 1
                    Dim subTestParam As String() = Split(params(index), ":")
                    subTestDict.Add(subTestParam(1).Replace("""", "").Trim)
                Next
                parsedValues.Add(id(1).Replace("""", "").Trim, subTestDict)
            End If
        Next
        Return parsedValues
    End Function

    Public Overridable Sub CPRI_SetFactoryCalDate(ByVal calDate As String)
        ' The date text is sent inside double quotes, followed by a 500 ms wait.
        Write(":DEB:CPRI:CAL:FDATE " & Chr(34) & calDate & Chr(34))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function CPRI_GetFactoryCalDate() As String
        Dim calDate As String = String.Empty
        ' Returns the raw reply, including any quotes the instrument adds.
        Query(":DEB:CPRI:CAL:FDATE?", calDate)
        Return calDate
    End Function
    Public Overridable Sub CPRI_StartWebServer()
        ' Enables the web server and blocks 10 seconds.
        Write("DEBUG:WEBSERVER:ENABLE")
        Threading.Thread.Sleep(10000)
    End Sub
    'CPRI Commands for MT982xx-C
    Public Sub CPRI_SetBbuEmuState(ByVal state As State)
        ' The text sent is the State name with its first character removed, then a 7 second wait
        ' follows.
        Write("CONFigure:BBUEmulation " & state.ToString.Remove(0, 1))
        Thread.Sleep(7000)
    End Sub
    Public Function CPRI_GetBbuEmuState() As State
        Dim response As String = String.Empty
        Dim stateValue As State
        Query("CONFigure:BBUEmulation?", response)
        ' Accepts 0/OFF and 1/ON without regard to case or padding; any other reply throws.
        Select Case response.Trim.ToUpper
            Case "0", "OFF"
                stateValue = State.Off
            Case "1", "ON"
                stateValue = State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
        Return stateValue
    End Function
    Public Function CPRI_GetIpTable() As String
        Dim response As String = String.Empty
        ' Returns the raw address table reply unparsed.
        Query(":SYSTem:BBUE:IP:ADDRess?", response)
        Return response
    End Function
    Public Sub CPRI_InitializeRRH(ByVal ipIndex As Integer)
        ' Sets the index, waits 2 seconds, then requests the parameters. Each write goes through
        ' WriteOPC.
        WriteOPC(":INITiate:RRH:INDex " & ipIndex.ToString, 60)
        Thread.Sleep(2000)
        WriteOPC(":INITiate:RRH:PARams", 60)
    End Sub
    Public Function CPRI_GetRRHParameters() As String
        Dim response As String = String.Empty
        ' Returns the raw parameter reply.
        Query("SENSe:RRH:PARams?", response)
        Return response
    End Function
    Public Sub CPRI_SetRRHConfigurationFile(ByVal configFile As String)
        ' The configuration file name is quoted; a fixed 5 second wait follows.
        Write(":CONFigure:REMote:RADio:TYPE " & Chr(34) & configFile & Chr(34))
        Thread.Sleep(5000)
    End Sub
    Public Sub CPRI_SetWaveformPlaybackFile(ByVal waveformFile As String)
        ' The waveform file name is quoted; a fixed 20 second wait follows.
        Write(":DATA:WAVeform:LTE:NAME " & Chr(34) & waveformFile & Chr(34))
        Thread.Sleep(20000)
    End Sub
    Public Sub CPRI_SetWaveformPlaybackState(ByVal state As State)
        ' Uses the same first-character removal of the State name as CPRI_SetBbuEmuState.
        Write(":DATA:WAVeform:LTE:PLAY " & state.ToString.Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Function CPRI_GetWaveformPlaybackState() As State
        Dim response As String = String.Empty
        Dim stateValue As State
        Query(":DATA:WAVeform:LTE:PLAY?", response)
        ' Same accepted replies as CPRI_GetBbuEmuState: 0/OFF and 1/ON, case-insensitive.
        Select Case response.Trim.ToUpper
            Case "0", "OFF"
                stateValue = State.Off
            Case "1", "ON"
                stateValue = State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
        Return stateValue
    End Function
    'CPRI Commands for MT982xx-C (End)

    Public Overridable Sub CPRI_IO_DeleteFile(ByVal device As String, ByVal file As String)
        ' Plain write followed by a 3 second wait, instead of the WriteOPC used by IO_DeleteFile.
        Write(":MMEMory:DELete:File " & Chr(34) & file & Chr(34) & "," & Chr(34) & device & Chr(34))
        Threading.Thread.Sleep(3000)
    End Sub


    '-------------------------------------------------------------------------------------------------------------
    'MT1000 Application Commands
    Public Sub MT1000_Reset()
        ' Sends the standard reset through WriteOPC, then waits 5 more seconds.
        WriteOPC("*RST", 60)
        Thread.Sleep(5000)
    End Sub
    Public Function MT1000_GetPowerOnSelfTestStatus() As Boolean
        ' Starts at "1" so that a reply left unchanged reads as failure. Only "0", the standard
        ' passing result of *TST?, returns True.
        Dim response As String = "1"

        Query("*TST?", response)
        If (response = "0") Then
            Return True
        End If
        Return False
    End Function
    Public Sub MT1000_SetSystemDate(ByVal sysDate As String)
        ' The date text is passed through unchanged.
        WriteOPC("SYSTem:DATE " & sysDate, 60)
    End Sub
    Public Sub MT1000_SetSystemTime(ByVal sysTime As String)
        ' The time text is passed through unchanged.
        WriteOPC("SYSTem:TIME " & sysTime, 60)
    End Sub
    Public Function MT1000_GetSystemDate() As String
        Dim response As String = ""
        Query("SYSTem:DATE?", response)
        Return response
    End Function
    Public Function MT1000_GetSystemTime() As String
        Dim response As String = ""
        Query("SYSTem:TIME?", response)
        Return response
    End Function
    Public Sub MT1000_SelectApp(ByVal appNumber As Integer)
        ' Selects the application by index; MT1000_VerifyAndSelectApp calls this after connecting.
        WriteOPC("INSTrument:SELect " & appNumber, 60)
    End Sub
    Public Sub MT1000_TerminateApp(ByVal appNumber As Integer)
        ' Ends the application with the given index.
        WriteOPC("INSTrument:TERMinate " & appNumber, 60)
    End Sub
    Public Sub MT1000_StartAppGUI()
        ' Starts the application GUI and blocks 10 seconds.
        WriteOPC("INSTrument:STARt:GUI", 60)
        Thread.Sleep(10000)
    End Sub
    Public Function MT1000_GetSelectedApp() As Integer
        ' Starts at -1 so that an unfilled value is distinct from any valid index.
        Dim response As Integer = -1
        QueryInteger("INSTrument:SELect?", response)
        Return response
    End Function
    Public Function MT1000_GetRunningAppsCatalog() As String
        Dim response As String = ""
        ' Returns the running-application catalog that MT1000_VerifyAndSelectApp searches for the
        ' application name and index.
        Query("INSTrument:CATalog?", response)
        Return response
    End Function
    Public Function MT1000_GetNoOfRunningApps() As Integer
        Dim response As Integer = 0
        ' Starts at 0 so that an unfilled count reads as nothing running.
        QueryInteger("INSTrument:COUNt?", response)
        Return response
    End Function
    Public Sub MT1000_SetBertSDHPDHRx1Chan(ByVal channel As Integer)
        ' Sets the receive channel through WriteOPC.
        WriteOPC("SDH:RX1:CHAN " & channel, 60)
    End Sub
    Public Function MT1000_GetBertSDHPDHRx1Chan() As Integer
        Dim response As Integer = -1
        QueryInteger("SDH:RX1:CHAN?", response)
        Return response
    End Function
    Public Sub MT1000_SetBertOtnRx1Pattern(ByVal pattern As String)
        WriteOPC("OTN:RX1:PATT " & pattern, 60)
    End Sub
    Public Function MT1000_GetBertOtnRx1Pattern() As String
        Dim response As String = ""
        Query("OTN:RX1:PATT?", response)
        Return response
    End Function
    ''' <summary>
    ''' Works out a start command for the chosen application from the port catalog, starts it if
    ''' needed, and waits for it to appear. It then connects to and selects its index.
    ''' </summary>
    Public Sub MT1000_VerifyAndSelectApp(ByVal appId As MT1000_App, Optional ByVal waitTimeInSec As Integer = 25)
        Dim appCmd As String = ""
        Dim appName As String = ""

        Dim modules As String = MT1000_GetPortsCatalog()

        Select Case appId
            Case MT1000_App.CPRI_RF
                'DIP-1705-212 - Switching Issue Between CPRI10G and CPRI25G
                '2- CPRI-10G Switches to CPRI-25G Automatically
                '3- Eventually, It Freezes or Restarts the Unit.
                If InStr(modules, "CPRI") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. CPRI module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    ' The module number is the single character just before the first "-CPRI". For
                    ' example, "2-CPRI" gives 2, so only one-digit module numbers are recognised.
                    modArr = Split(modules, "-CPRI")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "CPRI-RF"
                    appCmd = "INST:STAR CPRI-RF," & modNumn & "-CPRI"
                End If
            Case MT1000_App.BERT_SDHPDH
                If InStr(modules, "-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. 10G module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    ' Splitting at the first "-PORT2" leaves text ending in the module digit. For
                    ' example, "3-PORT1,3-PORT2" gives "3-PORT1,3", so the module number is 3.
                    modArr = Split(modules, "-PORT2")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "TP-BERT-SDHPDH"
                    appCmd = "INST:STAR TP-BERT-SDHPDH," & modNumn & "-PORT1"
                End If
            Case MT1000_App.BERT_OTN
                If InStr(modules, "-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. 10G module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    modArr = Split(modules, "-PORT2")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "TP-BERT-OTN"
                    appCmd = "INST:STAR TP-BERT-OTN," & modNumn & "-PORT2"
                End If
            Case MT1000_App.BERT_SDHPDH_2PORT
                If InStr(modules, "-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. 10G module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    modArr = Split(modules, "-PORT2")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "TP-BERT-SDHPDH"
                    appCmd = "INST:STAR TP-BERT-SDHPDH," & modNumn & "-PORT1," & modNumn & "-PORT2"
                End If
            Case MT1000_App.OTDR
                ' The OTDR case needs "1-PORT" in the catalog and always starts on module 1 port
                ' 1.
                If InStr(modules, "1-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. OTDR module not detected.")
                Else
                    appName = "OTDR-OTDR"
                    appCmd = "INST:STAR OTDR-OTDR,1-PORT1"
                End If
            Case MT1000_App.BERT_ETHERNET_2PORT
                If InStr(modules, "-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. 10G module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    modArr = Split(modules, "-PORT2")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "TP-BERT-ETH"
                    appCmd = "INST:STAR TP-BERT-ETH," & modNumn & "-PORT1," & modNumn & "-PORT2"
                End If
            Case MT1000_App.BERT_OTN_2PORT
                If InStr(modules, "-PORT") = 0 Then
                    Throw New InstrumentException("Failed to switch to " & appName & " App. 10G module not detected.")
                Else
                    Dim modNumn As Integer
                    Dim modArr() As String
                    modArr = Split(modules, "-PORT2")
                    modNumn = CInt(modArr(0).Substring(modArr(0).Length - 1))

                    appName = "TP-BERT-OTN"
                    appCmd = "INST:STAR TP-BERT-OTN," & modNumn & "-PORT1," & modNumn & "-PORT2"
                End If
            Case Else
                Throw New InstrumentException("Invalid MT1000x Application")
        End Select

        Dim result As MsgBoxResult = MsgBoxResult.Retry
        While (result = MsgBoxResult.Retry)
            Try
                Dim response As String = ""

                'Substitude Below issue for CPRI on OS2.30
                '-
                'No of Running Apps Shows 1 after boot, but the launched CPRI-25G module not fully initialized and running.
                'In the Next step, Writing CMD again and CPRI-25G module initilialized.
                'Workaround for this issue is run the application once.
                'CPRI-25G module fully ready during CPRI RF app verification and on next fresh run CPRI works properly.

                If MT1000_GetNoOfRunningApps() = 0 Then
                    Write(appCmd)
                    Threading.Thread.Sleep(waitTimeInSec * 1000)

                    For count As Integer = 1 To 6
                        If (InStr(MT1000_GetRunningAppsCatalog(), appName) > 0) Then
                            Exit For
                        End If
                        System.Threading.Thread.Sleep(10000)
                    Next
                End If

                response = MT1000_GetRunningAppsCatalog()

                ' If the name is still missing, the start command is sent again and the same
                ' polling repeats, so one attempt can take well over two minutes.
                If InStr(response, appName) = 0 Then
                    Write(appCmd)
                    Threading.Thread.Sleep(waitTimeInSec * 1000)

                    For count As Integer = 1 To 6
                        response = MT1000_GetRunningAppsCatalog()
                        If (InStr(response, appName) > 0) Then
                            Exit For
                        End If
                        System.Threading.Thread.Sleep(10000)
                    Next
                End If
                If (InStr(response, appName) > 0) Then
                    Dim splitVal() As String
                    Dim splitVal2() As String
                    Dim reversePortIndex As Integer

                    ' The index is taken from the field just before the application name, minus
                    ' its first character. For text ending ",x4," before the name, the index is 4.
                    splitVal = Split(response, appName)
                    splitVal2 = Split(splitVal(0), ",")
                    reversePortIndex = CInt(splitVal2(splitVal2.Length - 2).Substring(1))

                    ' The method connects first and selects second, then confirms that the
                    ' selected index equals the parsed one.
                    MT1000_ConnectToApp(reversePortIndex)
                    MT1000_SelectApp(reversePortIndex)

                    If MT1000_GetSelectedApp() <> reversePortIndex Then Throw New InstrumentException("Failed to switch to " & appName & " App")
                    result = MsgBoxResult.Ok

                Else
                    Throw New InstrumentException("Failed to switch to " & appName & " App")
                End If

            Catch ex As Exception
                result = MsgBox("Failed to switch to " & appName & " App!", MsgBoxStyle.RetryCancel)
                If (result = MsgBoxResult.Cancel) Then
                    Throw ex
                End If
            End Try

            ' On Retry the session is closed and reopened as in VerifyAndSelectMode. Each pass
            ' ends with a 1 second pause.
            If (result = MsgBoxResult.Retry) Then
                If IsSessionOpen Then
                    CloseSession()
                End If
                OpenSession(60000, False, True, True)
            End If
            Thread.Sleep(1000)
        End While
    End Sub

    Private Sub MT1000_TelnetSendCommand(ByRef Client As System.Net.Sockets.TcpClient, ByVal Command As String)
        Dim outBuff() As Byte
        Dim outNetStream As System.Net.Sockets.NetworkStream = Nothing
        outBuff = System.Text.Encoding.ASCII.GetBytes(Command & ControlChars.Cr)
        outNetStream = Client.GetStream
        outNetStream.Write(outBuff, 0, outBuff.Length)
    End Sub

    Private Function MT1000_TelnetReadPrompt(ByRef Client As System.Net.Sockets.TcpClient, ByVal Prompt As String, ByVal TimeoutSecs As Single, ByRef Response As String) As Boolean
        ' Read until one of the following events happens:
        '   a prompt is read
        '   a timeout occurs
        ' Returns True if read successful
        Response = ""
        Dim Buffer(Client.ReceiveBufferSize) As Byte
        Dim Data(4) As String
        Dim cnt As Short
        Dim IsTimeout As Boolean
        Dim BytesRead As Integer
        Dim inNetStream As System.Net.Sockets.NetworkStream = Nothing

        inNetStream = Client.GetStream
        Dim startTime As DateTime = Now()
        Dim blanknum As Short = 0
        cnt = 0
        BytesRead = 1
        Dim lastTransmissionEmpty As Boolean = False
        Client.ReceiveTimeout = 1000 * TimeoutSecs
        Data(0) = ""
        Data(1) = ""
        Data(2) = ""
        Data(3) = ""
        Data(4) = ""

        Dim Rawdata As String = ""
        IsTimeout = False
        Dim estimatedEndTime As DateTime
        Do

            System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY * cnt)
            If cnt = 4 Then
                System.Threading.Thread.Sleep(1000 * TimeoutSecs)
            End If

            ' Clear buffer
            System.Array.Clear(Buffer, 0, Buffer.Length)

            If inNetStream.CanRead Then
                Try
                    BytesRead = inNetStream.Read(Buffer, 0, Client.ReceiveBufferSize)
                    lastTransmissionEmpty = False
                Catch ext As Exception
                    lastTransmissionEmpty = True
                    BytesRead = 0
                End Try

            End If

            Data(cnt) = System.Text.Encoding.ASCII.GetString(Buffer)

            ' Only keep bytes read
            Data(cnt) = Left(Data(cnt), BytesRead)
            ' Remove Returns and line feeds
            Data(cnt) = Trim(Data(cnt).Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ""))

            '
            ' If the prompt is NEWLINE, stop when the last 2 bytes read are a carriage return and newline,
            ' even if there is more data after.
            '
            If BytesRead >= 2 AndAlso (Buffer(BytesRead - 1) = 10 And Buffer(BytesRead - 2) = 13) And Prompt = "NEWLINE" Then
                IsTimeout = True
            End If

            cnt = cnt + 1
            estimatedEndTime = Now()
        Loop Until Data(cnt - 1).IndexOf(Prompt) <> -1 Or estimatedEndTime.Subtract(startTime).TotalSeconds > TimeoutSecs Or IsTimeout
        Response = Data(0) & Data(1) & Data(2) & Data(3) & Data(4)
        estimatedEndTime = Now()
        If estimatedEndTime.Subtract(startTime).TotalSeconds > TimeoutSecs Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function MT1000_GetModulesCatalog() As String
        Dim response As String = ""
        ' Returns the module catalog that MT1000_GetModulePosition splits on commas.
        Query("INSTrument:MODule:CATalog?", response)
        Return response
    End Function
    Public Function MT1000_GetPortsCatalog() As String
        Dim response As String = ""
        ' Returns the port catalog that MT1000_VerifyAndSelectApp searches for module markers.
        Query("INST:PORT:CAT?", response)
        Return response
    End Function
    Public Function MT1000_GetSystemError() As String
        Dim response As String = ""
        ' Returns one entry from the error queue as raw text.
        Query("SYSTem:ERRor?", response)
        Return response
    End Function
    Public Sub MT1000_ConnectToApp(ByVal appNumber As Integer)
        ' Plain write with no wait; callers select the application afterwards.
        Write("INSTrument:CONNect " & appNumber)
    End Sub
    Public Sub MT1000_SystemWaitSecs(ByVal waitTime As Integer)
        ' Asks the instrument to wait the given number of seconds through WriteOPC. The host
        ' sleeps separately, as in MT1000_OtdrLoopBackSelfTest.
        WriteOPC("SYSTem:WAIT:DURation " & waitTime, 60)
    End Sub
    Public Sub MT1000_ClearEventRegisters()
        ' Clears status registers and waits 1.5 seconds.
        WriteOPC("*CLS", 60)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
    Public Sub MT1000_ConfigureBertE1TxLoopBack(ByVal port As Integer, ByVal isBalanced As Boolean)
        ' The two branches differ only in CONN BAL versus CONN UNB; the rest of the compound
        ' command is the same. A 3 second wait follows.
        If (isBalanced) Then
            WriteOPC("TMBP:TX" & port & " ON; TX" & port & ":PCMF OFF; CONN BAL; CODE HDB3; PATT PRBS11; PINV OFF; CSO INT; FOFF 0", 60)
        Else
            WriteOPC("TMBP:TX" & port & " ON; TX" & port & ":PCMF OFF; CONN UNB; CODE HDB3; PATT PRBS11; PINV OFF; CSO INT; FOFF 0", 60)
        End If
        Thread.Sleep(3000)
    End Sub
    Public Sub MT1000_ConfigureBertE1RxLoopBack(ByVal port As Integer, ByVal isBalanced As Boolean)
        ' Receive side of the E1 setup; the commands match the transmit side apart from the clock
        ' and offset settings.
        If (isBalanced) Then
            WriteOPC("TMBP:RX" & port & " ON; RX" & port & ":PCMF OFF; CONN BAL; CODE HDB3; PATT PRBS11; PINV OFF", 60)
        Else
            WriteOPC("TMBP:RX" & port & " ON; RX" & port & ":PCMF OFF; CONN UNB; CODE HDB3; PATT PRBS11; PINV OFF", 60)
        End If
        Thread.Sleep(3000)
    End Sub
    Public Function MT1000_GetBertE1AlarmCondition(ByVal port As Integer) As Integer
        ' Starts at -1 so that an unfilled value is distinct from a real status value; the same
        ' holds for the other status queries.
        Dim response As Integer = -1
        QueryInteger("TMBP:STAT:RX" & port & ":ALAR:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE1ErrorCondition(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("TMBP:STAT:RX" & port & ":ERR:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE1AlarmEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("TMBP:STAT:RX" & port & ":ALAR:EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE1ErrorEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("TMBP:STAT:RX" & port & ":ERR:EVEN?", response)
        Return response
    End Function
    Public Sub MT1000_ConfigureBertE3TxLoopBack(ByVal port As Integer)
        ' The port number is placed into the E3 transmit header, and the remaining settings follow
        ' in the same compound command.
        WriteOPC("E3:TX" & port & ":ENAB ON; PCMF OFF; PATT PRBS11; PINV OFF; CSO INT; FOFF 0", 60)
        Thread.Sleep(3000)
    End Sub
    Public Sub MT1000_ConfigureBertE3RxLoopBack(ByVal port As Integer)
        ' Receive-side counterpart with the same pattern and a 3 second wait.
        WriteOPC("E3:RX" & port & ":ENAB ON; PCMF OFF; PATT PRBS11; PINV OFF", 60)
        Thread.Sleep(3000)
    End Sub
    Public Function MT1000_GetBertE3AlarmCondition(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("E3:STAT:RX" & port & ":ALAR:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE3ErrorCondition(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("E3:STAT:RX" & port & ":ERR:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE3AlarmEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("E3:STAT:RX" & port & ":ALAR:EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertE3ErrorEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("E3:STAT:RX" & port & ":ERR:EVEN?", response)
        Return response
    End Function
    Public Sub MT1000_SetOtdrSourcePort(ByVal port As String)
        ' Sets the OTDR port and waits 1.5 seconds.
        WriteOPC("OTDR:SOUR:PORT " & port, 60)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
    Public Sub MT1000_SetOtdrSourceWaveLength(ByVal wavelenth As Integer)
        ' Sets the OTDR wavelength and waits 1.5 seconds.
        WriteOPC("OTDR:SOUR:WAV " & wavelenth, 60)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
    Public Function MT1000_GetOtdrSourcePort() As String
        Dim response As String = ""
        Query("OTDR:SOUR:PORT?", response)
        Return response
    End Function
    Public Function MT1000_GetOtdrSourceWaveLength() As Integer
        Dim response As Integer = -1
        QueryInteger("OTDR:SOUR:WAV?", response)
        Return response
    End Function
    Public Function MT1000_OtdrLoopBackSelfTest() As String
        ' Starts the self-test, asks the instrument to wait 20 seconds, then sleeps 25 seconds on
        ' the host before reading the summary.
        WriteOPC("OTDR:SELFtest:STARt", 60)
        MT1000_SystemWaitSecs(20)
        Thread.Sleep(25000)
        Dim response As String = ""
        Query("OTDR:SELFtest:SUMMary?", response)
        Return response
    End Function
    Public Sub MT1000_ConfigureBertSTM1TxLoopBack(ByVal port As Integer)
        ' Configures the STM-1 transmit side through WriteOPC, then waits 3 seconds.
        WriteOPC("SDH:TX" & port & ":ELEC NORM; SSTR BULK; PATT PRBS23; PINV OFF; TIM INT", 60)
        Thread.Sleep(3000)
    End Sub
    Public Sub MT1000_ConfigureBertSTM1RxLoopBack(ByVal port As Integer)
        ' Plain write instead of WriteOPC, followed by a longer 10 second wait.
        Write("SDH:RX" & port & ":INT ELEC; SSTR BULK; PATT PRBS23; PINV OFF; GAIN TERM")
        Thread.Sleep(10000)
    End Sub
    Public Function MT1000_GetBertSTM1AlarmCondition(ByVal port As Integer, ByVal alarm As Integer) As String
        Dim response As String = ""
        ' The port and alarm numbers are both placed into the header, and the reply is returned as
        ' raw text.
        Query("SDH:STAT:RX" & port & ":ALAR" & alarm & ":COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertSTM1ErrorCondition(ByVal port As Integer, ByVal errorPort As Integer) As String
        Dim response As String = ""
        Query("SDH:STAT:RX" & port & ":ERR" & errorPort & ":COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertSTM1AlarmEvent(ByVal port As Integer, ByVal alarm As Integer) As String
        Dim response As String = ""
        Query("SDH:STAT:RX" & port & ":ALAR" & alarm & ":EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertSTM1ErrorEvent(ByVal port As Integer, ByVal errorPort As Integer) As String
        Dim response As String = ""
        Query("SDH:STAT:RX" & port & ":ERR" & errorPort & ":EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertSTM1PdevPpm(ByVal port As Integer) As String
        Dim response As String = ""
        ' Returns the frequency deviation in PPM for the port as raw text.
        Query("SDH:STAT:RX" & port & ":PDEV? PPM", response)
        Return response
    End Function
    Public Sub MT1000_ConfigureBertEthernet1GTxLoopBack(ByVal port As Integer)
        ' Uses a plain write and a 5 second wait, unlike the 10G setup, which goes through
        ' WriteOPC.
        Write("ETH:PORT" & port & ":ITYP ELEC; MODE ANEG; ANEG (1GF)")
        Thread.Sleep(5000)
    End Sub
    Public Sub MT1000_ConfigureBertEthernet10GTxLoopBack(ByVal port As Integer)
        WriteOPC("ETH:PORT" & port & ":ITYP 10G; MODE FORC", 60)
        Thread.Sleep(5000)
    End Sub
    Public Sub MT1000_ConfigureEthernetPayLoadPattern(ByVal port As Integer)
        ' Sets the payload pattern on stream 1 of the port.
        WriteOPC("ETH:PORT" & port & ":STR1:PAYL PRBS11", 60)
        Thread.Sleep(3000)
    End Sub
    Public Sub MT1000_ConfigureBertEthernetRxLoopBack(ByVal port As Integer)
        WriteOPC("ETH:PORT" & port & ":TRAF:DMOD CONT; STR1:LL 100 PCT; LL:PROF CONS", 60)
        Thread.Sleep(3000)
    End Sub
    Public Sub MT1000_StartEthernetTrafficGen(ByVal port As Integer)
        ' Starts traffic generation; the alarm and error queries read the results afterwards.
        WriteOPC("ETH:PORT" & port & ":TRAF:GEN:STAR", 60)
        Thread.Sleep(3000)
    End Sub
    Public Function MT1000_GetBertEthernetAlarmCondition(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        ' Reads alarm group 1 for the port; starts at -1 like the other status queries.
        QueryInteger("ETH:STAT:PORT" & port & ":ALAR1:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertEthernetErrorCondition(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("ETH:STAT:PORT" & port & ":ERR1:COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertEthernetAlarmEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("ETH:STAT:PORT" & port & ":ALAR1:EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertEthernetErrorEvent(ByVal port As Integer) As Integer
        Dim response As Integer = -1
        QueryInteger("ETH:STAT:PORT" & port & ":ERR1:EVEN?", response)
        Return response
    End Function
    '----------------------------------------------------
    'Bert OTN (OTU2F) Loopback Settings
    '  PMOD commands
    Public Sub MT1000_ConfigureBertOtu2fLoopBack()
        ' Each OTU2F setup step applies the same setting to both ports 1 and 2, or to both
        ' transmit and receive sides, and then waits 3 seconds.
        WriteOPC("PMOD:PORT1:LOOP ON", 60)
        WriteOPC("PMOD:PORT2:LOOP ON", 60)
        Thread.Sleep(3000)
    End Sub

    Public Sub MT1000_ConfigureBertOtu2fInterface()
        WriteOPC("OTN:TX1 NORM", 60)
        WriteOPC("OTN:TX2 NORM", 60)

        WriteOPC("OTN:RX1:INT SFP", 60)
        WriteOPC("OTN:RX2:INT SFP", 60)
        Thread.Sleep(3000)
    End Sub

    Public Sub MT1000_SetupBertOtu2fMapping()
        ' Sets OTU2F mapping with a PRBS client signal on both transmitters, then on both
        ' receivers.
        WriteOPC("OTN:TX1:MAPP:OUTP OTU2F; CSIG PRBS", 60)
        WriteOPC("OTN:TX2:MAPP:OUTP OTU2F; CSIG PRBS", 60)

        WriteOPC("OTN:RX1:MAPP:INP OTU2F; CSIG PRBS", 60)
        WriteOPC("OTN:RX2:MAPP:INP OTU2F; CSIG PRBS", 60)
        Thread.Sleep(3000)
    End Sub

    Public Sub MT1000_SetupBertOtu2fPattern()
        ' Sets PRBS31 on both transmitters and both receivers.
        WriteOPC("OTN:TX1:PATT PRBS31", 60)
        WriteOPC("OTN:TX2:PATT PRBS31", 60)

        WriteOPC("OTN:RX1:PATT PRBS31", 60)
        WriteOPC("OTN:RX2:PATT PRBS31", 60)
        Thread.Sleep(3000)
    End Sub

    Public Sub MT1000_SetupBertOtu2fDetection()
        ' Enables trace identifier detection for SM, PM and TCM1 to TCM6 on each receiver.
        WriteOPC("OTN:RX1:MEAS:TTI:DET SM,SDAPI; DET PM,SDAPI; DET TCM1,SDAPI; DET TCM2,SDAPI; DET TCM3,SDAPI; DET TCM4,SDAPI; DET TCM5,SDAPI; DET TCM6,SDAPI", 60)
        WriteOPC("OTN:RX2:MEAS:TTI:DET SM,SDAPI; DET PM,SDAPI; DET TCM1,SDAPI; DET TCM2,SDAPI; DET TCM3,SDAPI; DET TCM4,SDAPI; DET TCM5,SDAPI; DET TCM6,SDAPI", 60)
        Thread.Sleep(3000)
    End Sub

    Public Function MT1000_GetBertOtu2fAlarmCondition(ByVal port As Integer, ByVal alarm As Integer) As String
        Dim response As String = ""
        ' The port and alarm numbers form the header, and the raw reply is returned.
        Query("OTN:STAT:RX" & port & ":ALAR" & alarm & ":COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertOtu2fErrorCondition(ByVal port As Integer, ByVal errorPort As Integer) As String
        Dim response As String = ""
        Query("OTN:STAT:RX" & port & ":ERR" & errorPort & ":COND?", response)
        Return response
    End Function
    Public Function MT1000_GetBertOtu2fAlarmEvent(ByVal port As Integer, ByVal alarm As Integer) As String
        Dim response As String = ""
        Query("OTN:STAT:RX" & port & ":ALAR" & alarm & ":EVEN?", response)
        Return response
    End Function
    Public Function MT1000_GetBertOtu2fErrorEvent(ByVal port As Integer, ByVal errorPort As Integer) As String
        Dim response As String = ""
        Query("OTN:STAT:RX" & port & ":ERR" & errorPort & ":EVEN?", response)
        Return response
    End Function
    ''' <summary>
    ''' Returns 0 for the base unit ID, -1 when the ID is absent, 1 when the catalog has no comma,
    ''' and otherwise the 1-based position of an exact field match. For "A,B,C", the ID "B" gives 2.
    ''' </summary>
    Public Function MT1000_GetModulePosition(ByVal moduleId As String) As Integer
        If (moduleId = "MT1000A") Then
            Return 0
        End If
        Dim modulesList As String = MT1000_GetModulesCatalog()
        If (InStr(modulesList, moduleId) = 0) Then
            Return -1
        End If
        If (InStr(modulesList, ",") = 0) Then
            Return 1
        End If
        'get module position based on no Of commas
        Dim modules As String() = Split(modulesList, ",")
        ' If the ID appears in the catalog text but no field equals it exactly, the loop ends
        ' without a Return and the function yields the default 0.
        For index As Integer = 0 To modules.Length - 1
            If (moduleId = modules(index)) Then
                Return index + 1
            End If
        Next
    End Function
    Public Sub MT1000_SystemReboot()
        ' Reboots through WriteOPC; the session may need reopening afterwards.
        WriteOPC("SYSTem:REBoot", 60)
    End Sub


    '-------------------------------------------------------------------------------------------------------------
    ' USB Sensor APIs
    Public Sub USBSPA_SetLOSide(ByVal parameterLO As LOSide)
        Dim str As String = String.Empty

        ' Maps each LO side to its text. A value outside the enum sends the command with empty
        ' text.
        Select Case parameterLO
            Case LOSide.LOW
                str = "LOW"
            Case LOSide.HIGH
                str = "HIGH"
            Case LOSide.BOTH
                str = "BOTH"
        End Select
        Write("DEB:LO " & str.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Sub SetImageRejectionMode(ByVal parameter As ImageRejectionMode)
        ' Sends the member name NLOW, NHIGh or NORMal, then waits 500 ms.
        Write(":SENSe:IMAGe:REJection " & parameter.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Sub SetRBWFilterShape(ByVal filterShapeType As RBWFilterShape)
        ' Sends FLAT or NUT, then waits 500 ms.
        Write(":SENSe:BANDwidth:SHAPe " & filterShapeType.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Sub USBSPA_SetIFCalibrationState(ByVal onOff As State)
        Dim stateText As String = String.Empty
        ' Only Off and On map to 0 and 1. Any other State value leaves the text empty; the next
        ' three setters behave the same way.
        Select Case onOff
            Case State.Off
                stateText = "0"
            Case State.On
                stateText = "1"
        End Select
        Write("DEB:USBS:CAL:IFGC:STAT " & stateText.ToString)
        Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Sub USBSPA_SetRFCalibrationState(ByVal onOff As State)
        Dim stateText As String = String.Empty
        Select Case onOff
            Case State.Off
                stateText = "0"
            Case State.On
                stateText = "1"
        End Select
        Write("DEB:USBS:CAL:RFC:STAT " & stateText.ToString)
        Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Sub USBSPA_SetTemperatureCompensationState(ByVal onOff As State)
        Dim stateText As String = String.Empty
        Select Case onOff
            Case State.Off
                stateText = "0"
            Case State.On
                stateText = "1"
        End Select
        Write("DEB:TEMP:COMP:STAT " & stateText.ToString)
        Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Sub USBSPA_SetExternalReferenceState(ByVal onOff As State)
        Dim stateText As String = String.Empty
        Select Case onOff
            Case State.Off
                stateText = "0"
            Case State.On
                stateText = "1"
        End Select
        Write("SENS:REF:EXT " & stateText.ToString)
        Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Function GetChannelPower() As Decimal
        Dim response As String = String.Empty
        ' CDec converts the raw reply with the current culture.
        Query("FETC:CHP:CHP?", response)
        Return CDec(response)
    End Function
    ''' <summary>
    ''' Same switch-then-verify pattern as SetACPModeState, applied to channel power mode, with a
    ''' 1.5 second wait.
    ''' </summary>
    Public Sub SetChannelPowerModeState(ByVal state As State)
        If state = state.On Then
            Write(":SENSe:CHPower:STATe 1")
        Else
            Write(":SENSe:CHPower:STATe 0")
        End If
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

        If state <> GetChannelPowerModeState() Then
            Throw New InstrumentException("Failed to set Channel Power Mode state to " & state.ToString)
        End If
    End Sub
    Public Overridable Function GetChannelPowerModeState() As State
        Dim response As String = String.Empty
        Query(":SENSe:CHPower:STATe?", response)
        ' Only an exact "1" maps to On.
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function
    Public Sub SetChannelBandwidth(ByVal spanInHz As Decimal)
        ' Sends the integration bandwidth in Hz with the default Decimal formatting.
        Write("CHP:BAND:INT " & spanInHz.ToString)
        Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Sub SetExternalTriggerDelayState(ByVal onOff As State)
        Dim stateText As String = String.Empty
        Select Case onOff
            Case State.Off
                stateText = "0"
            Case State.On
                stateText = "1"
        End Select
        Write("TRIGger:DELay:STATe  " & stateText.ToString)
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub
    Public Sub SetMinimumCaptureTime(ByVal timeIn_mSec As Double)
        ' The value is sent with an "MS" unit suffix, using default Double formatting.
        Write("CAPTure:TIMe " & timeIn_mSec.ToString & " MS")
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Sub USBSPA_SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum)
        Dim detectText As String = String.Empty
        ' Maps the enum to the three-letter forms. SetDetectionMethod sends the full member name
        ' instead.
        Select Case detectionMethod
            Case DetectionMethodEnum.NEGative
                detectText = "NEG"
            Case DetectionMethodEnum.POSitive
                detectText = "POS"
            Case DetectionMethodEnum.RMS
                detectText = "RMS"
        End Select
        Write("DET " & detectText.ToString)
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Sub USBSPA_SetLEDLightState(ByVal StateOfLED As LEDState)
        Dim strLEDState As String = String.Empty

        ' Blinking red sends RED and solid green sends GREEN, inside single quotes.
        Select Case StateOfLED
            Case LEDState.BLINKING_RED
                strLEDState = "RED"
            Case LEDState.SOLID_GREEN
                strLEDState = "GREEN"
        End Select
        Write(":DEBug:USBSensor:LED:STATe '" & strLEDState.ToString & "'")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Function GetDataPoints() As Integer
        Dim response As String = String.Empty
        Query(":DISPlay:POINtcount?", response)
        ' The reply is trimmed before CInt, so surrounding spaces are tolerated.
        Return CInt(Trim(response))
    End Function

    Public Sub WaitOperationComplete()
        Dim response As String = String.Empty
        ' Blocks until the *OPC? query returns, then discards the reply.
        Query("*OPC?", response)
    End Sub

    Public Sub USBSPA_ClearCalibrationData()
        ' Clears sensor calibration data and waits 5 seconds.
        Write("DEB:USBS:CAL:CLR")
        Thread.Sleep(5000)
    End Sub

    Public Sub USBSPA_LoadCalibrationData(ByVal fileName As String)
        ' The file name goes inside single quotes, then a 10 second wait follows.
        Write("DEB:USBS:CAL:FACT '" & fileName & "'")
        Thread.Sleep(10000)
    End Sub

    Public Sub USBSPA_SetFrequencyDAC(ByVal dacValue As Long)
        ' Sends the DAC as a Long and waits 1.5 seconds; USBSPA_GetFrequencyDAC reads it back.
        Write("DEB:USBS:REF:DAC " & dacValue)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
    Public Function USBSPA_GetFrequencyDAC() As Long
        Dim response As String = String.Empty
        Query("DEB:USBS:REF:DAC?", response)
        ' The reply is trimmed before CLng converts it.
        Return CLng(Trim(response))
    End Function
    Public Function GetCurrentDraw_mAmp() As Double
        Dim response As String = String.Empty
        Query("DEB:SYST:IBUS?", response)
        ' Bus current reply converted with CDbl.
        Return CDbl(response)
    End Function
    Public Function GetVoltageDraw_Volt() As Double
        Dim response As String = String.Empty
        Query("DEB:SYST:VBUS?", response)
        ' Bus voltage reply converted with CDbl.
        Return CDbl(response)
    End Function
    Public Function USBSPA_GetExternalSN() As String
        Dim response As String = String.Empty
        Query("DEB:USBS:EXTS?", response)
        Return Trim(response)
    End Function

    Public Function USBSPA_GetInternalSN() As String
        Dim response As String = String.Empty
        Query("DEB:USBS:INTS?", response)
        Return Trim(response)
    End Function
    Public Function USBSPA_GetModelNumber() As String
        Dim response As String = String.Empty
        Query("DEB:USBS:MOD?", response)
        Return Trim(response)
    End Function
    Public Function USBSPA_GetPackageVersion() As String
        Dim response As String = String.Empty
        Query("DEB:VERS?", response)
        Return Trim(response)
    End Function
    Public Overrides Sub SetDeltaMarkerState(ByVal markerNumber As Integer, ByVal markerState As State)
        If (markerState = State.On) Then
            ' Turns the marker into a delta marker, or turns it off for Off. Both go through
            ' WriteOPC.
            WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MODE DELTa", 60)
        Else
            WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MODE OFF", 60)
        End If
    End Sub

    Public Overridable Sub SetMarkerToNextPeak(ByVal markerNumber As Integer)
        ' Moves the marker to the next peak; the Left and Right variants search in one direction.
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MAXimum:NEXT", 60)
    End Sub
    Public Overridable Sub SetMarkerToNextPeakLeft(ByVal markerNumber As Integer)
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MAXimum:LEFT", 60)
    End Sub
    Public Overridable Sub SetMarkerToNextPeakRight(ByVal markerNumber As Integer)
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MAXimum:RIGHt", 60)
    End Sub

    Private Function ReplaceCommonEscapeSequences(ByVal s As String) As String
        Dim sCmdNew As String
        '
        ' If the user has specified special characters, such as \n or \r just use the string as is.
        ' Otherwise, add a line feed.
        ' This prevents +/- 9 KHz frequency error messages
        '
        If Right(s, 2) = "\r" Then
            ' User has specified \r as the terminator
            sCmdNew = s.Replace("\r", ControlChars.Cr) ' Replace string escape sequence \r with Carriage Return character
        ElseIf Right(s, 2) = "\n" Then
            ' User has specified \n as the terminator
            sCmdNew = s.Replace("\n", ControlChars.Lf).Replace("\r", ControlChars.Cr)
        Else
            ' Add Standard newline string to the end of the command to fill the FIFO buffer
            sCmdNew = s & ControlChars.Lf
        End If
        Return sCmdNew
    End Function


    Private Function StripCommonEscapeSequences(ByVal s As String) As String
        Dim sRespNew As String
        ' Removes the literal two-character text \n and \r, not actual carriage return or line
        ' feed characters; Trim in ReadSerial handles those.
        sRespNew = s.Replace("\n", String.Empty).Replace("\r", String.Empty)
        Return sRespNew
    End Function
    ' Writes to a serial device.
    ' The identification of the serial device is performed by a generic serial 
    ' server in the background. Therefore, no serial device operation can be executed
    ' until that identification is complete. This method waits for the antenna
    ' mux board identification to be successfully completed before it tries to send
    ' the command. The response time of the antenna mux board after being powered on
    ' is about 10 secs. Therefore, the subsequent write operations would be successful.
    Protected Overridable Sub WriteSerial(ByVal command As String)
        Try
            With Me
                ' See if an operation cancel has been requested
                .CancelRequest = False
                .Write(command)
                ' A fixed 250 ms follows every serial write, in addition to any delay the caller
                ' adds.
                System.Threading.Thread.Sleep(250)
            End With
        Catch ex As InstrumentException
            ' don't change exception
            Throw
        Catch ex As Exception
            ' unexpected exception
            Throw New InstrumentException("Failed to write command to serial instrument", command, ex)
        End Try
    End Sub

    ' Reads data from a serial device.
    ' The identification of the serial device is performed by a generic serial 
    ' server in the background. Therefore, no serial device operation can be executed
    ' until that identification is complete. This method waits for the antenna
    ' mux board identification to be successfully completed before it tries to read
    ' the response.
    ' Returns:
    '   Null terminated response string
    Protected Sub ReadSerial(ByRef responseString As String)
        Try
            Dim NumOfNullChar As Integer
            Dim data() As Byte
            Dim NumOfBytes As Integer = MUX_BOARD_RESPONSE_LENGTH

            ' See if an operation cancel has been requested
            CancelRequest = False
            'Always set the end of response only if Termination is Disables else if will stop reading after reading the termination char which is may disabled in end of response.
            TerminationCharacterEnabled = False
            ' Termination-character stopping is turned off and end suppression is turned on so the
            ' read always collects the full frame. These session settings stay changed after the
            ' method returns.
            Me.SuppressEndEnabled = True
            ReDim data(NumOfBytes - 1)
            Me.ReadByte(MUX_BOARD_RESPONSE_LENGTH, data)
            ' Any status other than a max-count read, such as a timeout with fewer bytes, becomes
            ' an InstrumentException naming the status.
            If (Me.LastStatus <> VisaStatusCode.SuccessMaxCountRead) Then
                Throw New InstrumentException("Last Status: " & LastStatus.ToString())
            End If

            ' Scans the first 63 bytes for the termination character. For "OK" plus a terminator
            ' at index 2, the loop exits at 3 and three bytes are decoded. With no terminator the
            ' loop leaves the count at 64, so the whole frame is decoded.
            For NumOfNullChar = 1 To MUX_BOARD_RESPONSE_LENGTH - 1
                If data(NumOfNullChar - 1) = TerminationCharacter Then
                    Exit For
                End If
            Next

            responseString = System.Text.Encoding.ASCII.GetString(data, 0, NumOfNullChar)
            If Not (String.IsNullOrEmpty(responseString)) Then
                ' Trim removes the terminator when it is whitespace, such as a line feed, and
                ' removes trailing padding spaces.
                responseString = responseString.Trim()
                responseString = StripCommonEscapeSequences(responseString)
            End If
        Catch ex As InstrumentException
            ' don't change exception
            Throw
        Catch ex As Exception
            ' unexpected exception
            Throw New InstrumentException("Failed to read from serial instrument", Command(), ex)
        End Try
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''' WDM '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function DecodeJsonString(ByVal jsonData As String) As Dictionary(Of String, Object)
        Dim newData As New Dictionary(Of String, Object)
        Try
            Dim jssro As New JavaScriptSerializer
            ' DeserializeObject returns Object, which is converted to the dictionary type here. A
            ' JSON array or scalar fails that conversion inside the Try and is wrapped.
            newData = jssro.DeserializeObject(jsonData)
        Catch ex As Exception
            Throw New InstrumentException("Failed to decode JSON string to dictionary :: " & ex.ToString)
        End Try
        Return newData
    End Function

    Public Overridable Sub SetSpanToRBWRatio(ByVal spanToRBWRatio As Integer) Implements IRendalorHandheldSpectrumAnalyzer.SetSpanToRBWRatio
        ' Writes the ratio and hands the same command and value to ValidateQueryResponse.
        Write(":SENSe:BANDwidth:RESolution:RATio " & spanToRBWRatio.ToString)
        ValidateQueryResponse(":SENSe:BANDwidth:RESolution:RATio", spanToRBWRatio, "SetSpanToRBWRatio")
    End Sub

    ''' <summary>
    ''' OM commands added here for backwards compatibility
    ''' </summary>
    ''' <remarks></remarks>
    ''' 

    Public Overrides Sub TriggerSweepAndWaitForSweepToComplete()
        ' Triggers one sweep, which includes its 500 ms wait, then polls every 20 ms. After the
        ' 1001st unfinished poll it throws, which is roughly 20 seconds of sleeps plus query time.
        TriggerSweep()
        Dim loopCounter As Integer = 0
        While IsSweepComplete() = False
            Thread.Sleep(20)
            loopCounter = loopCounter + 1
            If loopCounter > 1000 Then
                Throw New InstrumentException("SPA Sweep time out error...")
            End If
        End While
    End Sub

    ''' <summary>
    ''' Delegates to the parameterless overload, so sweep completion is judged by the same status
    ''' poll.
    ''' </summary>
    Public Overrides Sub TriggerSweepAndWaitForSweepToComplete(ByVal averageCount As Integer)
        TriggerSweepAndWaitForSweepToComplete()
    End Sub

    ''' <summary>
    ''' Same retry structure as VerifyAndSelectMode, but each selection goes through SelectMode_OM,
    ''' which also fills sRetMsg.
    ''' </summary>
    Public Sub VerifyAndSelectMode_OM(ByVal appNumber As ApplicationNumber, ByRef sRetMsg As String, Optional ByVal loopCounter As Integer = 10, Optional ByVal waitTimeInSec As Integer = 60)
        Dim curAppNumber As Integer = -1
        While curAppNumber <> appNumber
            Dim result As MsgBoxResult = MsgBoxResult.Retry
            While (result = MsgBoxResult.Retry)
                Try
                    curAppNumber = GetCurrentApplicationNumber()
                    result = MsgBoxResult.Ok
                Catch ex As Exception
                    result = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If (result = MsgBoxResult.Cancel) Then
                        Throw ex
                    End If
                End Try
                If (result = MsgBoxResult.Retry) Then
                    If IsSessionOpen Then
                        CloseSession()
                    End If
                    OpenSession(60000, False, True, True)
                End If
            End While
            If (curAppNumber <> appNumber) Then
                result = MsgBoxResult.Retry
                While (result = MsgBoxResult.Retry)
                    Try
                        SelectMode_OM(appNumber, sRetMsg, loopCounter, waitTimeInSec)
                        result = MsgBoxResult.Ok
                    Catch ex As Exception
                        result = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If (result = MsgBoxResult.Cancel) Then
                            Throw ex
                        End If
                    End Try
                    If (result = MsgBoxResult.Retry) Then
                        If IsSessionOpen Then
                            CloseSession()
                        End If
                        OpenSession(60000, False, True, True)
                    End If
                End While
            End If
        End While
        System.Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub SelectMode_OM(ByVal appNumber As ApplicationNumber, ByRef sRetMsg As String, Optional ByVal loopCounter As Integer = 10, Optional ByVal waitTimeInSec As Integer = 10)
        Dim curAppName As String = GetCurrentApplicationName()
        SetCurrentApplicationName(curAppName, State.Off)
        ' Polls once a second until the name reads "NONE" or loopCounter reaches 0. And evaluates
        ' both sides, so the name is still queried on the last check.
        While GetCurrentApplicationName() <> "NONE" And loopCounter > 0
            System.Threading.Thread.Sleep(1000)
            loopCounter = loopCounter - 1
        End While

        curAppName = GetCurrentApplicationName()

        ' Records the application name seen after the off request and the poll budget left. An
        ' immediate "NONE" with the default budget leaves the counter at 10.
        sRetMsg = "Check App Name after app state off : " & curAppName & "Loop Counter number : " & loopCounter.ToString

        'do not verify the return response for select application, as there could be no response in the above command for older model numbers
        Dim Command As String = "INSTrument:NSELect"
        If String.IsNullOrEmpty(Me.ModelNumber) Then
            Dim idnString As String = String.Empty
            IdentityQuery(idnString)
        End If
        Write(Command & " " & CInt(appNumber))
        ' From here on the steps match SelectMode: the model identity if it is missing, the
        ' numeric select, a wait, validation, then 5 more seconds.
        Threading.Thread.Sleep(waitTimeInSec * 1000)
        ValidateQueryResponse(Command, CInt(appNumber), "Switch Mode to " & appNumber.ToString)
        Threading.Thread.Sleep(5000)
    End Sub

#End Region

#Region " Enums "

    ''' <summary>
    ''' SetTraceAveragingType sends these member names as command text. The upper-case part of each
    ''' name is the short command form.
    ''' </summary>
    Public Enum TraceAvgTypeEnum 'Note:  No Root Mean Square for MS272x,373x(Linear)
        NORMal = 0
        MINimum 'Pos Peak Hold
        MAXimum 'Neg Peak Hold
        AVERage
        RMAXimum
        RMINimum
        RAVerage
    End Enum

    ''' <summary>
    ''' Member names are sent as text by SetVBWType.
    ''' </summary>
    Public Enum VBWType
        LINear
        LOGarithmic
    End Enum

    ''' <summary>
    ''' WCDMA_GetACPReading fills these fields in reply order: main channel power first, then the
    ''' four absolute values, then the four relative values.
    ''' </summary>
    Public Structure WCDMA_ACPData
        Public main_channel_power As Single
        Public absolute_lower_adjacent_channel_power As Single
        Public absolute_upper_adjacent_channel_power As Single
        Public absolute_lower_alternate_channel_power As Single
        Public absolute_upper_alternate_channel_power As Single
        Public relative_lower_adjacent_channel_power As Single
        Public relative_upper_adjacent_channel_power As Single
        Public relative_lower_alternate_channel_power As Single
        Public relative_upper_alternate_channel_power As Single
    End Structure

    ''' <summary>
    ''' SetOccupiedBandwidthMethod maps Percent to its own text and any other member to XDB.
    ''' </summary>
    Public Enum OccupiedBandwidthMethodEnum
        Percent
        dBc
    End Enum

    ''' <summary>
    ''' SetDetectionMethod sends the member name, while USBSPA_SetDetectionMethod maps it to NEG,
    ''' POS or RMS.
    ''' </summary>
    Public Enum DetectionMethodEnum
        POSitive
        RMS
        NEGative
    End Enum

    ''' <summary>
    ''' Names are sent as text by SetImageRejectionMode.
    ''' </summary>
    Public Enum ImageRejectionMode
        NLOW
        NHIGh
        NORMal
    End Enum

    ''' <summary>
    ''' Names are sent as text by SetRBWFilterShape.
    ''' </summary>
    Public Enum RBWFilterShape
        FLAT
        NUT
    End Enum

    ''' <summary>
    ''' Mapped to LOW, HIGH or BOTH by USBSPA_SetLOSide.
    ''' </summary>
    Public Enum LOSide
        LOW
        HIGH
        BOTH
    End Enum

    ''' <summary>
    ''' USBSPA_SetLEDLightState turns these into the colour words RED and GREEN.
    ''' </summary>
    Public Enum LEDState
        BLINKING_RED
        SOLID_GREEN
    End Enum

    ''' <summary>
    ''' Names are sent as text by SetFFTSweepMode.
    ''' </summary>
    Public Enum FFTSweepModeEnum
        FFT
        NoFFT
    End Enum

    ''' <summary>
    ''' Each name matches the text that StoreOverPowerDAC sends and then searches for in the
    ''' readback.
    ''' </summary>
    Public Enum DACPath
        dacLowAttenNoPreamp
        dacLowAttenWPreamp
        dacHighAttenNoPreamp
        dacHighAttenWPreamp
    End Enum


    ''' <summary>
    ''' Values are in Hz and are sent and parsed as those numbers.
    ''' </summary>
    Public Enum CPRI_Bandwidth
        BW_5MHz = 5000000
        BW_10MHz = 10000000
        BW_15MHz = 15000000
        BW_20MHz = 20000000
    End Enum

    ''' <summary>
    ''' Each value is the link rate times 1000, so it fits an integer. CPRI_SetLinkRate divides by
    ''' 1000 and CPRI_GetLinkRate multiplies back.
    ''' </summary>
    Public Enum CPRI_LinkRate
        RATE_614_4 = 614400
        RATE_1228_8 = 1228800
        RATE_2457_6 = 2457600
        RATE_3072_0 = 3072000
        RATE_4915_2 = 4915200
        RATE_6144_0 = 6144000
        RATE_9830_4 = 9830400
        RATE_10137_6 = 10137600
    End Enum

    ''' <summary>
    ''' The ordinals 0, 1 and 2 match the reply digits, and 0 is also what GetLockModelState returns
    ''' for an unknown reply.
    ''' </summary>
    Public Enum SystemLockLevel
        Normal_Locked
        Unlocked_Service
        Unlocked_Debug
    End Enum

    ''' <summary>
    ''' GetTCXOValue sends these integer values as the parameter selector.
    ''' </summary>
    Public Enum TCXOParameter
        FACTORY_TCXO = 1
        FACTORY_TEMPERATURE = 2
        FACTORY_TUNING_SENSITIVITY = 3
        FIELD_TCXO = 4
        FIELD_TEMPERATURE = 5
        FIELD_TUNING_SENSITIVITY = 6
        FIELD_FIX_TIME = 7
        FIX_DECAY_TIME = 8
        REF_SOURCE_DISPLAY = 9
    End Enum

    ''' <summary>
    ''' These numbers are written by SelectMode and compared with GetCurrentApplicationNumber's
    ''' reply.
    ''' </summary>
    Public Enum ApplicationNumber 'Caution Mapping is Model Specific for these MG basemodels
        BASE = 0
        SPA = 1
        VNA = 2
        HPPM = 3
        CAA = 4
        LTE = 29
        TDLTE = 39
        CPRI = 49
        OBSAI = 52
    End Enum

    ''' <summary>
    ''' Chooses the branch in MT1000_VerifyAndSelectApp. The member values themselves are never sent
    ''' to the instrument.
    ''' </summary>
    Public Enum MT1000_App
        CPRI_RF
        BERT_SDHPDH
        BERT_OTN
        BERT_SDHPDH_2PORT
        OTDR
        BERT_ETHERNET_2PORT
        BERT_OTN_2PORT
    End Enum

#End Region

End Class
