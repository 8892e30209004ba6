' Sends text commands to a handheld spectrum instrument through the inherited Write, Read and
' Query methods, and turns the replies into typed values such as self-test voltages, GPS and
' reference status, version strings, battery state and trace points. File transfers use IEEE 488.2
' definite-length blocks, which are "#", a digit count, a byte count and then the data.
' StripFileHeader removes that header from incoming replies. IO_GetFile asks GetFileSize for a
' file's length and then pulls the file in chunks of MAX_DATA_TRANSFER_SIZE. The IO_PutFile
' overloads build the same kind of header in front of outgoing data. Many setters block the caller
' with Thread.Sleep after writing, and simulation mode skips the instrument for the version and
' trace queries.
Option Explicit On

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

    ' ********************************************************************************************
    ' Access Constants
    ' ********************************************************************************************

    Public Overridable Sub SelfTest(ByRef response As String, ByRef selfTestResult As MBSelfTestStruct)

        ' Spec:7.5.2
        Me.Write("BASe:SELFtest?")
        ' Gives the instrument two seconds to run the self-test before the reply is read, so every
        ' call takes at least that long.
        System.Threading.Thread.Sleep(2000)

        response = ""
        Me.Read(response)

        ' Parse the response into the SelfTestResult
        Dim responseArray As String() = Split(response, ",")
        ' The reply is comma-separated: field 0 is the overall failure code, and fields 1 to 26
        ' are 13 pairs of reading and fail flag in a fixed order. A reply with fewer than 27
        ' fields throws IndexOutOfRangeException, and a non-numeric field 0 makes CInt throw.
        selfTestResult.OverallFailureCode = CInt(responseArray(0))

        ' Each reading is divided by 1000, so "3300" becomes 3.3. Val never throws and yields 0
        ' for a non-numeric field, while CBool accepts numeric strings such as "0" and "1".
        selfTestResult.VSys = CSng(Val(responseArray(1)) / 1000)
        selfTestResult.VSysFailFlag = CBool(responseArray(2))
        selfTestResult.V3_3 = CSng(Val(responseArray(3)) / 1000)
        selfTestResult.V3_3FailFlag = CBool(responseArray(4))
        selfTestResult.V2_0 = CSng(Val(responseArray(5)) / 1000)
        selfTestResult.V2_0FailFlag = CBool(responseArray(6))
        selfTestResult.VDSP = CSng(Val(responseArray(7)) / 1000)
        selfTestResult.VDSPFailFlag = CBool(responseArray(8))
        selfTestResult.V2_5 = CSng(Val(responseArray(9)) / 1000)
        selfTestResult.V2_5FailFlag = CBool(responseArray(10))
        selfTestResult.V5_0 = CSng(Val(responseArray(11)) / 1000)
        selfTestResult.V5_0FailFlag = CBool(responseArray(12))
        selfTestResult.V4_0 = CSng(Val(responseArray(13)) / 1000)
        selfTestResult.V4_0FailFlag = CBool(responseArray(14))
        selfTestResult.V5_8 = CSng(Val(responseArray(15)) / 1000)
        selfTestResult.V5_8FailFlag = CBool(responseArray(16))
        selfTestResult.V13_2 = CSng(Val(responseArray(17)) / 1000)
        selfTestResult.V13_2FailFlag = CBool(responseArray(18))
        selfTestResult.V24_0 = CSng(Val(responseArray(19)) / 1000)
        selfTestResult.V24_0FailFlag = CBool(responseArray(20))
        selfTestResult.VN5_8 = CSng(Val(responseArray(21)) / 1000)
        selfTestResult.VN5_8FailFlag = CBool(responseArray(22))
        selfTestResult.VN15_0 = CSng(Val(responseArray(23)) / 1000)
        selfTestResult.VN15_0FailFlag = CBool(responseArray(24))
        selfTestResult.VRTC = CSng(Val(responseArray(25)) / 1000)
        selfTestResult.VRTC_FailFlag = CBool(responseArray(26))
    End Sub

    Public Overridable Sub ToggleGPS(ByVal gpsState As InstrumentObject.State)
        ' State enum names carry a leading underscore, such as _ON, so Substring(1) sends the bare
        ' word, for example "ON".
        Me.Write(":SENSe:GPS " & gpsState.ToString.Substring(1))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function IsGPSLocked() As Boolean
        Dim response As String = String.Empty

        Query("SENSe:DEBug:REFerence:SOURce?", response)
        Dim retVal As Integer
        Try
            ' Any reply that is not an integer, including an empty one, is reported as an
            ' InstrumentException that carries the raw text.
            retVal = Integer.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response string: " & response)
        End Try
        ' Only the exact value 4 counts as locked; every other integer returns False.
        Return retVal = 4
    End Function

    Public Overridable Sub SetGPSBiasTee(ByVal voltage As GPSBiasTeeVoltage)
        ' Concatenating the enum sends its numeric value, which GetGPSBiasTee parses back the same
        ' way.
        Me.Write("SENSe:GPS:VOLTage " & voltage)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetGPSBiasTee() As GPSBiasTeeVoltage
        Dim response As String = String.Empty
        Query("SENSe:GPS:VOLTage?", response)
        Try
            ' CType does not check that the integer is a defined member of GPSBiasTeeVoltage, so
            ' an unknown code still converts to the enum.
            Return CType(Integer.Parse(response), GPSBiasTeeVoltage)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse response to get Bias Tee voltage", "SENSe:GPS:VOLTage?", ex)
        End Try
    End Function

    Public Overridable Function GetGPSCurrent() As Decimal
        Dim response As Decimal
        QueryDecimal("SENSe:GPS:CURRent?", response)
        ' The one-second pause happens after the value has been read, so the caller is simply held
        ' for that time.
        System.Threading.Thread.Sleep(1000)
        Return response
    End Function

    Public Overridable Function GetGPSInfo() As String

        Dim response As String = String.Empty

        Query("FETCh:GPS?", response)
        Return response

    End Function

    Public Overridable Sub LockTo100MHz()
        Me.Write(":SENSe:BASe:REFerence:DBLock")
    End Sub

    Public Overridable Function TransferData(ByVal sourceFileName As String, Optional ByVal destinationFileName As String = Nothing) As System.Drawing.Bitmap
        Dim imageheaderLength As Integer
        Dim outputBitmap As System.Drawing.Bitmap
        If sourceFileName = "" Then
            Throw New InstrumentException("Missing source file name", "sourceFileName")
        End If

        ' The file name is sent inside single quotes; the reply is a definite-length block holding
        ' the image bytes.
        Me.Write(":MMEMory:DATA? '" & sourceFileName & "'")

        Dim sourceData As Byte() = Nothing
        Me.ReadByte(sourceData)
        ' Only the data bytes are kept; the "#", digit count, size field and any trailing bytes
        ' are dropped.
        sourceData = StripFileHeader(sourceData, imageheaderLength)

        ' VB string comparison treats Nothing as "", so the default argument also skips writing a
        ' copy to disk.
        If destinationFileName <> "" Then
            ConvertByteArrayToFile(sourceData, destinationFileName)
        End If

        Dim ms As New IO.MemoryStream(sourceData, 0, sourceData.Length)
        Using streamBitmap As New System.Drawing.Bitmap(CType(ms, System.IO.Stream))
            ' The bitmap is copied into a new one so the returned image no longer depends on the
            ' memory stream, which GDI+ requires to stay open for any Bitmap built directly from a
            ' stream.
            outputBitmap = New System.Drawing.Bitmap(streamBitmap)
        End Using
        ms.Close()

        Return outputBitmap
    End Function

    Public Overridable Sub IO_MakeFolder(ByVal folderName As String)

        Write("BASe:DIRectory:MAKe """ & folderName & """")

    End Sub

    Public Overridable Sub IO_DeleteFolder(ByVal folderName As String)

        Write("BASe:DIRectory:DELete """ & folderName & """")

    End Sub

    Public Overridable Sub IO_DeleteFile(ByVal fileName As String)

        Write(":BASe:FILe:DELete """ & fileName & """")

    End Sub

    Public Overridable Function IO_FileExists(ByVal fileName As String) As Boolean

        Write("BASe:FILe:EXIST? """ & fileName & """")

        Dim retries As Integer

        Dim response As String = String.Empty
        Dim maxTries As Integer = 5
        ' Polls up to five times, one second apart, and stops at the first non-empty reply.
        For retries = 0 To maxTries - 1
            Me.Read(response)
            If response <> "" Then
                Exit For
            End If
            System.Threading.Thread.Sleep(1000)
        Next
        ' Returns True only for the reply "2"; an empty reply after all five tries, or any other
        ' text, gives False.
        Return response = "2"

    End Function

    Public Overridable Function IO_ReadTextFile(ByVal fileName As String) As String

        Write("BASe:FILe:GET """ & fileName & """")

        Dim response As String = String.Empty
        Dim fileData As String

        Me.Read(response)

        Try
            ' Mid is 1-based. Position 2 holds the digit count n, so the data starts at position n
            ' + 3. For "#3012hello", n is 3 and the text from position 6 is returned.
            fileData = Mid(response, Integer.Parse(Mid(response, 2, 1)) + 3)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse data when getting file", ex)
        End Try

        Return fileData
    End Function

    Public Overridable Function IO_GetFile(ByVal sourceFileName As String, Optional ByVal destinationFileName As String = "") As Byte()
        Dim FileExists As Boolean

        ' The existence check, which can wait up to five seconds, runs before the size lookup
        ' because GetFileSize throws when no directory line matches.
        FileExists = IO_FileExists(sourceFileName)

        If FileExists = False Then
            Throw New InstrumentException("File not found!", sourceFileName)
        End If

        Dim sourceFileSize As Long = GetFileSize(sourceFileName)

        Dim iterations As Long
        Dim remainder As Long
        ' Splits the size into full chunks and a leftover. If the chunk size were 4096, a
        ' 10000-byte file would give 2 full chunks and a remainder of 1808, and the loop below
        ' would run 3 times.
        iterations = Math.DivRem(sourceFileSize, MAX_DATA_TRANSFER_SIZE, remainder)

        Dim totalBytesTransferred As Integer

        Dim sourceData As Byte() = Nothing
        Dim headerLength As Integer

        Dim firstIteration As Boolean = True
        ' Starts as the expected header size: "#", one digit, then the size digits. A 10000-byte
        ' file gives 2 + 5 = 7. StripFileHeader then overwrites this value through ByRef with the
        ' header length it parsed from each reply.
        headerLength = sourceFileSize.ToString.Length + 2
        For index As Integer = 0 To iterations
            Dim tmpData As Byte() = Nothing

            If index = iterations Then
                ' The last request asks for the remainder plus one header length per pass. With
                ' the numbers above, that is 1808 + 3 × 7 = 1829.
                Dim cnt As Integer = CInt(remainder + (iterations + 1) * headerLength)
                ' The GET command carries the byte offset to start from and the number of bytes to
                ' return.
                Write("BASe:FILe:GET """ & sourceFileName & """, " & totalBytesTransferred & ", " & cnt)
                ReadByte(cnt, tmpData)
            Else
                Write("BASe:FILe:GET """ & sourceFileName & """, " & totalBytesTransferred & ", " & MAX_DATA_TRANSFER_SIZE)
                ReadByte(MAX_DATA_TRANSFER_SIZE, tmpData)
            End If

            tmpData = StripFileHeader(tmpData, headerLength)

            ' ReDim Preserve grows the buffer so that its upper bound equals the offset plus the
            ' new chunk's upper bound, which leaves exactly enough room to append the chunk.
            ReDim Preserve sourceData(totalBytesTransferred + tmpData.GetUpperBound(0))
            If firstIteration Then
                Array.Copy(tmpData, 0, sourceData, 0, tmpData.Length)
            Else
                Array.Copy(tmpData, 0, sourceData, totalBytesTransferred, tmpData.Length)
            End If
            ' The next request starts at the current total length, so chunks are fetched and
            ' appended in file order.
            totalBytesTransferred = sourceData.GetUpperBound(0) + 1
            firstIteration = False
        Next

        If destinationFileName <> "" Then
            ConvertByteArrayToFile(sourceData, destinationFileName)
        End If
        Return sourceData
    End Function

    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As String)

        Dim responseValue As String
        Dim dataSize As String = CStr(data.Length)
        ' Builds the whole transfer as one command: name, total size, offset 0, then a block
        ' header. For 250 characters the command ends with ",250,0,#3250" followed by the data.
        Write("BASe:FILe:PUT """ & targetFile & """," & dataSize & ",0,#" & CStr(dataSize.Length) & dataSize & data)
        responseValue = String.Empty
        Read(responseValue)
        ' Any reply other than "1" counts as a failed write and is thrown as an exception.
        If responseValue <> "1" Then
            Throw New InstrumentException("Response after writing file was not '1'")
        End If

    End Sub

    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As Byte())

        Dim fileStream As System.IO.MemoryStream
        Dim responseString As String
        Dim headerOffset As Integer
        Dim ii As Integer

        fileStream = New System.IO.MemoryStream(data)
        Dim fileSize As Long = fileStream.Length
        Dim bytesRemaining As Integer
        bytesRemaining = CInt(fileSize)
        ' Sends the bytes in chunks of at most 8192. A 20000-byte array goes out as 8192, 8192 and
        ' 3616 bytes at offsets 0, 8192 and 16384.
        Do Until bytesRemaining = 0
            Dim tmpCount As Integer
            Dim totalBytesTransferred As Integer
            If bytesRemaining < 8192 Then
                tmpCount = bytesRemaining
            Else
                tmpCount = 8192
            End If
            totalBytesTransferred = fileSize - bytesRemaining
            ' Each chunk command repeats the total file size, gives this chunk's offset, and ends
            ' with a block header for the chunk length, such as "#48192".
            responseString = "BASe:FILe:PUT """ & targetFile & """," & fileSize.ToString & "," & totalBytesTransferred.ToString & ",#" & tmpCount.ToString.Length & tmpCount.ToString
            Try
                ' A VB array bound is the last index, so the array has one byte more than the
                ' command plus the data; that last byte is never filled and stays zero.
                Dim cmdBytes(tmpCount + responseString.Length) As Byte
                Dim responseData As Byte() = Nothing

                ' Encode the command into the byte array
                For ii = 0 To responseString.Length - 1
                    ' Convert.ToByte throws OverflowException for a character above 255, for
                    ' example in a file name.
                    cmdBytes(ii) = Convert.ToByte(responseString(ii))
                Next

                If headerOffset Then
                    fileStream.Seek(totalBytesTransferred, IO.SeekOrigin.Begin)
                End If

                ' The stream position moves forward by tmpCount on each read, so successive passes
                ' copy consecutive slices after the command text.
                fileStream.Read(cmdBytes, responseString.Length, tmpCount)

                System.Threading.Thread.Sleep(50)
                Me.Query(cmdBytes, responseData)

                ' The instrument must answer with exactly one byte equal to ASCII "1"; anything
                ' else closes the stream and throws.
                If responseData.Length <> 1 OrElse responseData(0) <> AscW("1"c) Then
                    fileStream.Close()
                    Throw New InstrumentException("Invalid byte received (" & If(responseData.Length > 0, CStr(responseData(0)), "") & ") after sending data", "BASe:FILe:PUT")
                End If

            Catch e As Exception
                fileStream.Close()
                ' The stream is closed on any failure, and the original exception is rethrown with
                ' its stack trace.
                Throw
            End Try

            bytesRemaining = bytesRemaining - tmpCount
        Loop
        fileStream.Close()
    End Sub

    Public Overridable Function GetMACAddress() As String
        Dim response As String = String.Empty
        Query(":SENSe:BASe:MACaddress?", response)
        Dim tmpResponse As String = String.Empty
        Dim i As Integer = 0
        Do
            ' Takes two characters at offsets 0, 3, 6, 9, 12 and 15, skipping one separator after
            ' each pair. A 17-character reply yields 12 characters; a shorter reply makes
            ' Substring throw.
            tmpResponse &= response.Substring(i, 2)
            i += 3
        Loop Until i >= 16
        Return UCase$(tmpResponse)
    End Function

    Public Overridable Sub SetStorageLocation(ByVal location As StorageLocation)
        Me.Write(":MMEMory:MSIS " & location.ToString)
    End Sub

    Public Overridable Sub SaveSetup(ByVal fileName As String)

        ' The fixed leading 0 and 1 arguments in the store and load commands below are part of
        ' each command string.
        Write(":MMEMory:STORe:STATe 0,""" & fileName & """")

    End Sub

    Public Overridable Sub SaveJPEG(ByVal fileName As String)

        Write(":MMEMory:STORe:JPEG """ & fileName & """")

    End Sub

    Public Overridable Sub SaveTrace(ByVal fileName As String)

        Write(":MMEMory:STORe:TRACe 0,""" & fileName & """")

    End Sub

    Public Overridable Sub RecallSetup(ByVal fileName As String)
        ' Appends ".stp" whenever the extension differs, so "cal" becomes "cal.stp" and "cal.txt"
        ' becomes "cal.txt.stp".
        If System.IO.Path.GetExtension(fileName) <> ".stp" Then
            fileName = fileName & ".stp"
        End If
        Write(":MMEMory:LOAD:STATe 1,""" & fileName & """")

    End Sub

    ' Recall a previously saved trace from user memory
    Public Overridable Sub RecallTrace(ByVal fileName As String)
        Write(":MMEMory:LOAD:TRACe 1,""" & fileName & """")
    End Sub

    Public Overridable Sub LoadInstacalData(ByVal fileName As String)

        Write(":MMEMory:LOAD:INSTacal 1,""" & fileName & """")
        ' Blocks the caller for 40 seconds after the load command is sent.
        System.Threading.Thread.Sleep(40000)

    End Sub

    Public Overridable Sub SendKeyPress(ByVal keyPressValue As KeyPressEnum)
        ' Concatenating the enum sends its numeric value rather than its name.
        Write(":BASE:KEYPress " & keyPressValue)
    End Sub

    Public Overridable Function GetExternalSN() As String
        Dim response As String = String.Empty
        Query(":SENSe:BASe:EXTserial?", response)
        Return Trim(response)
    End Function

    Public Overridable Function GetDeviceInfo(ByVal deviceID As DeviceID) As String

        ' Simulate return value if in simulation mode.
        If SimulationMode Then
            ' In simulation mode no command is sent, and every device ID returns the same default
            ' string.
            Return SIMULATION_DEFAULT_VERSION
        End If

        ' Write the query to the Instrument
        Dim response As String = String.Empty
        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & CInt(deviceID), response)

        Select Case deviceID
            Case Rendalor_HandHeld_SH.DeviceID.DEV_CPU_FPGA_VERSION,
                Rendalor_HandHeld_SH.DeviceID.DEV_CLK_VERSION,
                Rendalor_HandHeld_SH.DeviceID.DEV_DEC_VERSION,
                Rendalor_HandHeld_SH.DeviceID.DEV_MEZZ_FPGA_VERSION,
                Rendalor_HandHeld_SH.DeviceID.DEV_SPA_FPGA,
                Rendalor_HandHeld_SH.DeviceID.DEV_DSP_FPGA,
                Rendalor_HandHeld_SH.DeviceID.DEV_MWVNA_DSP_FPGA,
                Rendalor_HandHeld_SH.DeviceID.DEV_PIM_FPGA

                ' Treats the reply as hundredths added to 1: "25" gives 1.25 and "5" gives 1.05.
                ' Format then keeps two decimals.
                response = (1.0 + Val(response) / 100.0).ToString(System.Globalization.CultureInfo.InvariantCulture)
                response = Format(Val(response), "#.00")

            Case Rendalor_HandHeld_SH.DeviceID.DEV_TG_FPGA
                ' Treats the reply as hundredths with no offset, so "125" gives "1.25". Because
                ' "#" drops a leading zero, "50" gives ".50".
                response = (Val(response) / 100.0).ToString(System.Globalization.CultureInfo.InvariantCulture)
                response = Format(Val(response), "#.00")

            Case Rendalor_HandHeld_SH.DeviceID.DEV_MWVNA_FPGA
                response = FormatVersion(Convert.ToDouble(response))

            Case Rendalor_HandHeld_SH.DeviceID.DEV_SPA_SN,
                Rendalor_HandHeld_SH.DeviceID.DEV_VNA_SN,
                Rendalor_HandHeld_SH.DeviceID.DEV_TG_SN,
                Rendalor_HandHeld_SH.DeviceID.DEV_MWVNA_SN
                ' Serial numbers are zero-padded on the left to eight characters, so "1234"
                ' becomes "00001234"; longer values are left unchanged. Device IDs not listed
                ' return the raw reply.
                response = response.PadLeft(8, CChar("0"))

        End Select

        Return response
    End Function

    Public Overridable Sub Set26MHzDAC(ByVal value As Long)
        Me.Write(":SENSe:BASe:REFerence:MBTune " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function Get26MHzDAC() As Long
        Dim intReturnValue As String = ""
        Me.Query(":SENSe:BASe:REFerence:MBTune?", intReturnValue)
        ' CLng throws InvalidCastException if the reply is not numeric.
        Return CLng(intReturnValue)
    End Function

    Public Overridable Sub LockModelForService(ByVal lockState As InstrumentObject.State)

        ' Any state other than _ON sends the unlock argument 0.
        If lockState = InstrumentObject.State._ON Then
            Me.Write(":DEBug:SYSTem:LOCK '<service-password>',1")
        Else
            Me.Write(":DEBug:SYSTem:LOCK '<service-password>',0")
        End If
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetBatteryInfoSonic(ByRef info As BatteryInformationSonic) As Boolean
        Dim response As String = String.Empty
        Query(":SENSe:BASe:BATTeryinfo?", response)
        System.Threading.Thread.Sleep(MINOR_VERSION_OFFSET)
        Dim tmpSplit As String() = Split(response, ">")
        ' The reply must have exactly one ">" and nine comma fields after it. Otherwise the method
        ' returns False and leaves info unchanged.
        If tmpSplit.Length <> 2 Then Return False
        Dim responseArray As String() = Split(tmpSplit(1), ",")
        If responseArray.Length <> 9 Then Return False

        Try
            ' Fields are, in order: external supply, then installed, fault, charging and percent
            ' for battery 1, then the same four for battery 2. A non-integer field throws, and
            ' info may already be partly filled.
            info.ExtSupplyPresent = CType(responseArray(0), Integer)

            info.Batt1Installed = CType(responseArray(1), Integer)
            info.Batt1Fault = CType(responseArray(2), Integer)
            info.Batt1Charging = CType(responseArray(3), Integer)
            info.PercentChargeRemaining1 = CType(responseArray(4), Integer)

            info.Batt2Installed = CType(responseArray(5), Integer)
            info.Batt2Fault = CType(responseArray(6), Integer)
            info.Batt2Charging = CType(responseArray(7), Integer)
            info.PercentChargeRemaining2 = CType(responseArray(8), Integer)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get battery information" & vbNewLine & "Response: " & response)
        End Try
        Return True

    End Function

    Public Overridable Sub SetAudioState(ByVal audioState As InstrumentObject.State)
        Me.Write(":SENSe:BASe:VOLume:AUDio " & audioState)
        ' Hands the query root and the expected numeric state to ValidateQueryResponse.
        ValidateQueryResponse(":SENSe:BASe:VOLume:AUDio", CInt(audioState), "Set Audio State")
    End Sub

    Public Overridable Sub SetBrightnessLevel(ByVal level As Integer)
        ' Accepts 0 to 10 inclusive; anything outside that range throws before a command is sent.
        If level < 0 Or level > 10 Then
            Throw New InstrumentException("Brightness level is invalid", New ArgumentException("Brightness level must be between 0 and 10", "level"))
        End If

        Me.Write(":SENSe:BASe:BRIGhtness " & level)
    End Sub

    Public Overridable Function GetDeviceInfoSonic(ByVal deviceID As DeviceIDSonic) As String

        ' Simulate return value if in simulation mode.
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        ' Write the query to the Instrument
        Dim response As String = String.Empty
        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & CInt(deviceID), response)

        ' Unlike GetDeviceInfo, the reply is only trimmed and never reformatted for any device.
        Return Trim(response)

    End Function

    Public Overridable Sub SetSonicModuleSN(ByVal moduleSN As String)
        Me.Write("SENSe:BASe:OPTserial " & moduleSN)
        ' Hands the query root and the serial just written to ValidateQueryResponse.
        ValidateQueryResponse("SENSe:BASe:OPTserial", moduleSN, "Set Module SN")
    End Sub

    Public Overridable Sub LoadKeyPadTest()
        Write("BASe:KEYPadtest")
    End Sub

    Public Overridable Sub SetTouchScreenDisplay()
        Write("SENSe:BASe:TOUChtest")
    End Sub

    'Displays the set LED state while in the LED test screen. Alter the text [Normal,Blink,Flicker] to alter the LED state. This is only a test, and does not change the command that turns the LEDs off.
    Public Overridable Sub SetLEDPowerState(ByVal state As PowerLEDState)
        Write("DEBug:LED:TEST:POWer " & state.ToString.Remove(0, 1)) 'remove the underscore
    End Sub

    'Displays the set LED color while in the LED test screen. Alter the text [off,Red,Amber, or Green] to alter the color.
    Public Overridable Sub SetLEDChargeColor(ByVal color As ChargeLEDColor)
        Write("DEBug:LED:TEST:CHARging " & color.ToString)
    End Sub

    Public Overridable Sub SetBacklightState(ByVal state As InstrumentObject.State)
        Write("DEBug:BACKlight:TEST " & state.ToString.Remove(0, 1)) 'remove the underscore
    End Sub

    Public Overridable Sub StartLEDTest()
        Write("DEBug:LED:TEST:STARt")
    End Sub

    Public Overridable Sub StopLEDTest()
        Write("DEBug:LED:TEST:END")
    End Sub

    Public Overridable Function IO_PutFileSonic(ByVal targetFile As String, ByVal data As String) As Boolean
        Dim response As String = String.Empty
        Dim dataSize As String = CStr(data.Length)
        ' Sends the same command and block header as the string IO_PutFile, but in the "PUT?"
        ' form, and reports the result as True or False instead of throwing.
        Write("BASe:FILe:PUT? """ & targetFile & """," & dataSize & ",0,#" & CStr(dataSize.Length) & dataSize & data)
        response = String.Empty
        Read(response)
        If response = "1" Then Return True Else Return False

    End Function

    Public Overridable Sub SetRemoteLockOut(isRemoteLockoutMode As Boolean)
        Dim state As Integer = 0
        If isRemoteLockoutMode = True Then
            state = 1
        Else
            state = 0
        End If
        ' The remote state is sent as 1 or 0.
        Write("BASe:REMote " & state.ToString)
    End Sub

#Region " Private Methods "
    Private Function StripFileHeader(ByVal sourceData As Byte(), ByRef headerLength As Integer) As Byte()
        Dim fileSizeString As String
        Dim characterValue As Char
        Dim returnData As Byte()
        'HEADER VALIDATION 
        'The request format for reading a file is as follows:
        'BASe:FILe:GET "<filename>"
        ' AND the response format is the following:
        '#<X><size_field><actual_data><terminating byte>
        'where <x> is the size of the size field, <size_field> has the size of <actual_data> which 
        'is used for parsing 
        Dim numOfDigits As Integer = Convert.ToInt32(Chr(sourceData(1)).ToString)
        fileSizeString = String.Empty
        For index As Integer = 0 To (numOfDigits - 1)
            characterValue = Chr(sourceData(index + 2))
            fileSizeString &= characterValue.ToString
        Next
        Dim fileSize As Long = CLng(fileSizeString)
        ' The header length is passed back through ByRef so callers such as IO_GetFile learn the
        ' real header size.
        headerLength = numOfDigits + 2
        Dim startIndex As Integer = headerLength
        ' Only the declared number of bytes is copied, which drops any trailing terminator. A size
        ' of 0 gives an empty array, and a size larger than the bytes received makes Array.Copy
        ' throw.
        ReDim returnData(fileSize - 1)
        Array.Copy(sourceData, startIndex, returnData, 0, fileSize)

        Return returnData
    End Function

    Private Function GetFileSize(ByVal fileName As String) As Long
        Dim response As String = String.Empty
        ' Perform the file size query
        Query("BASe:DIRectory:TREE", response)

        Dim files As String() = Split(response, vbNewLine)
        Dim fileSize As String = String.Empty
        Dim directoryLine As String
        Dim tmpSplit As String()
        For Each directoryLine In files
            tmpSplit = directoryLine.Split(" "c)
            ' A listing line matches when "/" plus its first field, a dot and its second field
            ' equals the requested name, ignoring case. The caller must therefore pass names like
            ' "/SETUP.STP", and the size is taken from the fourth field.
            If ("/" & tmpSplit(0) & "." & tmpSplit(1)).ToUpper = fileName.ToUpper Then
                fileSize = tmpSplit(3).Trim
                Exit For
            End If
        Next

        ' If no line matched, fileSize is still "" and Convert.ToInt64 throws FormatException.
        Return Convert.ToInt64(fileSize)
    End Function

    Private Sub ConvertByteArrayToFile(ByVal data As Byte(), ByVal destinationFileName As String)

        ' FileMode.Create replaces an existing file of the same name.
        Dim MyFileStream As New IO.FileStream(destinationFileName, IO.FileMode.Create, IO.FileAccess.Write)
        MyFileStream.Write(data, 0, data.Length)
        MyFileStream.Close()

    End Sub

    Private Function FormatVersion(ByVal versionNumber As Double) As String
        ' Get the major, minor, and revision numbers from the version number
        ' least significant four digits represent the revision number.  Then next two 
        ' digits represent the minor version number.  The most significant two digits
        ' represent the major version number.
        Dim outputString As String
        ' Values above 100000000 are tagged "T" and have that offset removed; all others are
        ' tagged "V".
        If versionNumber > 100000000 Then
            versionNumber -= 100000000
            outputString = "T"
        Else
            outputString = "V"
        End If
        ' Digits split as major, two minor digits and four revision digits: 3120045 gives revision
        ' 45, minor 12, major 3, producing "V3.12.0045". A zero revision is omitted, so 3120000
        ' gives "V3.12".
        Dim revision As Integer = CInt(versionNumber Mod 10000)
        Dim minor As Integer = CInt(((versionNumber - revision) Mod 1000000) / 10000)
        Dim major As Integer = CInt((versionNumber - (versionNumber Mod 1000000)) / 1000000)
        outputString &= major & "." & minor.ToString.PadLeft(2, CChar("0"))
        If revision <> 0 Then
            outputString &= "." & revision.ToString.PadLeft(4, CChar("0"))
        End If
        Return outputString
    End Function

    Private Function ConstructLegacyCommand(ByVal requestType As Integer, ByVal cmdParam As Integer, ByVal parameter As Double) As String
        Return "LEG? " & requestType.ToString & "," & cmdParam.ToString & "," & parameter.ToString
    End Function

    Public Overridable Function GetTraceDataParsed(ByVal traceName As String, Optional ByVal numOfPoints As Integer = 551) As Decimal()

        ' Issue the command and get the response
        Dim response As String = String.Empty
        If SimulationMode Then
            response = GenerateRandomTraceData(numOfPoints)
        Else
            Query(":TRACe:DATA? " & traceName, response)
        End If

        Dim retVal As New List(Of Decimal)

        ' Parse the response
        Dim pointArray As String() = Split(response, ",")
        ' Expects exactly one more comma field than numOfPoints; the default 551 needs 552 fields.
        ' The final field is not parsed.
        If pointArray.Length <> numOfPoints + 1 Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            ' The first field starts with the block header "#n" and then n digits. In
            ' "#41234-85.2", n is 4, the header is 6 characters, and "-85.2" becomes the first
            ' point.
            Dim headerLength As Integer = 2 + CInt(Mid(pointArray(0), 2, 1))
            retVal.Add(Me.ConvertStringToDecimal(Right(pointArray(0), pointArray(0).Length - headerLength)))

            For index As Integer = 1 To numOfPoints - 1
                retVal.Add(Me.ConvertStringToDecimal(pointArray(index)))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        Return retVal.ToArray

    End Function

    Public Overridable Sub SetVBWType(ByVal vbwType As VBWType)
        Me.Write(":SENSe:BANDwidth:VIDeo:TYPE " & vbwType.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub ClearFailCounters()
        Me.Write("DEBug:CLRCounters")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub ChangeParameterValue(ByVal parameter As String, ByVal value As Decimal)
        ' The parameter text is sent unchanged, followed by a space and the value.
        Me.Write(parameter & " " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Function IsLockedToExtRef() As Boolean

        Dim retVal As Boolean
        QueryBoolean(":SENSe:EXTRefstatus?", retVal)
        Return retVal

    End Function

    Public Overridable Function GetExternalReferenceFrequency() As Decimal

        Dim retVal As Decimal
        QueryDecimal(":SENSe:FREQuency:EXTernal?", retVal)
        ' The delay runs after the value has been read, so it only holds the caller before the
        ' return.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Return retVal

    End Function

#End Region

End Class
