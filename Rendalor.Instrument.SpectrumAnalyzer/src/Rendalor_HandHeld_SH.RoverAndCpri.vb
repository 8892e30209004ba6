' Drives a handheld analyzer's Rover and CPRI functions over two channels: SCPI-style text
' commands sent through the inherited Write and Query methods, and a raw Telnet session on TCP
' port 23 that carries fpga_write commands. Setters write a command, then either pause for a fixed
' delay or hand the expected value to ValidateQueryResponse. Getters query the instrument and turn
' the reply into a string, an integer or an enum. The BBU emulator routines assume
' CPRI_TelnetLogin has already connected the caller's TcpClient and seen the "->" prompt. Each
' Telnet step then sends a command, sleeps briefly, reads until the prompt and checks the
' acknowledgement text.
Imports System.Net.Sockets

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base


#Region "Internal Constants"

    ' Simple command versus delay times (milliseconds)

#End Region 'Internal Constants

#Region "Public Methods"

    ''' <summary>
    ''' Appends the frequency as a plain integer, so 1800 produces "CONFigure:ROVer:PATH:CAL? 1800".
    ''' The reply is trimmed before it is returned, as it is in the other ROVER getters.
    ''' </summary>
    Public Overridable Function ROVER_GetCalibrationData(ByVal frequencyInMHz As Integer) As String

        Dim response As String = String.Empty

        ' Query is passed the empty response variable, and this method returns whatever text that
        ' variable holds afterwards.
        Query("CONFigure:ROVer:PATH:CAL? " & frequencyInMHz, response)

        Return response.Trim()

    End Function

    Public Overridable Function ROVER_GetBladesReading() As String

        Dim response As String = String.Empty
        ' The reply is returned as text with surrounding whitespace removed; no parsing or
        ' validation is done.
        Query("ROVer:BLAdes?", response)
        Return response.Trim()

    End Function


    Public Overridable Function ROVER_GetBearingReading() As String

        Dim response As String = String.Empty
        Query("ROVer:BEAring?", response)
        Return response.Trim()

    End Function


    Public Overridable Sub ROVER_ClearCalibrationMemory()

        ' This is a write with no read-back and no delay, so the caller gets no confirmation that
        ' the memory was cleared.
        Me.Write("INITiate:ROVer:CALibration:CLEAr")

    End Sub


    Public Overridable Function ROVER_GetOverloadDetectorState() As String

        Dim response As String = String.Empty
        ' The detector state comes back as the raw trimmed reply, and callers must interpret its
        ' text themselves.
        Query("ROVer:SWITch?", response)
        Return response.Trim()

    End Function

    ''' <summary>Toggles Aggregation setting on CPRI </summary>
    Public Overridable Sub CPRI_SetAggregation()

        ' The command has no argument, so every call flips the current state instead of setting a
        ' given one; CPRI_GetAggregation reads the result.
        Write("CONFigure:AGGregation")
        ' A fixed one-second pause follows the toggle, and unlike the numeric setters there is no
        ' read-back check.
        Threading.Thread.Sleep(1000)

    End Sub

    ''' <summary>Toggles Test Tone Setting on CPRI</summary>
    Public Overridable Sub CPRI_ToggleTestToneState()

        ' Same toggle-and-wait pattern as CPRI_SetAggregation; CPRI_GetTestToneState reads the
        ' state back.
        Me.Write("CONFigure:TEStSIGnal")
        Threading.Thread.Sleep(1000)

    End Sub


    ''' <summary>Sets the number of reserved bits on CPRI.</summary>
    Public Overridable Sub CPRI_SetReserveBits(ByVal reserveBits As Integer)

        Me.Write("CONFigure:REServedBITs " & reserveBits.ToString)

        ' The command header is passed without the question mark, together with the requested
        ' value and a label for ValidateQueryResponse.
        ValidateQueryResponse("CONFigure:REServedBITs", reserveBits, "CPRI Set Reserve Bits")

    End Sub


    ''' <summary>Sets the nymber of IQ bit width on CPRI.</summary>
    Public Overridable Sub CPRI_SetIQBitWidth(ByVal iqBitWidth As Integer)

        ' The integer is written in decimal; 12 produces "CONFigure:IQWidth 12".
        Me.Write("CONFigure:IQWidth " & iqBitWidth.ToString)
        ValidateQueryResponse("CONFigure:IQWidth", iqBitWidth, "CPRI Set IQ Bit Width")

    End Sub

    ''' <summary>Sets the AXC Number on the CPRI.</summary>
    Public Overridable Sub CPRI_SetAxcNumber(ByVal axcNo As Integer)

        ' Same write-then-validate order as the other numeric CPRI setters; the query header
        ' matches the one CPRI_GetAxcNumber uses.
        Me.Write("CONFigure:AXCNo " & axcNo.ToString)
        ValidateQueryResponse("CONFigure:AXCNo", axcNo, "CPRI Set Axc Number")

    End Sub


    ''' <summary>Sets the link rate on the CPRI.</summary>
    Public Overridable Sub CPRI_SetLinkRate(ByVal linkRate As CPRI_LinkRate)

        ' In Visual Basic, concatenating an enum with & yields its underlying numeric value, so
        ' the command carries a number rather than the member name. CPRI_GetLinkRate reads back
        ' that same number.
        Me.Write("CONFigure:LINkRATe " & linkRate)
        ' No read-back here; the method relies only on the EMPIRICAL_DELAY pause inherited from
        ' the base class.
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

    End Sub


    ''' <summary>Set the CPRI bandwidth.</summary>
    Public Overridable Sub CPRI_SetBandwidth(ByVal bandWidth As CPRI_Bandwidth)

        ' The enum is sent as its numeric value, while CPRI_GetBandwidth parses a member name
        ' built from the reply, so the two directions use different formats.
        Me.Write("CONFigure:BANdWIDth " & bandWidth)
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

    End Sub

    ''' <summary>Reads the aggregation state on CPRI.</summary>
    Public Overridable Function CPRI_GetAggregation() As String

        Dim response As String = String.Empty
        Query("CONFigure:AGGregation?", response)
        ' Unlike the ROVER getters, this reply is returned untrimmed, so comparisons must allow
        ' for trailing whitespace or line ends.
        Return response

    End Function


    ''' <summary>Reads the Test Tone state on CPRI.</summary>
    Public Overridable Function CPRI_GetTestToneState() As String

        Dim response As String = String.Empty
        Query("CONFigure:TEStSIGnal?", response)
        ' Returned untrimmed, like CPRI_GetAggregation.
        Return response

    End Function


    ''' <summary>Reads the reserve bits from CPRI.</summary>
    Public Overridable Function CPRI_GetReserveBits() As Integer

        Dim response As String = String.Empty
        Query("CONFigure:REServedBITs?", response)
        ' Convert.ToInt32 throws a FormatException if the reply is not an integer, for example
        ' when it carries an error message.
        Return Convert.ToInt32(response)

    End Function


    ''' <summary>Reads the IQ Bit width from CPRI.</summary>
    Public Overridable Function CPRI_GetIQBitWidth() As Integer

        Dim response As String = String.Empty
        Query("CONFigure:IQWidth?", response)
        ' The reply is converted the same way as in CPRI_GetReserveBits, with the same exception
        ' on non-numeric text.
        Return Convert.ToInt32(response)

    End Function

    ''' <summary>Reads the AXC Number from CPRI.</summary>
    Public Overridable Function CPRI_GetAxcNumber() As Integer

        Dim response As String = String.Empty
        Query("CONFigure:AXCNo?", response)
        ' Reads back the value that CPRI_SetAxcNumber writes.
        Return Convert.ToInt32(response)

    End Function


    ''' <summary>Reads the CPRI link rate.</summary>
    Public Overridable Function CPRI_GetLinkRate() As CPRI_LinkRate

        Dim response As String = String.Empty
        Query("CONFigure:LINkRATe?", response)
        ' Only the first space-separated token is kept; a reply "2 units" becomes "2", and a reply
        ' with no space is used whole.
        Dim responseParsed As String = response
        If response.Contains(" ") Then
            responseParsed = response.Split(" "c)(0)
        End If
        ' CInt converts the token to a number before the enum check, so a non-numeric token fails
        ' in that conversion before the InstrumentException below is reached.
        If Not System.Enum.IsDefined(GetType(CPRI_LinkRate), CInt(responseParsed)) Then
            ' The message carries the untouched reply, not the trimmed token, to help diagnose
            ' what the instrument sent.
            Throw New InstrumentException("Invalid query response: " + response, "CONFigure:LINkRATe?")
        End If
        ' The token has already been confirmed as a defined numeric value, so Enum.Parse accepts
        ' its digits and returns the matching member.
        Return CType(System.Enum.Parse(GetType(CPRI_LinkRate), responseParsed), CPRI_LinkRate)

    End Function

    ''' <summary>Reads the CPRI bandwidth.</summary>
    Public Overridable Function CPRI_GetBandwidth() As CPRI_Bandwidth

        Dim response As String = String.Empty
        Query("CONFigure:BANdWIDth?", response)
        ' Builds an enum member name from the reply. "20 MHz" becomes "20MHz", then "BW_20MHz". A
        ' bare "20" becomes "BW_20" and then gets the unit added.
        response = response.Replace(" ", "")
        response = "BW_" + response
        ' InStr returns 0 when the substring is absent, so the unit is appended only if the reply
        ' lacked it. The test is case-sensitive: "mhz" would not match and the unit would be added
        ' again.
        If InStr(response, "MHz") = 0 Then response = response & "MHz"
        ' Enum.Parse is case-sensitive here and throws ArgumentException when no CPRI_Bandwidth
        ' member has the built name.
        Return CType(System.Enum.Parse(GetType(CPRI_Bandwidth), response), CPRI_Bandwidth)

    End Function

    ''' <summary>Gets the Rendalor FPGA version on the CPRI.</summary>
    Public Overridable Function CPRI_GetRendalorFpgaVersion() As String

        Dim response As String = String.Empty
        ' The version string is returned as received, with no trimming or parsing.
        Query("SYSTem:RendaLorfpga:VERSion?", response)
        Return response

    End Function

    ''' <summary>Gets the Rendalor CLPD version on the CPRI.</summary>
    Public Overridable Function CPRI_GetRendalorCpldVersion() As String

        Dim response As String = String.Empty
        ' Returned untrimmed, like the other version getters.
        Query("SYSTem:CPLD:VERSion?", response)
        Return response

    End Function

    ''' <summary>Gets the Absolute FPGA version on the CPRI.</summary>
    Public Overridable Function CPRI_GetAbsolutFpgaVersion() As String

        Dim response As String = String.Empty
        ' Uses the same raw query-and-return pattern as the two version getters above.
        Query("SYSTem:AAFPga:VERSion?", response)
        Return response

    End Function

    ''' <summary>Returns the SFP information from CPRI. Lists up to four SFP.</summary>
    Public Overridable Function CPRI_GetSfpInformation() As String

        Dim response As String = String.Empty
        ' The query string ends in a space before it is sent; the multi-SFP listing comes back as
        ' a single unparsed string.
        Query("SYSTem:CPRISfp:Info? ", response)
        Return response

    End Function

    ''' <summary>Sets the SFP port number on CPRI.</summary>
    Public Overridable Sub CPRI_SetSfpPortNumber(ByVal portNumber As Integer)

        ' Same write-then-validate pattern as the other numeric setters; CPRI_GetSfpPortNumber
        ' reads the same header.
        Me.Write("CONFigure:CPRISfp:Port " & portNumber.ToString)

        ValidateQueryResponse("CONFigure:CPRISfp:Port", portNumber, "CPRI Set SFP Port Number")

    End Sub


    ''' <summary>Reads the SFP port number.</summary>
    Public Overridable Function CPRI_GetSfpPortNumber() As Integer

        Dim response As String = String.Empty
        Query("CONFigure:CPRISfp:Port?", response)
        ' Throws FormatException if the reply is not an integer.
        Return Convert.ToInt32(response)

    End Function


