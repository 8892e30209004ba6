''' <summary>
''' Represents an Rendalor_MA24100x USB based sensor.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Rendalor_MA24100x
    Inherits USBSensor_Base

#Region "Data Members"
    ''' <summary>
    ''' Set only after START and the identity query both succeed. Any failure while opening
    ''' clears it again, so a second OpenSession call is refused only after a successful open.
    ''' </summary>
    Private _isSessionOpen As Boolean = False
#End Region

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Constructor for the Rendalor_MA24100x object
    ''' </summary>
    ''' <param name="interfaceType">InstrumentObject.HWInterfaceType Parameter.</param>
    ''' <param name="sAddress">The sensor address as string. The format of the address depends on the HWInterfaceType used.</param>
    ''' <remarks></remarks>
    Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    ''' <summary>
    ''' Constructor for the Instrument object
    ''' </summary>
    ''' <param name="resourceName">The instrument resource name</param>
    ''' <remarks></remarks>
    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Public Overrides Methods"

    ''' <summary>
    ''' This function does nothing because the Rendalor_MA24100x Sensor does not support this command.
    ''' </summary>
    ''' <param name="calData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteSensorFactoryCalData(ByVal calData As List(Of String)) As Boolean
        ' Always throws NotSupportedException; callers never get a False return from this
        ' sensor family.
        Throw New NotSupportedException("Incompatible firmware command. This method is unsupported for the type of USB sensor you are using.")
    End Function

    ''' <summary>
    ''' Gets the dBm reverse channel power reading.
    ''' </summary>
    ''' <value>dBm power value</value>
    ''' <returns>dBm power value</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetReverseChannelReading() As Decimal
        Throw New NotSupportedException("Incompatible firmware command. This method is unsupported for the type of USB sensor you are using.")
    End Function

    ''' <summary>
    ''' Gets the dBm forward channel power reading.
    ''' </summary>
    ''' <value>dBm power value</value>
    ''' <returns>dBm power value</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetForwardChannelReading() As Decimal
        Throw New NotSupportedException("Incompatible firmware command. This method is unsupported for the type of USB sensor you are using.")
    End Function

    ''' <summary>
    ''' Set the offset averaging value.  This is used for averaging the specified sample value / measurement to minimize the fluctuation / noise background in current sensor reading
    ''' </summary>
    ''' <param name="avgValue">The offset averaging value.  The range of this averaging value depends on instrument specification.</param>
    ''' <remarks>For compatible SCPI commands refer to the sensor documentation</remarks>
    Public Overrides Sub SetOffsetAveraging(ByVal avgValue As Integer)
        Throw New NotSupportedException("Incompatible firmware command. This method is unsupported for the type of USB sensor you are using.")
    End Sub


    ''' <summary>
    ''' Open the instrument session
    ''' </summary>
    ''' <param name="timeOutValue">connection timeout value.  The value is in millisecond and should be greater than 0 </param>
    ''' <param name="simulate">True or False</param>
    ''' <remarks></remarks>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        ' Checked before the base opens anything, so a repeated call cannot open a second
        ' connection.
        If (_isSessionOpen = True) Then
            Throw New Rendalor.Instrument.InstrumentException("Failed to open session - Session is already opened")
        End If

        ' The base is told not to query IDN or OPC. The identity is queried below, only after
        ' START has been answered.
        MyBase.OpenSession(timeOutValue, simulate, False, False)
        Dim strData As String = ""
        Dim errMsg As [String] = ""

        Try
            ' A short 100 ms timeout keeps the expected timeout on the first START brief. The
            ' caller's timeout is applied only after a valid START reply.
            Me.Timeout = 100
            Try
                Try
                    ' A second timeout, or any other error, is wrapped below with the
                    ' interface and address.
                    Me.Query("START\n", strData)
                Catch timeoutEx As InstrumentTimeoutException
                    'a timeout is expected on the first START, so it is sent once more
                    Me.Query("START\n", strData)
                End Try

            Catch startEx As Exception
                errMsg = " - Failed to complete START sequence " & Me.InterfaceType.ToString & " connection at address " & Me.Address
                Throw New InstrumentException("Failed to open session" & errMsg, "START", startEx)
            End Try

            ' The reply only has to contain OK somewhere; anything else fails the open. A
            ' simulated sensor has no START reply and passes.
            If SimulationMode OrElse strData.Contains("OK") Then
                '' it turned out, the timeout had to be increased
                Me.Timeout = timeOutValue

                ' IdentityQuery sends START again before IDN? and overwrites strData with the
                ' IDN reply.
                Me.IdentityQuery(strData)
                _isSessionOpen = True

            Else
                errMsg = " - Failed to validate the START response " & Me.InterfaceType.ToString & " connection at address " & Me.Address
                Throw New InstrumentException("Failed to open session" & errMsg, "OpenSession")
            End If

        Catch ex As Exception
            ' Any failure, including the wrapped START and identity errors, closes the base
            ' session and clears the flag. The original exception is then rethrown, so the
            ' caller can retry.
            MyBase.CloseSession()
            _isSessionOpen = False
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the USB Sensor detector voltage at the specified detector power setting
    ''' </summary>
    ''' <param name="detectorType">Specified Detector Power Setting</param>
    ''' <returns>Detector Voltage in microvolts</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDetectorVoltage(ByVal detectorType As DetectorPowerSetting) As Double
        Dim strData As String = String.Empty
        Dim detectorVoltage As Double

        ' MEDIUM and LOW share the MB query; only HIGH uses MA.
        Select Case detectorType
            Case DetectorPowerSetting.HIGH
                strData = "MA\n"
            Case DetectorPowerSetting.MEDIUM, DetectorPowerSetting.LOW
                strData = "MB\n"
        End Select

        QueryDouble(strData, detectorVoltage)
        ' Every reading is followed by a 50 ms pause, so back-to-back calls are spaced at
        ' least that far apart.
        System.Threading.Thread.Sleep(50)

        Return detectorVoltage
    End Function

    ''' <summary>
    ''' Zeros the specified sensor
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Zero()
        Me.Write("ZERO\n")

        ' The sensor's acknowledgement is checked after ZERO; a missing or wrong reply throws
        ' rather than returning.
        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to zero power sensor")
        End If
    End Sub

    ''' <summary>
    ''' Close the instrument session
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CloseSession()

        MyBase.CloseSession()
        _isSessionOpen = False

    End Sub

    ''' <summary>
    ''' Set the instrument aperture time in milliseconds.
    ''' </summary>
    ''' <param name="apertureTimeInMs">Instrument aperture time setting</param>
    ''' <remarks>
    ''' Refer to respective instrument manual for available aperture time selection
    ''' </remarks>
    Public Overrides Sub SetApertureTime(ByVal apertureTimeInMs As Double)
        ' The value is sent as given with no range check; the sensor's reply alone decides
        ' whether it is accepted.
        Me.Write("CHAPERT " & apertureTimeInMs.ToString(System.Globalization.CultureInfo.InvariantCulture) & "\n")

        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set Aperture time for the Power sensor")
        End If
    End Sub

    ''' <summary>
    ''' Writes the Calibration data to the specified sensor
    ''' </summary>
    ''' <param name="calData"> A collection of (Strings) that represents the Calibration Data that will be written to the sensor.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function WriteCalData(ByVal calData As List(Of String), ByVal totalNoOfFlashPages As Integer) As Object
        ' Writes each line as one 512-byte block. LOADCAL must answer OK, then comes a 100 ms
        ' wait, and FALCON must answer PASSWORD OK. Before each line, READY? must answer
        ' READY. Lines are sent in list order, and the number before the comma is not checked.
        Dim tempStr As [String] = ""
        Dim numOfFlashPages As Integer = totalNoOfFlashPages

        Dim rdLine As [String] = ""
        Dim lineStr As [String]
        Dim i As Integer = 0
        Dim page As Integer = 0
        Dim n As Integer

        Try
            SendQueryCommand("LOADCAL\n", tempStr)
            If Not tempStr.Contains("OK") Then
                Throw New InstrumentException("Sensor returned incorrect response. Operation aborted.")
            End If

            ' 100 ms gap between the LOADCAL acknowledgement and FALCON.
            System.Threading.Thread.Sleep(100)
            Dim dataArray As String()
            Dim tempStr2 As String
            Dim eleCount As Object
            Dim tempLine As String()
            Dim tempByte As Byte()

            SendQueryCommand("FALCON\n", tempStr)
            If Not tempStr.Contains("PASSWORD OK") Then
                Throw New InstrumentException("Sensor out of syncronization. Operation aborted.")
            End If

            ' i advances with the loop, so calData(i) is the same line as lineStr.
            For Each lineStr In calData
                rdLine = calData(i)
                tempStr2 = ""
                If rdLine.Contains(",") Then
                    ' Only the text between the first and second comma is used as the byte
                    ' list.
                    tempLine = rdLine.Split(",")
                    tempStr2 = tempLine(1)
                Else
                    Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
                End If
                ' Bytes must be separated by single spaces. Doubled spaces add empty elements,
                ' which fail the count check or the hex conversion.
                dataArray = tempStr2.Split(" ")
                eleCount = dataArray.Length
                ' 512 bytes per line, sent below as 8 packets of 64.
                If eleCount <> 512 Then
                    Throw New InstrumentException("Data line contained invalid elements length. ")
                End If

                n = i - 1
                'negation necessary to convert to index in calData array
                tempByte = New Byte(64) {}
                page = 0
                ' The READY handshake is repeated for every line, not only once per write.
                SendQueryCommand("READY?\n", tempStr)
                If tempStr.Contains("READY") Then
                    While page < 8
                        For j As Integer = 0 To 64 - 1
                            ' Packet page holds elements page*64 to page*64+63; for page 3, j
                            ' = 5 reads element 197. A value that is not hex, or is above FF,
                            ' throws and is wrapped below.
                            tempByte(j) = Convert.ToByte(dataArray((j + (page * 64))), 16)
                        Next
                        ' The buffer has 65 elements, but only the first 64 are sent.
                        SendWriteByte(tempByte, 0, 64)
                        Array.Clear(tempByte, 0, tempByte.Length)
                        page = page + 1
                    End While
                Else
                    Throw New InstrumentException("Sensor out of synchronization.  Operation aborted.")
                End If

                Array.Clear(dataArray, 0, dataArray.Length)

                i = i + 1
            Next

        Catch ex As Exception
            ' Any failure surfaces as this exception, including one after some lines were
            ' already written. Lines already sent are not rewritten here.
            Throw New InstrumentException("Failed to write cal data ", ex)
        End Try
        ' Success is reported only as a boxed True; failures come only as exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Writes SN into bytes 23 to 38 of the first cal data line, then checks it against the IDN
    ''' serial field. Each character becomes the hex of its character code. For example, "AB12"
    ''' gives "41423132", and 24 zeros are appended to fill 32 hex digits (16 bytes).
    ''' </summary>
    Private Function UpdateSensorSN(ByVal SN As String) As Boolean
        Dim origCalData As List(Of String)
        ' Used here as the hex digit count of the serial field: 32 digits for 16 bytes.
        Dim numOfFlashPages As Integer = 32
        Dim lowDataSize As Integer = 0
        Dim hexVal As [String] = ""
        Dim index As Integer = 1
        Dim tempStr2 As String
        Dim eleCount As Object
        Dim tempLine As String()
        Dim dataArray As String()

        For index = 1 To Len(SN)
            hexVal = hexVal & Hex(Convert.ToString(Asc(Mid(SN, index, 1))))
        Next

        If (Len(hexVal) < numOfFlashPages) Then
            lowDataSize = numOfFlashPages - Len(hexVal)
            index = 0

            While index <= lowDataSize - 1
                hexVal = hexVal & "0"
                index = index + 1
            End While
        End If

        origCalData = New List(Of String)
        origCalData = Me.ReadSensorCalData()
        tempStr2 = ""
        Dim i As Integer = 0
        If (origCalData(i).Contains(",")) Then
            tempLine = origCalData(i).Split(",")
            tempStr2 = tempLine(1)
        Else
            Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
        End If
        dataArray = tempStr2.Split(" ")
        eleCount = dataArray.Length
        ' Same format rule as WriteCalData: an index, a comma and exactly 512 space-separated
        ' hex bytes.
        If eleCount <> 512 Then
            Throw New InstrumentException("Data line contained invalid elements length. ")
        End If

        index = 23
        While index <= 38
            dataArray(index) = "00"
            index = index + 1
        End While

        Dim iCount As Integer = 0
        Dim inputHexVal As String = ""
        Dim strLine As [String] = ""

        index = 0
        While (index < 16)
            ' Two hex digits per byte. An SN longer than 16 characters leaves extra digits
            ' that are never stored.
            inputHexVal = hexVal.Substring(0, 2)
            dataArray(23 + iCount) = inputHexVal
            hexVal = hexVal.Substring(2)
            iCount = iCount + 1
            index = index + 1
        End While

        Dim newData As String = ""
        index = 0

        While index <= dataArray.Length - 1
            If index = 0 Then
                newData = i.ToString + "," + dataArray(index)
            Else
                newData = newData + " " + dataArray(index)
            End If
            index = index + 1
        End While

        ' Lines other than 0 go back to flash unchanged.
        origCalData.Item(i) = newData
        ' End of updating 'hexVal' in the original calData array from address 23 to 38

        ' Write the modified cal data out to the sensor flash.
        Me.WriteSensorUserCalData(origCalData)

        ' Verify correct serial number is being returned.
        Dim verifyResp As String = ""
        Dim retStr As String()
        Dim deleChar As Char() = New Char(2) {}
        deleChar(0) = " "
        deleChar(1) = "/"
        deleChar(2) = Chr(34)

        ' The serial is taken from the third comma-separated IDN field, with spaces, slashes
        ' and double quotes trimmed from its ends. On a mismatch False is returned and nothing
        ' is restored here, unlike UpdateSensorCalDateInfo.
        Me.SendQueryCommand("IDN?\n", verifyResp)
        retStr = verifyResp.Split(",")
        Dim rtnSNStr As String = retStr(2).Trim(deleChar)
        Dim ret As Integer = String.Compare(rtnSNStr, SN)

        If ret = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Updates the calibration date and the external serial number stored in the sensor user cal data.
    ''' </summary>
    ''' <param name="updateExternalSN">External serial number to store in the sensor</param>
    ''' <param name="calDate">Cal date user wishes to update sensor information with</param>
    ''' <returns>True if the sensor returns the given date and serial number, False otherwise.</returns>
    ''' <remarks>If the verification fails, the original cal data is written back.</remarks>
    Public Overrides Function UpdateSensorCalDateInfo(ByVal updateExternalSN As String, ByVal calDate As Date) As Boolean
        Dim origCalData As List(Of String)

        ' Make data strings to right length, and then convert them to hex codes.
        Dim dayStr As String = calDate.Day.ToString("".PadLeft(2, "0"))
        ' Day and month are zero-padded to two digits. With a four-digit year this gives eight
        ' characters, e.g. 5 March 2024 gives "05032024".
        Dim monthStr As String = calDate.Month.ToString("".PadLeft(2, "0"))
        Dim yearStr As UInt32 = calDate.Year.ToString

        Dim fullString As String = ""
        Dim eachChar As Object = vbNull
        Dim lowDataSize As Object = 0
        Dim numOfFlashPages As Object = 2
        Dim index As Integer = 1
        Dim hexDate As String = ""
        fullString = dayStr.ToString + monthStr.ToString + yearStr.ToString
        For index = 1 To Len(fullString)
            eachChar = Mid(fullString, index, 1)
            ' Each character becomes the hex of its code: "05032024" gives "3035303332303234",
            ' 16 digits for the 8 date bytes.
            hexDate = hexDate + Hex(Convert.ToString(Asc(eachChar)))
        Next

        ' Begin updating 'hexDate' in the original calData array from address 15 to 23 (rewrite cal date)
        numOfFlashPages = 32
        lowDataSize = 0
        Dim hexSN As String = ""
        index = 1
        fullString = updateExternalSN
        For index = 1 To Len(fullString)
            eachChar = Mid(fullString, index, 1)
            hexSN = hexSN + Hex(Convert.ToString(Asc(eachChar)))
        Next

        ' The serial is padded to 32 hex digits exactly as in UpdateSensorSN.
        If (Len(hexSN) < numOfFlashPages) Then
            lowDataSize = numOfFlashPages - Len(hexSN)
            index = 0

            While index <= lowDataSize - 1
                hexSN = hexSN + "0"
                index = index + 1
            End While
        End If

        Dim savedCalData As List(Of String)
        savedCalData = New List(Of String)
        ' savedCalData is kept untouched for the restore below.
        savedCalData = Me.ReadSensorCalData()
        ' A separate list, so replacing item 0 of origCalData does not change savedCalData.
        origCalData = New List(Of String)(savedCalData)
        Dim tempStr2 As String = ""
        Dim i As Integer = 0
        Dim dataArray As String()
        Dim tempLine As String()
        Dim eleCount As Object

        If (origCalData(i).Contains(",")) Then
            tempLine = origCalData(i).Split(",")
            tempStr2 = tempLine(1)
        Else
            Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
        End If
        dataArray = tempStr2.Split(" ")
        eleCount = dataArray.Length
        If eleCount <> 512 Then
            Throw New InstrumentException("Data line contained invalid elements length. ")
        End If

        ' Bytes 15 to 22 hold the date.
        index = 15
        While index <= 22
            dataArray(index) = "00"
            index = index + 1
        End While

        ' Put calibration data in right location.
        Dim iCount As Integer = 0
        Dim inputHexVal As String = ""

        index = 0
        While (index < 8)
            ' Eight bytes are taken, so hexDate needs at least 16 digits. A year below 1000
            ' gives fewer and throws here.
            inputHexVal = hexDate.Substring(0, 2)
            dataArray(15 + iCount) = inputHexVal
            hexDate = hexDate.Substring(2)
            iCount = iCount + 1
            index = index + 1
        End While
        ' End of updating 'hexDate' in the original calData array from address 15 to 23


        ' Begin updating 'hexVal' in the original calData array from address 23 to 38 (rewrite ext sn)
        index = 23
        While index <= 38
            dataArray(index) = "00"
            index = index + 1
        End While

        ' Put calibration data in right location.
        iCount = 0
        inputHexVal = ""

        index = 0
        While (index < 16)
            ' An SN longer than 16 characters is cut to its first 16 bytes.
            inputHexVal = hexSN.Substring(0, 2)
            dataArray(23 + iCount) = inputHexVal
            hexSN = hexSN.Substring(2)
            iCount = iCount + 1
            index = index + 1
        End While

        Dim newData As String = ""
        index = 0
        While index <= dataArray.Length - 1
            If index = 0 Then
                newData = i.ToString + "," + dataArray(index)
            Else
                newData = newData + " " + dataArray(index)
            End If
            index = index + 1
        End While
        origCalData.Item(i) = newData
        ' End of updating 'hexVal' in the original calData array from address 23 to 38


        ' Write the modified cal data out to the sensor flash.
        Me.WriteSensorUserCalData(origCalData)

        ' Verify correct cal date and serial number are being returned.
        Dim verifyResp As String = ""
        Dim retStr As String()
        Me.SendQueryCommand("CALDATE", verifyResp)
        ' Parsed with Date.Parse in the current culture. An unreadable reply throws here,
        ' before any restore.
        Dim tempdate1 As Date = Date.Parse(verifyResp)
        ' calDate goes through a string round trip of its date part, so its time of day does
        ' not affect the comparison.
        Dim tempData2 As Date = Date.Parse(calDate.Date)
        Dim ret As Integer = Date.Compare(tempdate1, tempData2)


        verifyResp = ""
        Dim deleChar As Char() = New Char(2) {}
        deleChar(0) = " "
        deleChar(1) = "/"
        deleChar(2) = Chr(34)
        Me.SendQueryCommand("IDN?\n", verifyResp)
        retStr = verifyResp.Split(",")
        ' Same serial field and trim characters as UpdateSensorSN.
        Dim rtnSNStr As String = retStr(2).Trim(deleChar)
        Dim ret2 As Integer = String.Compare(rtnSNStr, updateExternalSN)

        ' Both the date and the serial must match. Otherwise the saved data set is written
        ' back and False is returned.
        If ret = 0 AndAlso ret2 = 0 Then
            Return True
        Else
            ' Restore the original cal data.
            Me.WriteSensorUserCalData(savedCalData)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads totalNoOfFlashPages blocks of 512 bytes, each fetched as 8 packets of 65 bytes
    ''' with the first 64 kept. Each block becomes one line "index,XX XX ..." of 512 upper-case
    ''' hex bytes, e.g. "3,1F 00 ...", the format WriteCalData expects.
    ''' </summary>
    Protected Friend Function ReadCalData(ByVal totalNoOfFlashPages As Integer) As List(Of String)
        Dim tempStr As [String] = ""
        Dim rdLine As [String] = ""
        Dim sensorcalData As Object = New List(Of String)
        Dim tempByte As Byte()
        Dim readByte As Byte()
        Dim totalByteSize As Integer = 512

        tempByte = New Byte(64) {}
        readByte = New Byte(totalByteSize - 1) {}
        Dim i As Integer
        Dim resp As Integer

        Try
            SendQueryCommand("READCAL\n", tempStr)
            ' Unlike the write path, the READCAL reply must equal OK exactly.
            If (tempStr <> "OK") Then
                Throw New InstrumentException("Sensor is not return correct response. Operation aborted.")
            End If

            Dim m As Integer = 0
            resp = 0
            Dim count2 As Integer
            For i = 0 To totalNoOfFlashPages - 1
                For count2 = 0 To 7
                    ' One R request per 64-byte packet.
                    SendWriteCommand("R\n\0")
                    System.Threading.Thread.Sleep(50)

                    ' The packet is binary, so the termination character is turned off; a data
                    ' byte of that value then cannot end the read.
                    Me.SuppressEndEnabled = True
                    Me.TerminationCharacterEnabled = False
                    SendReadByte(65, tempByte)
                    If (tempByte.Length <> 65) Then
                        Throw New InstrumentException("Read cal not return correct package size. Operation aborted.")
                    End If
                    ' Restored before the next command, which is text again.
                    Me.SuppressEndEnabled = False
                    Me.TerminationCharacterEnabled = True
                    ' The 65th byte is dropped; only 64 bytes per packet go into the block.
                    Array.Resize(tempByte, tempByte.Length - 1)

                    m = 0
                    While m <= 63
                        ' resp runs 0 to 511 over the 8 packets and is reset for each block.
                        readByte(resp) = tempByte(m)
                        resp = resp + 1
                        m = m + 1
                    End While
                    Array.Clear(tempByte, 0, tempByte.Length)
                Next
                Dim j As Integer
                For j = 0 To readByte.Length - 1
                    If (j = 0) Then
                        rdLine = i.ToString + "," + readByte(j).ToString("X2")
                    Else
                        rdLine = rdLine + " " + readByte(j).ToString("X2")
                    End If
                Next j
                ' The line index is the block number i, starting at 0.
                sensorcalData.Add(rdLine)
                resp = 0
            Next i
        Catch ex As Exception
            Throw New InstrumentException("Failed to read cal data ", ex)
        End Try
        Return DirectCast(sensorcalData, List(Of String))
    End Function

    ''' <summary>
    ''' Opens through the base with the IDN and OPC queries as requested. It skips the START
    ''' sequence and the session flag used by OpenSession.
    ''' </summary>
    Protected Sub OpenSessionUSBSensorBase(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
    End Sub

    ''' <summary>
    ''' Retrieves the instrument identity information.
    ''' </summary>
    ''' <remarks>This function assumes that the instrument session is open.</remarks>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' response is ByRef and ends holding the raw IDN reply.
        Dim retStr As String()
        Dim deleChar As Char()

        Try
            ' A timeout on START is ignored here, as on the first START in OpenSession.
            Try
                'start sequence must be issued each time
                Query("START\n", response)
            Catch timeoutEx As InstrumentTimeoutException
            End Try

            ' do a query instead of open session
            Query("IDN?\n", response)

            Try
                ' Fills Manufacturer, ModelNumber, SerialNumber and Version from the reply.
                ParseIDNResponse(response, Me.Manufacturer, Me.ModelNumber, Me.SerialNumber, Me.Version)

                ' for the known models the version is taken from the IDN response
                Select Case Me.ModelNumber
                    ' For these models Version is replaced by the fifth comma-separated field;
                    ' other models keep the parsed version.
                    Case "MA24105A", "MA24106A", "MA24108A", "MA24126A", "MA24118A", "SC8268", "NI USB-5680", "NI USB-5681"
                        deleChar = New Char(2) {}
                        deleChar(0) = " "
                        deleChar(1) = "/"
                        deleChar(2) = Chr(34)
                        retStr = response.Split(",")
                        ' A reply with fewer than five fields throws here and is reported as a
                        ' parse failure.
                        Me.Version = retStr(4).Trim(deleChar)
                    Case Else
                        Return
                End Select

            Catch parseEx As Exception
                Throw New InstrumentException("Failed to parse IDN response", "*IDN?", parseEx)
            End Try

        Catch ex As Exception
            ' Every failure, parse failures included, reaches the caller wrapped in this
            ' exception.
            Throw New Rendalor.Instrument.InstrumentException("Failed to query MA24100x sensor identity.", ex)
        End Try
    End Sub

#End Region

End Class
