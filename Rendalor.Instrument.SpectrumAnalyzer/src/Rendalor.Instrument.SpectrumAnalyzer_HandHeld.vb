' Drives a handheld spectrum analyzer over two channels. The CPRI methods that take a TcpClient
' send telnet-style commands through CPRI_TelnetSendCommand and confirm each one by reading up to
' the "->" prompt with CPRI_TelnetReadPrompt. All other methods use the inherited Write, Query,
' QueryInteger, WriteOPC and Read calls. Setters usually write a command, wait a fixed number of
' milliseconds, and in the OBSAI group read the setting back through ValidateQueryResponse;
' getters turn the reply into an enum, integer or string and raise InstrumentException when the
' reply matches no known value. Some calls depend on earlier ones, such as starting RRH IP table
' collection before reading the table, or fetching the pattern list before a pattern is chosen by
' name.
#Region " Imports "

Imports System.Net.Sockets

#End Region 'Imports

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region " Class declarations/definitions "

#Region " Public Enumerations "
    ''' <summary>
    ''' Application codes are not contiguous (13, 20 and 28 are skipped, among others), so a code
    ''' cannot be derived from a member's position; T1 and T3 share the code 4, so either name sends
    ''' the same number.
    ''' </summary>
    Public Enum ApplicationNumber
        BASE = 0
        SPA = 1
        VNA = 2
        ISDB_T = 3
        T1 = 4
        T3 = 4
        WCDMA = 5
        POWER_METER = 6
        CDMA = 7
        GSM_ANALYZER = 8
        EVDO = 9
        USB_PM = 10
        E1 = 11
        DVB_TH = 12
        IA = 14
        CH_SCAN = 15
        ISDBT_SFN = 16
        SCOPE = 17
        WIMAX = 18
        WIMAX_MOBILE = 19
        DVBTH_SFN = 21
        CWSG = 22
        TDSCDMA = 23
        VNA_DIET = 24
        VSG = 25
        MWVNA = 26
        TRANSMIT_MODE = 27
        LTE = 29
        P25 = 37
        NXDN = 38
        TDLTE = 39
        OTDR = 40
        DMR = 41
        PTC = 42
        NBFM = 43
        P25_2 = 44
        TETRA = 45
        PIMDTP = 46
        CPRI = 49
        DPMR = 50
        OBSAI = 52
        NBIOT = 53
        PTCACSES = 54
        POWER_MONITOR = 101
        VECTOR_VOLT_METER = 102
    End Enum

    ''' <summary>
    ''' Implicit values: CLOSE = 0 and OPEN = 1.
    ''' </summary>
    Public Enum ALCState
        CLOSE
        OPEN
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 to 3 in declaration order, with ADC_V_NORMAL as 0.
    ''' </summary>
    Public Enum ADCStatus
        ADC_V_NORMAL
        ADV_V_LOW
        ADV_V_HIGH
        ADV_V_UNKNOWN
    End Enum

#End Region ' Public Enumerations

#End Region ' Class declarations/definitions

#Region " Constructor/Destructor / Instance Management "
#End Region ' Constructor/Destructor / Instance Management

#Region " Public Properties "
#End Region ' Public Properties

#Region " Public Methods "
#Region " Demod "
#Region " CPRI "
#Region " Base "
    ''' <summary>'''
    ''' BBU EMULATION SET UP
    ''' </summary>
    Public Sub CPRI_SetupCpri20MHzPlayback(ByRef client As TcpClient)

        ' Handle Response
        Dim response As String = ""

        ' Each of the twenty register writes follows the same steps: send, sleep
        ' SHORT_EMPIRICAL_DELAY, then require both the "->" prompt (5 passed as the timeout
        ' argument) and the text "value = 0 = 0x0" in the reply. The first failure throws, so
        ' later writes are never sent and the FPGA keeps whatever the earlier writes already set.
        ' Because Or is used rather than OrElse, InStr still runs after a failed read, but the
        ' exception is raised either way.
        CPRI_TelnetSendCommand(client, "fpga_write(0x4080, 0x0800)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        ' InStr returns 0 when the expected text is missing and its 1-based position otherwise, so
        ' any nonzero result counts as success; the same response variable is passed to every
        ' step.
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4082, 0x0100)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4084, 0x0040)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x500E, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4004, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5030, 0x0007)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5032, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5034, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4008, 0x8000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x400A, 0x8000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        ' From here the first ten writes are repeated at addresses 0x100 higher (0x4080 becomes
        ' 0x4180, 0x500E becomes 0x510E). The values differ at 0x4180 (0x1008 instead of 0x0800),
        ' and at 0x510E and 0x4104 (0x0001 instead of 0x0000).
        CPRI_TelnetSendCommand(client, "fpga_write(0x4180, 0x1008)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4182, 0x0100)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4184, 0x0040)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x510E, 0x0001)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4104, 0x0001)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5130, 0x0007)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5132, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x5134, 0x0000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4108, 0x8000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x410A, 0x8000)")
        System.Threading.Thread.Sleep(SHORT_EMPIRICAL_DELAY)
        If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
            'some error occured
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If
    End Sub

    ''' <summary>
    ''' The expected reply depends on the direction: "value = 55" after setHostControl(1) and "value
    ''' = 56" after setHostControl(0). Any state other than State.ON takes the Off branch, and
    ''' LONG_EMPIRICAL_DELAY is waited before the prompt is read.
    ''' </summary>
    Public Sub CPRI_SetHostControlState(ByRef client As TcpClient, ByVal state As State)
        Dim response As String = ""

        If state = State.ON Then
            CPRI_TelnetSendCommand(client, "setHostControl(1)")
            System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
            If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 55") = 0)) Then
                'some error occured
                Throw New InstrumentException("Failed to Set Host Control State. Command timeout or Error.")
            End If
        Else
            CPRI_TelnetSendCommand(client, "setHostControl(0)")
            System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
            If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 56") = 0)) Then
                'some error occured
                Throw New InstrumentException("Failed to Set Host Control State. Command timeout or Error.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each array element is sent verbatim as one telnet command, followed by a fixed 70 ms wait
    ''' and the same prompt and "value = 0 = 0x0" check used by the 20 MHz setup. An empty array
    ''' sends nothing, and a Nothing array fails on Length. The first rejected command throws and
    ''' leaves the remaining commands unsent.
    ''' </summary>
    Public Sub CPRI_SetBbuEmuMode(ByRef client As TcpClient, ByVal bbuEmuData() As String)
        Dim ix As Integer
        Dim response As String = ""

        For ix = 0 To bbuEmuData.Length - 1
            CPRI_TelnetSendCommand(client, bbuEmuData(ix))
            System.Threading.Thread.Sleep(70)
            If ((CPRI_TelnetReadPrompt(client, "->", 5, response) = False) Or (InStr(response, "value = 0 = 0x0") = 0)) Then
                'some error occured
                Throw New InstrumentException("Failed to set DUT BBU Emulation mode. Command timeout or Error.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The command is written with no readback, and the call then blocks for a fixed 7000 ms;
    ''' CPRI_GetBbuEmuState can confirm the result.
    ''' </summary>
    Public Sub CPRI_SetBbuEmuState(ByVal state As State)
        Write("CONFigure:BBUEmulation " + state.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(7000)
    End Sub

    ''' <summary>
    ''' The reply is trimmed and upper-cased, then accepted in numeric or word form, so "1", "on"
    ''' and " ON " all give State.ON. Any other reply throws, with the raw text kept in the inner
    ''' ArgumentException.
    ''' </summary>
    Public Function CPRI_GetBbuEmuState() As State
        Dim readValue As String = String.Empty

        Query("CONFigure:BBUEmulation?", readValue)

        Select Case readValue.Trim().ToUpper()
            Case "0", "OFF"
                Return State.OFF
            Case "1", "ON"
                Return State.ON
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " + readValue, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Writes the collection command and waits EMPIRICAL_DELAY; CPRI_GetIpTable only issues the
    ''' query, so collection is started here first.
    ''' </summary>
    Public Sub CPRI_InitiateIpTableCollection()
        Write("INITiate:RRH:IPTable")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Returns the reply exactly as Query produced it, untrimmed and unparsed, so any format
    ''' handling is left to the caller.
    ''' </summary>
    Public Function CPRI_GetIpTable() As String
        Dim readValue As String = String.Empty

        Query("CONFigure:RRH:IPTable?", readValue)

        Return readValue
    End Function

    ''' <summary>
    ''' The integer is appended as plain text, so ipIndex 2 sends "INITiate:RRH 2". Nothing checks
    ''' it against the IP table, and the call then blocks for 5000 ms.
    ''' </summary>
    Public Sub CPRI_InitializeRRH(ByVal ipIndex As Integer)
        Write("INITiate:RRH " & ipIndex.ToString)
        System.Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Like CPRI_GetIpTable, returns the raw untrimmed reply for the caller to parse.
    ''' </summary>
    Public Function CPRI_GetRRHParameters() As String
        Dim readValue As String = String.Empty

        Query("SENSe:RRH:PARams?", readValue)

        Return readValue
    End Function

    ''' <summary>
    ''' Chr(34) wraps the file name in double quotes so a name with spaces stays one parameter; "cfg
    ''' 1.txt" is sent as CONFigure:RRH:CCONfig:FILE "cfg 1.txt". A fixed 5000 ms wait takes the
    ''' place of any readback.
    ''' </summary>
    Public Sub CPRI_SetRRHConfigurationFile(ByVal configFile As String)
        Write("CONFigure:RRH:CCONfig:FILE " & Chr(34) & configFile & Chr(34))
        System.Threading.Thread.Sleep(5000)
    End Sub


    ''' <summary>
    ''' Uses the same quoting as CPRI_SetRRHConfigurationFile, but blocks for 45000 ms, the longest
    ''' wait in the class.
    ''' </summary>
    Public Sub CPRI_SetWaveformPlaybackFile(ByVal waveformFile As String)
        Write("CONFigure:RRH:LTEWaveform:FILE " & Chr(34) & waveformFile & Chr(34))
        'In case of file mode, sometime FPGA take more time to download.
        System.Threading.Thread.Sleep(45000)
    End Sub

    ''' <summary>
    ''' Like CPRI_SetBbuEmuState, there is no readback; pair it with CPRI_GetWaveformPlaybackState
    ''' to confirm.
    ''' </summary>
    Public Sub CPRI_SetWaveformPlaybackState(ByVal state As State)
        Write("CONFigure:RRH:LTEWaveform:PLAY " + state.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Follows the same parsing rules as CPRI_GetBbuEmuState: "0"/"OFF" or "1"/"ON" after trimming
    ''' and upper-casing, and any other reply throws.
    ''' </summary>
    Public Function CPRI_GetWaveformPlaybackState() As State
        Dim readValue As String = String.Empty

        Query("CONFigure:RRH:LTEWaveform:PLAY?", readValue)

        Select Case readValue.Trim().ToUpper()
            Case "0", "OFF"
                Return State.OFF
            Case "1", "ON"
                Return State.ON
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " + readValue, "State"))
        End Select
    End Function
#End Region ' Base

#End Region ' CPRI

#Region " OBSAI "
    ''' <summary>
    ''' The mode is sent as its numeric value, not its name. After a 5000 ms wait, the same header
    ''' and number are passed to ValidateQueryResponse.
    ''' </summary>
    Public Overridable Sub OBSAI_SetMeasurementMode(ByVal mode As OBSAI_MeasurementMode)
        Write(":CONFigure:OBSai:VIEW " & CInt(mode))
        System.Threading.Thread.Sleep(5000)

        ValidateQueryResponse(":CONFigure:OBSai:VIEW", CInt(mode), "OBSAI Set Measurement Mode")
    End Sub

    Public Overridable Function OBSAI_GetMeasurementMode() As OBSAI_MeasurementMode
        Dim readValue As String = String.Empty

        Query(":CONFigure:OBSai:VIEW?", readValue)

        ' CInt raises InvalidCastException on a non-numeric reply before IsDefined runs, while a
        ' numeric reply that names no member throws InstrumentException. For a reply of "2", CInt
        ' gives 2, and if 2 is defined, Enum.Parse turns the string "2" into that member.
        If [Enum].IsDefined(GetType(OBSAI_MeasurementMode), CInt(readValue)) Then
            Return DirectCast([Enum].Parse(GetType(OBSAI_MeasurementMode), readValue), OBSAI_MeasurementMode)
        Else
            Throw New InstrumentException("Invalid query response: " + readValue, ":CONFigure:OBSai:VIEW?")
        End If
    End Function

    ''' <summary>
    ''' Unlike the measurement mode, the display mode is sent and validated by its enum name through
    ''' ToString.
    ''' </summary>
    Public Overridable Sub OBSAI_SetDisplayMode(ByVal mode As OBSAI_DisplayMode)
        Write(":CONFigure:OBSai:DISPlay:MODE " + mode.ToString)
        System.Threading.Thread.Sleep(1500)

        ValidateQueryResponse(":CONFigure:OBSai:DISPlay:MODE", mode.ToString, "OBSAI Set Display Mode")
    End Sub

    Public Overridable Function OBSAI_GetDisplayMode() As OBSAI_DisplayMode

        Dim readValue As String = String.Empty

        Query(":CONFigure:OBSai:DISPlay:MODE?", readValue)

        ' There is no IsDefined guard here. Enum.Parse is case-sensitive by default and throws
        ' ArgumentException for an unknown name, but a numeric reply parses even when no member
        ' has that value.
        Return [Enum].Parse(GetType(OBSAI_DisplayMode), readValue)


    End Function

    ''' <summary>
    ''' No settling delay is used before ValidateQueryResponse, unlike the mode setters.
    ''' </summary>
    Public Overridable Sub OBSAI_SetActiveDisplay(ByVal displayNumber As Integer)
        Write(":CONFigure:OBSai:ACTive:DISPlay " + displayNumber.ToString)

        ValidateQueryResponse(":CONFigure:OBSai:ACTive:DISPlay", displayNumber, "OBSAI Set Active Display")
    End Sub

    Public Overridable Function OBSAI_GetActiveDisplay() As Integer
        Dim activeDisplay As Integer = 0

        ' activeDisplay starts at 0 and is passed to QueryInteger, which supplies the value
        ' returned.
        QueryInteger(":CONFigure:OBSai:ACTive:DISPlay?", activeDisplay)

        Return activeDisplay
    End Function

    ''' <summary>
    ''' The carrier number is part of the command header, so carrier 2 with display 1 sends
    ''' ":CONFigure:OBSai:CARRier2:TRACe:DISPlay 1". The same header without "?" goes to
    ''' ValidateQueryResponse.
    ''' </summary>
    Public Overridable Sub OBSAI_SetCarrierToDisplay(ByVal carrier As Integer, ByVal displayNumber As Integer)
        Dim prefix As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:DISPlay"

        Write(prefix + " " + displayNumber.ToString)

        ValidateQueryResponse(prefix, displayNumber, "OBSAI Carrier to Display")
    End Sub

    ''' <summary>
    ''' Builds the same header as OBSAI_SetCarrierToDisplay with "?" appended, so the same carrier
    ''' number must be used to set and to get.
    ''' </summary>
    Public Overridable Function OBSAI_GetCarrierToDisplay(ByVal carrier As Integer) As Integer
        Dim activeDisplay As Integer = 0
        Dim queryCommand As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:DISPlay?"

        QueryInteger(queryCommand, activeDisplay)

        Return activeDisplay
    End Function

    ''' <summary>
    ''' Uses the same header scheme as the display setter; carrier 3 with address 5 sends
    ''' ":CONFigure:OBSai:CARRier3:TRACe:RPADdress 5".
    ''' </summary>
    Public Overridable Sub OBSAI_SetCarrierRPAddress(ByVal carrier As Integer, ByVal address As Integer)
        Dim prefix As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:RPADdress"

        Write(prefix + " " + address.ToString)

        ValidateQueryResponse(prefix, address, "OBSAI Set RP Address")
    End Sub

    ''' <summary>
    ''' Reads back the address set by OBSAI_SetCarrierRPAddress for the same carrier, through
    ''' QueryInteger.
    ''' </summary>
    Public Overridable Function OBSAI_GetCarrierRPAddress(ByVal carrier As Integer) As Integer
        Dim rpAddress As Integer = 0
        Dim queryCommand As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:RPADdress?"

        QueryInteger(queryCommand, rpAddress)

        Return rpAddress
    End Function

    ''' <summary>
    ''' The SFP number is sent, and the call blocks for 5000 ms with no readback and no error check.
    ''' </summary>
    Public Overridable Sub OBSAI_StartAutomaticConfiguration(ByVal sfpNumber As Integer)
        Write(":CONFigure:OBSai:STARtobsai:SFP " + sfpNumber.ToString)
        System.Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Here the SFP port sits in the header and the rate is sent as its number, so port 1 gives
    ''' ":CONFigure:OBSai:SFP:PORT1:LINK:RATE" followed by the rate value.
    ''' </summary>
    Public Overridable Sub OBSAI_SetLinkRate(ByVal sfpPort As Integer, ByVal linkRate As OBSAI_LinkRate)
        Dim prefix As String = ":CONFigure:OBSai:SFP:PORT" & sfpPort.ToString & ":LINK:RATE"

        Write(prefix + " " & CInt(linkRate))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        ValidateQueryResponse(prefix, CInt(linkRate), "OBSAI Set Link Rate")
    End Sub

    ''' <summary>
    ''' Validated the same way as OBSAI_GetMeasurementMode, but the InstrumentException carries the
    ''' port-specific query text.
    ''' </summary>
    Public Overridable Function OBSAI_GetLinkRate(ByVal sfpPort As Integer) As OBSAI_LinkRate
        Dim readValue As String = String.Empty
        Dim queryCommand As String = ":CONFigure:OBSai:SFP:PORT" & sfpPort.ToString & ":LINK:RATE?"

        Query(queryCommand, readValue)

        If [Enum].IsDefined(GetType(OBSAI_LinkRate), CInt(readValue)) Then
            Return DirectCast([Enum].Parse(GetType(OBSAI_LinkRate), readValue), OBSAI_LinkRate)
        Else
            Throw New InstrumentException("Invalid query response: " & readValue, queryCommand)
        End If

    End Function

    ''' <summary>
    ''' Uses the CPRI_Bandwidth enum for an OBSAI display, keyed by the display number in the
    ''' header; display 2 gives ":CONFigure:OBSai:DISPlay2:BWIDth" followed by the numeric
    ''' bandwidth.
    ''' </summary>
    Public Overridable Sub OBSAI_SetBandwidth(ByVal display As Integer, ByVal bandWidth As CPRI_Bandwidth)
        Dim prefix As String = ":CONFigure:OBSai:DISPlay" & display.ToString & ":BWIDth"

        Write(prefix + " " & CInt(bandWidth))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        ValidateQueryResponse(prefix, CInt(bandWidth), "OBSAI Set Bandwidth")
    End Sub

    ''' <summary>
    ''' Parsed and checked the same way as the link rate, with CInt, IsDefined and then Enum.Parse.
    ''' </summary>
    Public Overridable Function OBSAI_GetBandwidth(ByVal display As Integer) As CPRI_Bandwidth
        Dim readValue As String = String.Empty
        Dim queryCommand As String = ":CONFigure:OBSai:DISPlay" & display.ToString & ":BWIDth?"

        Query(queryCommand, readValue)

        If [Enum].IsDefined(GetType(CPRI_Bandwidth), CInt(readValue)) Then
            Return DirectCast([Enum].Parse(GetType(CPRI_Bandwidth), readValue), CPRI_Bandwidth)
        Else
            Throw New InstrumentException("Invalid query response: " & readValue, queryCommand)
        End If

    End Function

    ''' <summary>
    ''' The trace number is written and validated immediately, with no delay.
    ''' </summary>
    Public Overridable Sub OBSAI_SetMarkerToTrace(ByVal trace As Integer)
        Write(":CONFigure:OBSai:MARKer:TRACe " + trace.ToString)

        ValidateQueryResponse(":CONFigure:OBSai:MARKer:TRACe", trace, "OBSAI Marker to Trace")
    End Sub

    Public Overridable Function OBSAI_GetMarkerToTrace() As Integer
        Dim marker As Integer = 0

        QueryInteger(":CONFigure:OBSai:MARKer:TRACe?", marker)

        Return marker
    End Function

    ''' <summary>
    ''' The carrier goes in the header and the port is the value, so carrier 1 with port 2 sends
    ''' ":CONFigure:OBSai:CARRier1:TRACe:SFP:PORT 2".
    ''' </summary>
    Public Overridable Sub OBSAI_SetCarrierSfpPort(ByVal carrier As Integer, ByVal port As Integer)
        Dim prefix As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:SFP:PORT"

        Write(prefix + " " + port.ToString)

        ValidateQueryResponse(prefix, port, "OBSAI Set Carrier SFP Port")
    End Sub

    ''' <summary>
    ''' Queries the same header as OBSAI_SetCarrierSfpPort with "?" appended.
    ''' </summary>
    Public Overridable Function OBSAI_GetCarrierSfpPort(ByVal carrier As Integer) As Integer
        Dim port As Integer = 0
        Dim queryCommand As String = ":CONFigure:OBSai:CARRier" & carrier.ToString & ":TRACe:SFP:PORT?"

        QueryInteger(queryCommand, port)

        Return port
    End Function

#End Region 'OBSAI

#End Region ' Demod

#Region " RF Module "
    ''' <summary>
    ''' Any state other than State.ON writes 'Off'. The module name and state are single-quoted
    ''' arguments of one SENSe:DEBug:MODule command, and the setting is never read back.
    ''' </summary>
    Public Overridable Sub RFModule_SetBlockConverterState(ByVal state As State)
        If state = State.ON Then
            Write("SENSe:DEBug:MODule 'BlockConverter', 'On'")
        Else
            Write("SENSe:DEBug:MODule 'BlockConverter', 'Off'")
        End If

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Follows the same On/Off pattern as the block converter, for the LOAmpsPower module.
    ''' </summary>
    Public Overridable Sub RFModule_SetLoAmpsState(ByVal state As State)
        If state = State.ON Then
            Write("SENSe:DEBug:MODule 'LOAmpsPower', 'On'")
        Else
            Write("SENSe:DEBug:MODule 'LOAmpsPower', 'Off'")
        End If

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Follows the same On/Off pattern, for the PreampPower module.
    ''' </summary>
    Public Overridable Sub RFModule_SetPreAmpState(ByVal state As State)
        If state = State.ON Then
            Write("SENSe:DEBug:MODule 'PreampPower', 'On'")
        Else
            Write("SENSe:DEBug:MODule 'PreampPower', 'Off'")
        End If

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Follows the same On/Off pattern, for the IFAmpPower module.
    ''' </summary>
    Public Overridable Sub RFModule_SetIFAmpState(ByVal state As State)
        If state = State.ON Then
            Write("SENSe:DEBug:MODule 'IFAmpPower', 'On'")
        Else
            Write("SENSe:DEBug:MODule 'IFAmpPower', 'Off'")
        End If

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The path text is placed between single quotes exactly as given; nothing checks it against
    ''' the values the Bypass module accepts.
    ''' </summary>
    Public Overridable Sub RFModule_SetBypassPath(ByVal path As String)
        Write("SENSe:DEBug:MODule 'Bypass', '" + path + "'")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Uses the same quoting and delay as the bypass path, for the PreampSel module.
    ''' </summary>
    Public Overridable Sub RFModule_SetPreAmpPath(ByVal path As String)
        Write("SENSe:DEBug:MODule 'PreampSel', '" + path + "'")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Uses the same quoting and delay, for the RFBand module.
    ''' </summary>
    Public Overridable Sub RFModule_SetRfBandPath(ByVal path As String)
        Write("SENSe:DEBug:MODule 'RFBand', '" + path + "'")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Uses the same quoting and delay, for the LOBand module.
    ''' </summary>
    Public Overridable Sub RFModule_SetLoBandPath(ByVal path As String)
        Write("SENSe:DEBug:MODule 'LOBand', '" + path + "'")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The serial number is appended unquoted after a single space, unlike the module paths.
    ''' </summary>
    Public Overridable Sub RFModule_SetSerialNumber(ByVal serialNumber As String)
        Write("DEBug:MICMODuleSn " + serialNumber)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function RFModule_GetSerialNumber() As String
        Dim response As String = String.Empty
        Query("DEBug:MICMODuleSn?", response)
        ' The delay comes after the query, so it only postpones the return and does not change the
        ' reply, which is trimmed of surrounding whitespace.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Return response.Trim
    End Function


#End Region ' RF Module

#Region " AIR LMR Digital Modulation methods "

    ''' <summary>
    ''' A Write is followed by a Read, and the reply is converted with Val, where 0 means success.
    ''' Val returns 0 for an empty or non-numeric string, so such replies also give True; any
    ''' nonzero number gives False.
    ''' </summary>
    Public Function LMR_LoadPattern() As Boolean
        Write(":SOURce:DM:PATTern:LOAD")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        Dim result As String = String.Empty

        Read(result)

        If Val(result) = 0 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' The index is sent as CStr text and followed by LONG_EMPIRICAL_DELAY, with no readback.
    ''' </summary>
    Public Sub LMR_SetModulationPattern(ByVal patternIndex As Integer)
        Write(":SOURce:DM:PATTern " + CStr(patternIndex))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Each list entry is compared with patternName exactly and case-sensitively, and the entry's
    ''' zero-based position in the list is sent as the index.
    ''' </summary>
    Public Sub LMR_SetModulationPattern(ByVal patternName As String)
        ' The pattern list is queried again on every call, so the position used matches the list
        ' the instrument reports now. An empty list, or no matching entry, falls through to the
        ' exception.
        Dim patterns As List(Of String) = LMR_GetModulationPatterns()
        Dim substrings() As String

        For Each pattern As String In patterns
            ' Entries carry no index prefix, so the position in the list is used as the index.
            If patternName = pattern Then
                ' The loop and IndexOf both stop at the first equal entry, so with duplicate names
                ' the earliest position is sent.
                LMR_SetModulationPattern(patterns.IndexOf(pattern))
                Exit Sub
            End If
        Next

        Throw New InstrumentException("Failed to set LMR pattern '" & patternName & "'!")
    End Sub

    ''' <summary>
    ''' WriteOPC receives 60 as its second argument and sends the enum name. The source is then read
    ''' back, and the call throws if the instrument reports a different type.
    ''' </summary>
    Public Sub LMR_SetRxSourceType(ByVal source As RxTriggerSourceType)
        WriteOPC("RXTR:SOUR " + source.ToString, 60)

        If source <> LMR_GetRxSourceType() Then Throw New InstrumentException("Failed to set rx trigger source type to " + source.ToString())
    End Sub

    Public Function LMR_GetRxSourceType() As RxTriggerSourceType
        Dim response As String = String.Empty

        Query("RXTR:SOUR?", response)

        ' The trimmed, upper-cased reply is compared, so "fre" and " RF" are accepted; only FRE
        ' and RF are mapped, and anything else throws.
        If UCase(response.Trim()) = "FRE" Then
            Return RxTriggerSourceType.FRE
        ElseIf UCase(response.Trim()) = "RF" Then
            Return RxTriggerSourceType.RF
        Else
            Throw New InstrumentException("Invalid rx trigger source type " + response.ToString())
        End If
    End Function

    Public Function LMR_GetModulationPatterns() As List(Of String)
        Dim response As String = String.Empty
        Dim substrings() As String
        Dim patternName As String

        Query(":SOURce:DM:PATTern:LIST?", response)

        ' The reply is split on commas, so "a:P1, b:P2,junk" gives three parts; the last is
        ' skipped for lacking a colon, and the result is {"P1", "P2"}. Positions in the result
        ' count only the kept entries, and that position is the index LMR_SetModulationPattern
        ' sends.
        substrings = Split(response, ",")

        Dim returnStrings As New List(Of String)
        patternName = String.Empty

        For i As Integer = 0 To substrings.Length - 1
            ' Empty parts and parts without a colon are skipped. For a kept part, element 1 of the
            ' colon split is used, so with two colons only the text between them survives.
            If Not String.IsNullOrEmpty(substrings(i)) And InStr(substrings(i), ":") > 0 Then
                'sample
                'LteTDD_FDDMode:IDLE_T01QPSK
                patternName = (substrings(i)).Split(New Char() {":"c})(1)
                ' The name is trimmed before it is stored, so spaces after commas do not become
                ' part of it; the exact name comparison in LMR_SetModulationPattern relies on
                ' this.
                returnStrings.Add(patternName.Trim())
            End If
        Next

        Return returnStrings
    End Function

#End Region 'AIR LMR Digital Modulation

#End Region ' Public Methods

End Class 'Rendalor_HandHeld_SH




#Region " Supplemental Classes "
#End Region ' Supplemental Classes