#End Region 'Public Methods

#Region "CPRI Specific Functions"

    ''' <summary>
    ''' The caller must pass a TcpClient that is created but not yet connected; this method connects
    ''' it and leaves it open for the BBU emulator routines. Every failure path raises
    ''' InstrumentException, so a normal return means the "-&gt;" prompt was seen.
    ''' </summary>
    Public Sub CPRI_TelnetLogin( _
                                ByVal ipAddress As String, _
                                ByRef device As TcpClient _
                                )

        Dim ipAddressAndPortEstablished As Boolean = False

        ' A ping with a 10000 ms timeout is tried before the TCP connect, so an unreachable host
        ' fails fast with its own timeout message.
        If My.Computer.Network.Ping(ipAddress, 10000) Then

            Try
                ' Port 23 is the standard Telnet port. A connect failure is rethrown as
                ' InstrumentException, and the original exception is not attached.
                device.Connect(ipAddress, 23)
            Catch Err As Exception
                Throw New InstrumentException("Failed Telnet connection to HandHeld CPRI device")
            End Try

            Dim response As String = ""
            ' Waits up to 9 seconds for the device's "->" prompt. The call returns False only when
            ' time runs out, so the prompt text is checked separately below.
            ipAddressAndPortEstablished = CPRI_TelnetReadPrompt(device, "->", 9, response)

            ' Both checks are required: a read that finished in time but lacks "->" fails, and so
            ' does a read that timed out.
            If response.IndexOf("->") = -1 Or Not ipAddressAndPortEstablished Then
                Throw New InstrumentException("Failed Telnet connection to HandHeld CPRI device")
            End If
        Else
            Throw New InstrumentException("Connection Timeout to HandHeld CPRI device. Ping to CPRI device failed.")
        End If

    End Sub

    ''' <summary>
    ''' Each command is encoded as ASCII with a carriage return appended and written in one call,
    ''' without waiting for a reply. Callers pair it with CPRI_TelnetReadPrompt.
    ''' </summary>
    Private Sub CPRI_TelnetSendCommand( _
                                        ByRef Client As TcpClient, _
                                        ByVal Command As String _
                                        )

        ' Characters outside ASCII become '?' under ASCII encoding, so commands are expected to be
        ' plain ASCII.
        Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(Command + vbCr)
        Dim stream As NetworkStream = Nothing

        stream = Client.GetStream()
        stream.Write(data, 0, data.Length)
    End Sub

    ''' <summary>
    ''' Reads in up to five chunks until the latest chunk contains Prompt, or TimeoutSecs elapses,
    ''' or Prompt is "NEWLINE" and a chunk ends in CR LF. The chunks are joined into Response with
    ''' CR and LF removed. The result is True unless the elapsed time went past TimeoutSecs.
    ''' </summary>
    Private Function CPRI_TelnetReadPrompt( _
                                            ByRef Client As TcpClient, _
                                            ByVal Prompt As String, _
                                            ByVal TimeoutSecs As Single, _
                                            ByRef Response As String _
                                            ) As Boolean

        Response = ""
        Dim bytes_read As Short = 0
        Dim bytes_received As Boolean = False
        Dim bytes_received_count As Short = 0
        Dim responseLength As Integer = 1
        Dim errorEncountered As Boolean = False
        ' Visual Basic array bounds are inclusive, so the buffer holds ReceiveBufferSize + 1
        ' bytes, while each Read asks for at most ReceiveBufferSize.
        Dim data(Client.ReceiveBufferSize) As Byte
        ' Holds one decoded chunk per pass, indexed by bytes_received_count, with slots 0 to 4.
        Dim response_bytes(4) As String
        Dim stream As NetworkStream = Nothing
        Dim startTime As DateTime
        Dim deltaTime As System.TimeSpan
        Dim endTime As DateTime
        Dim readComplete As Boolean

        stream = Client.GetStream()

        startTime = Now
        bytes_read = 0
        bytes_received_count = 0
        responseLength = 1
        errorEncountered = False
        ' The timeout for each socket read is set in milliseconds from the same seconds value; 5.0
        ' becomes 5000 ms, so a single blocking read can use the whole budget.
        Client.ReceiveTimeout = CType(1000 * TimeoutSecs, Integer)

        response_bytes(0) = ""
        response_bytes(1) = ""
        response_bytes(2) = ""
        response_bytes(3) = ""
        response_bytes(4) = ""
        Response = ""
        readComplete = False

        Do
            'filthy hack, this protocol fights you tooth and nail, but you may need to wait a little while 
            'before the last of the response comes back from the CPRI
            System.Threading.Thread.Sleep(100 * bytes_received_count)

            ' Before the fifth read an extra full TimeoutSecs pause is taken, which by itself
            ' pushes elapsed time past the limit, so that pass is the last and the method returns
            ' False.
            If bytes_received_count = 4 Then
                'ditto
                System.Threading.Thread.Sleep(CInt(1000 * TimeoutSecs)) 'wait x seconds
            End If

            ' The buffer is cleared so bytes left from a previous, longer read cannot leak into
            ' this chunk.
            System.Array.Clear(data, 0, data.Length)

            If stream.CanRead Then

                Try
                    ' A read that throws, such as on receive timeout, is swallowed. responseLength
                    ' becomes 0, so the chunk is empty and the loop goes on to its exit checks.
                    responseLength = stream.Read(data, 0, Client.ReceiveBufferSize)
                    errorEncountered = False
                Catch
                    errorEncountered = True
                    responseLength = 0
                End Try

            End If

            ' GetString decodes the whole buffer, including zero padding; the next line cuts it to
            ' the bytes actually read.
            response_bytes(bytes_received_count) = System.Text.Encoding.ASCII.GetString(data)
            response_bytes(bytes_received_count) = Left(response_bytes(bytes_received_count), responseLength)
            ' CR and LF are removed from each chunk, so a prompt or marker that spans a line break
            ' is matched on the joined text.
            response_bytes(bytes_received_count) = Trim(response_bytes(bytes_received_count).Replace(vbCr, "").Replace(vbLf, ""))

            If responseLength >= 2 Then
                ' Bytes 13 and 10 are CR and LF. This exit applies only when the caller asks for
                ' the literal "NEWLINE" prompt; a pass with fewer than two bytes skips the test.
                If (data(responseLength - 1) = 10 And data(responseLength - 2) = 13) And (Prompt = "NEWLINE") Then
                    bytes_received = True
                End If
            End If

            bytes_received_count += 1S

            ' Only the newest chunk is searched, so a prompt split across two reads is not
            ' detected and the loop runs until the timeout or the chunk limit.
            readComplete = (Not response_bytes(bytes_received_count - 1).IndexOf(Prompt) = -1)

            endTime = Now
            deltaTime = endTime.Subtract(startTime)

        Loop Until (readComplete Or deltaTime.TotalSeconds > TimeoutSecs Or bytes_received)

        'collate response
        Response = response_bytes(0) & response_bytes(1) & response_bytes(2) & response_bytes(3) & response_bytes(4)

        endTime = Now
        deltaTime = endTime.Subtract(startTime)
        ' A read cut off by the TimeoutSecs limit returns False; callers also check Response for
        ' the prompt.
        If deltaTime.TotalSeconds > TimeoutSecs Then
            ' A timed-out read still fills Response with whatever arrived, which lets callers
            ' inspect partial output.
            Return False
        Else
            Return True
        End If

    End Function


#End Region


#Region "CPRI BBU EMU Functions"


    ''' <summary>
    ''' Sends eight fpga_write commands in a fixed order, each acknowledged before the next is sent.
    ''' Any step that times out, or whose reply lacks "value = 0 = 0x0", aborts the sequence with
    ''' InstrumentException and leaves the earlier writes in place. The client must already be
    ''' logged in through CPRI_TelnetLogin.
    ''' </summary>
    Public Sub CPRI_InitialBbuEmuConfig(ByRef client As TcpClient)

        Dim response As String = ""

        '"fpga_write(0x2004,4)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x2004,4)")
        ' SHORT_EMPIRICAL_DELAY comes from the base class and gives the device time to answer
        ' before the prompt read begins.
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        ' Or is not short-circuiting, but the read runs first and fills response, so InStr always
        ' sees this step's reply. InStr returning 0 means the acknowledgement text is missing.
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If


        '"fpga_write(0x1000,0x8001)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x1000,0x8001)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x2000,0x0c0)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x2000,0x0c0)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x1000,1)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x1000,1)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x2000,0x0c0)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x2000,0x0c0)")
        ' This repeats the earlier write to the same address with the same value; the sequence is
        ' sent exactly as listed.
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x4086,0)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x4086,0)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x4086,0)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x4086,0)")
        ' A second identical write to the same address, acknowledged like every other step.
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        '"fpga_write(0x201e, 0x0F0F)"
        CPRI_TelnetSendCommand(client, "fpga_write(0x201e, 0x0F0F)")
        ' The last step of the sequence. The method returns only after all eight acknowledgements
        ' have arrived.
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

    End Sub

    ''' <summary>
    ''' Sends each string of toneData as a raw Telnet command, in array order, and stops at the
    ''' first missing acknowledgement. An empty array sends nothing, and a Nothing array raises
    ''' NullReferenceException at toneData.Length.
    ''' </summary>
    Public Sub CPRI_Write32ndTone(ByRef client As TcpClient, ByVal toneData() As String)

        Dim response As String = ""

        For i As Integer = 0 To toneData.Length - 1

            CPRI_TelnetSendCommand(client, toneData(i))
            ' A fixed 70 ms pause is used here instead of SHORT_EMPIRICAL_DELAY, so long tone
            ' tables pay only a small delay per line.
            System.Threading.Thread.Sleep(70)
            ' The same prompt-and-acknowledgement test as the configuration steps, with its own
            ' failure message.
            If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
                Throw New InstrumentException("Failed to Write BBU Emu Test tone to DUT. Command timeout or Error.")
            End If

        Next

    End Sub

    ''' <summary>
    ''' Sends a fixed list of fpga_write commands with the same send, sleep, read and check cycle as
    ''' CPRI_InitialBbuEmuConfig. The failure messages are copied from that method, so the text
    ''' alone does not show which routine failed.
    ''' </summary>
    Public Sub CPRI_Setup32ndToneForPlayback(ByRef client As TcpClient)

        Dim response As String = ""

        ' Disable BASE band signal
        CPRI_TelnetSendCommand(client, "fpga_write(0x6A02, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        ' Values are padded with spaces inside the parentheses; the strings are sent exactly as
        ' written.
        CPRI_TelnetSendCommand(client, "fpga_write(0x6A04, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6A06, 512  )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6A08, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6A16, 7    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6A0A, 1    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If


        ' This block repeats the previous six writes with the same values, under addresses that
        ' differ only in the second hex digit pair, 6B instead of 6A.
        CPRI_TelnetSendCommand(client, "fpga_write(0x6B02, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6B04, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6B06, 512  )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6B08, 0    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6B16, 7    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x6B0A, 1    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        ' From here on the writes do not mirror each other, and each is still checked for "value =
        ' 0 = 0x0".
        CPRI_TelnetSendCommand(client, "fpga_write(0x500E, 0x0000)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4004, 0x0000)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x510E, 0x0001)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If


        CPRI_TelnetSendCommand(client, "fpga_write(0x4104, 0x0001)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4082, 0x100)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4182, 0x100)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If


        ' 32768 is written in decimal here, while other steps use hex literals; both forms go to
        ' the device as text.
        CPRI_TelnetSendCommand(client, "fpga_write(0x4008, 32768)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x4108, 32768)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x400A, 32768)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        CPRI_TelnetSendCommand(client, "fpga_write(0x410A, 32768)")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

        ' This is the last write; any failure before it leaves the earlier writes applied on the
        ' device.
        CPRI_TelnetSendCommand(client, "fpga_write(0x0598, 1    )")
        System.Threading.Thread.Sleep(Me.SHORT_EMPIRICAL_DELAY)
        If Not CPRI_TelnetReadPrompt(client, "->", 5.0, response) Or InStr(response, "value = 0 = 0x0") = 0 Then
            Throw New InstrumentException("Failed Initial bbu emu config. Command timeout or Error.")
        End If

    End Sub

#End Region

End Class
