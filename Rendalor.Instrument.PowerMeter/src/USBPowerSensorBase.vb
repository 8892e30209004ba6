' Drives a USB power sensor over the session inherited from InstrumentObject by exchanging short
' text commands and replies. Each setter writes one command and then reads one reply through
' IsResponseOK, which must start with "OK"; each getter writes a query and parses the single reply
' it reads back. Calibration data is handled as text lines of the form "index,HH HH ..." holding
' 512 hex bytes each, moved in 512-byte blocks and checked with an Adler-32 style checksum
' computed on this side and compared against the sensor. The nested enums supply the integers that
' go into the commands, and derived classes must implement UpdateSensorCalDateInfo. Failures are
' reported as InstrumentException, often wrapping the underlying exception.
Imports Rendalor.Instrument
Imports System.Runtime.InteropServices

<Serializable()> Public MustInherit Class USBSensor_Base
    Inherits InstrumentObject
    Implements IUSBSensor

    ''' <summary>
    ''' Builds the sensor from an interface type and an address; all setup is left to the base
    ''' class.
    ''' </summary>
    Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.new(interfaceType, address)
    End Sub

    ''' <summary>
    ''' Builds the sensor from a single resource name; all setup is left to the base class.
    ''' </summary>
    Sub New(ByVal resourceName As String)
        MyBase.new(resourceName)
    End Sub

    ''' <summary>
    ''' Passes straight through to the base session setup, keeping its defaults of a 60000 timeout
    ''' and both device queries enabled.
    ''' </summary>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
    End Sub


    ''' <summary>
    ''' Visual Basic has no escape sequences, so "\n" in this and every other command string is sent
    ''' as the two characters backslash and n, not as a line feed.
    ''' </summary>
    Public Overrides Sub Reset()
        Me.Write("RST\n")
        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to reset sensor")
        End If


    End Sub
    ''' <summary>
    ''' Fixed at 500 here; derived classes may override it.
    ''' </summary>
    Public Overridable ReadOnly Property STANDARD_COMMAND_DELAY As Integer
        Get
            Return 500
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string without querying the sensor.
    ''' </summary>
    Public Overrides Function GetOptions() As String
        Return ""
    End Function


    ''' <summary>
    ''' Takes the first comma-separated field of the PWR? reply. With no comma, the whole reply is
    ''' used, so "1.25" gives 1.25. Any I/O or parse error is rethrown with the raw reply attached.
    ''' </summary>
    Public Overridable Function GetForwardChannelReading() As Decimal
        Dim mReadBack As String = String.Empty

        Try
            Me.Write("PWR?\n")
            Me.Read(mReadBack)
            Dim vals() As String = Split(mReadBack, ",")
            Dim pwr As Decimal = ConvertStringToDecimal(vals(0).Trim())
            Return pwr
        Catch ex As Exception
            Throw New InstrumentException("Failed to get forward channel reading: " & mReadBack, ex)
        End Try

    End Function


    ''' <summary>
    ''' Parses every line into a 512x512 byte table, then announces the total byte count with
    ''' LOADFACCAL or LOADCAL. It checks for READY and sends each row as a 512-byte block, expecting
    ''' OK after each one. Finally it sends the running checksum with PERFORM_CRC. Any failure in
    ''' any step is wrapped in one "Failed to write cal data" exception.
    ''' </summary>
    Private Function WriteSensorCalData(ByVal calData As List(Of String), ByVal calDataType As CalDataType) As Boolean

        Dim readBack As String = ""
        Dim line As String = ""
        Dim rowIndex As Integer = 0
        Dim lineIndex As Integer = 0
        Dim elementsLength
        Dim rowLen As Integer
        ' Holds at most 512 lines of 512 bytes; a 513th line raises an index error that the outer
        ' Catch wraps.
        Dim byteArr(,) As Byte = New Byte(511, 511) {}
        ' s1 and s2 are the two Adler-32 style sums, starting at 1 and 0. They carry across rows,
        ' so the final crc covers every byte of every row in order.
        Dim s1 As UInt32 = 1
        Dim s2 As UInt32 = CType(0, UInt32)
        Dim crc As UInt32 = 0

        Try
            For Each line In calData
                ' Re-reads the line by position; lineIndex tracks the same line the For Each is
                ' on.
                line = calData(lineIndex)
                Dim elements() As String
                Dim calArr() As String
                Dim NewLineValue As String = ""
                Dim rawVal As Byte
                If line.Contains(",") Then
                    ' Only the text after the first comma is kept; the leading field, the row
                    ' index written by ReadSensorCalData, is ignored.
                    calArr = line.Split(Char.Parse(","))
                    NewLineValue = calArr(1)
                Else
                    Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
                End If

                ' Tokens must be separated by single spaces. A doubled space yields an empty
                ' token, which changes the count or fails hex parsing.
                elements = NewLineValue.Split(Char.Parse(" "))
                elementsLength = elements.Length
                If elementsLength <> 512 Then
                    Throw New InstrumentException("Data line contained invalid elements length. ")
                End If

                lineIndex += 1
                rowIndex = lineIndex - 1
                For valIndex As Integer = 0 To elementsLength - 1
                    ' Each token is parsed as base 16, so "FF" becomes 255. A non-hex token throws
                    ' a FormatException that the outer Catch wraps.
                    rawVal = Convert.ToByte(elements(valIndex), 16)
                    byteArr(rowIndex, valIndex) = rawVal
                    ' rowLen counts bytes, not rows: three lines give 3 x 512 = 1536, the number
                    ' sent in the load command.
                    rowLen += 1
                Next

                '' 512 bytes done
                '' send loadcal


            Next

            ' FACTORY selects LOADFACCAL and USER selects LOADCAL; both carry the same byte count.
            Select Case calDataType
                Case CalDataType.FACTORY
                    SendQueryCommand("LOADFACCAL " & rowLen.ToString() & "\n", readBack)
                Case CalDataType.USER
                    SendQueryCommand("LOADCAL " & rowLen.ToString() & "\n", readBack)
                Case Else
                    Throw New InstrumentException("Unknown cal data type. Operation aborted.")
            End Select
            
            If Not readBack.Contains("OK") Then
                Throw New InstrumentException("Sensor returned incorrect response. Operation aborted.")
            End If

            SendQueryCommand("READY?\n", readBack)
            If Not readBack.Contains("READY") Then
                Throw New InstrumentException("Sensor out of syncronization. Operation aborted.")
            End If

            ' Rows are sent in the same order the lines were read, and the checksum is accumulated
            ' over each block right after it is sent.
            For rowIndx As Integer = 0 To lineIndex - 1
                Dim buff() As Byte = New Byte(511) {}
                Dim colIndx As Integer = 0
                ''copy data from byteArr
                For colIndx = 0 To 511
                    buff(colIndx) = byteArr(rowIndx, colIndx)
                Next
               
                SendWriteByte(buff, 0, 512)
                For colIndx = 0 To 511
                    ' Both sums are kept modulo 65521. For a single byte 0x01, s1 becomes 2 and s2
                    ' becomes 2, giving crc = (2 << 16) Or 2 = 131074.
                    s1 = CType(CType((s1 + CType(buff(colIndx), UInt32)), UInt32) Mod 65521, UInt32)
                    s2 = CType(CType((s2 + s1), UInt32) Mod 65521, UInt32)
                Next

                crc = (s2 << 16) Or s1


                ' Each 512-byte block must be acknowledged with OK before the next block is copied
                ' and sent.
                If Not Me.IsResponseOK() Then
                    Throw New InstrumentException("Flash Write Failed, Sensor returned incorrect response.  Operation aborted.")
                End If

                Array.Clear(buff, 0, 512)
            Next

            ' The checksum goes out in decimal, and the reply must equal "PERFORM_CRC_OK" exactly
            ' rather than merely contain it.
            SendQueryCommand("PERFORM_CRC " & crc.ToString() & "\n", readBack)
            If Not readBack = "PERFORM_CRC_OK" Then
                Throw New InstrumentException("Sensor Failed Checksum check. Operation aborted.")
            End If

            SendQueryCommand("READY?\n", readBack)
            If Not readBack.Contains("READY") Then
                Throw New InstrumentException("Sensor out of synchronization.  Operation aborted.")
            End If

        Catch ex As Exception
            Throw New InstrumentException("Failed to write cal data ", ex)
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Starts a read session with READCAL and asks READCAL_SIZE? for the number of 512-byte blocks.
    ''' Each block is fetched after a READY? and folded into the checksum. The sensor's PERFORM_CRC
    ''' value must match before READCAL_DONE closes the session. The output lines use the same
    ''' "index,HH HH ..." format that WriteSensorCalData parses.
    ''' </summary>
    Public Overridable Function ReadSensorCalData() As List(Of String) Implements IUSBSensor.ReadSensorCalData

        Dim s1 As UInt32 = 1
        Dim s2 As UInt32 = CType(0, UInt32)
        Dim crc As UInt32 = 0
        Dim readBack As String = ""
        Dim calSize As Integer = 0
        Dim calDataLine As String = ""
        Dim byteArr(512) As Byte
        Dim calDataList As New List(Of String)

        Try
            SendQueryCommand("READCAL\n", readBack)
            If Not readBack = "OK" Then
                Throw New InstrumentException("Sensor is not return correct response. Operation aborted.")
            End If

            SendQueryCommand("READCAL_SIZE?\n", readBack)
            ' A non-numeric size reply throws here and is wrapped by the outer Catch. A size of
            ' zero skips the loop and returns an empty list once the closing checks pass.
            calSize = Convert.ToInt32(readBack)

            For i As Integer = 0 To calSize - 1
                Me.Write("READY?\n")
                Me.SendReadByte(512, byteArr)
                ' Rejects any block whose length is not exactly 512 bytes.
                If byteArr.Length <> 512 Then
                    Throw New InstrumentException("Read cal not return correct package size. Operation aborted.")
                End If

                For idx As Integer = 0 To 511
                    s1 = CType(CType((s1 + CType(byteArr(idx), UInt32)), UInt32) Mod 65521, UInt32)
                    s2 = CType(CType((s2 + s1), UInt32) Mod 65521, UInt32)
                Next

                crc = (s2 << 16) Or s1

                ' Formats block i as its index, a comma, then space-separated two-digit uppercase
                ' hex bytes. For example, block 0 starting with 0x0A, 0xFF becomes "0,0A FF ...".
                For validx As Integer = 0 To byteArr.Length - 1
                    If validx = 0 Then
                        calDataLine = i.ToString() & "," & byteArr(validx).ToString("X2")
                    Else
                        calDataLine = calDataLine & " " & byteArr(validx).ToString("X2")
                    End If
                Next

                calDataList.Add(calDataLine)
                Array.Clear(byteArr, 0, byteArr.Length)
            Next

            SendQueryCommand("PERFORM_CRC\n", readBack)
            ' The sensor's checksum is parsed as a signed 32-bit integer, so a reply above
            ' 2147483647 fails parsing and is wrapped.
            Dim readCRC As Integer = Convert.ToInt32(readBack)

            ' Writing the Int32 to unmanaged memory and reading it back as UInt32 reinterprets its
            ' bits, so a reply of "-1" becomes 4294967295 before the comparison.
            Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(Marshal.SizeOf(readCRC))

            System.Runtime.InteropServices.Marshal.StructureToPtr(readCRC, ptr, False)
            Dim convertedCRC As UInteger = CType(Marshal.PtrToStructure(ptr, GetType(UInt32)), UInteger)
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr)

            If convertedCRC <> crc Then
                Throw New InstrumentException("Sensor Failed Checksum check. Operation aborted.")
            End If

            SendQueryCommand("READCAL_DONE\n", readBack)

            If Not readBack = "OK" Then
                Throw New InstrumentException("READCAL_DONE did not return OK. Operation aborted.")
            End If

        Catch ex As Exception
            Throw New InstrumentException("Failed to read cal data ", ex)
        End Try


        Return CType(calDataList, List(Of String))


    End Function

    ''' <summary>
    ''' Parses the whole PWR? reply as one value, unlike the forward and reverse readers that split
    ''' on commas. The Write and Read calls sit outside the Try, so I/O errors reach the caller
    ''' unwrapped.
    ''' </summary>
    Public Overridable Function GetChannelReading() As Decimal Implements IUSBSensor.GetChannelReading

        Me.Write("PWR?\n")
        Dim mRetVal As Decimal
        Dim mReadBack As String = ""
        Me.Read(mReadBack)

        Try
            mRetVal = ConvertStringToDecimal(mReadBack)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get channel reading: " & mReadBack, ex)
        End Try

        Return mRetVal

    End Function

    ''' <summary>
    ''' The part name is matched case-insensitively. "FIRMWARE" or "FW" returns the base class
    ''' Version without talking to the sensor, while "FPGA" sends IDNFPGA? and returns the trimmed
    ''' reply. A Nothing argument fails on ToUpper.
    ''' </summary>
    Public Function GetDeviceInfo(ByVal partDescription As String) As String Implements IUSBSensor.GetDeviceInfo
        Dim deviceInfo As String = String.Empty

        If partDescription.ToUpper() = "FIRMWARE" Or partDescription.ToUpper() = "FW" Then
            Return MyBase.Version
        End If

        If partDescription.ToUpper() = "FPGA" Then
            Write("IDNFPGA?\n")
            Read(deviceInfo)
            Return deviceInfo.Trim()
        End If

        Throw New InstrumentException("Unsupported part (" & partDescription & ").")

    End Function

    ''' <summary>
    ''' Sends TRGIMM and returns the reply parsed as a decimal. Only the parse is wrapped; I/O
    ''' errors reach the caller unchanged.
    ''' </summary>
    Public Overridable Function TriggerImmediate() As Decimal Implements IUSBSensor.TriggerImmediate
        Dim mRetVal As Decimal

        Me.Write("TRGIMM\n")
        Dim mReadBack As String = ""
        Me.Read(mReadBack)

        Try
            mRetVal = ConvertStringToDecimal(mReadBack)
        Catch ex As Exception
            Throw New InstrumentException("Failed to trigger immediate: " & mReadBack, ex)
        End Try

        Return mRetVal

    End Function

    ''' <summary>
    ''' Fills the four ByRef values from a GATEVALUES? reply such as "1.5,3.2,0.8,3.3" and returns
    ''' True. Any other outcome throws, so False is never returned, and the -999 defaults survive
    ''' only when an exception occurs.
    ''' </summary>
    Public Overridable Function GetGatePowers(Optional ByRef avgPower As Double = -999, _
    Optional ByRef peakPower As Double = -999, Optional ByRef minPower As Double = -999, _
    Optional ByRef crestPower As Double = -999) As Boolean Implements IUSBSensor.GetGatePowers

        Write("GATEVALUES?\n")
        Dim mgetStr As String = ""
        Read(mgetStr)

        ' A reply beginning with lowercase "e" is treated as a sensor error. An empty reply makes
        ' Substring throw before this test runs.
        If mgetStr.Substring(0, 1) = "e" Then
            Throw New InstrumentException("Failed to get Gate Power (Response error)")
        Else

            Dim tmpString() As String = Split(mgetStr, ",")
            ' An upper bound of 3 means exactly four fields; each is parsed with the invariant
            ' culture, so the decimal separator must be a period.
            If tmpString.GetUpperBound(0) = 3 Then
                avgPower = Convert.ToDouble(tmpString(0), System.Globalization.CultureInfo.InvariantCulture)
                peakPower = Convert.ToDouble(tmpString(1), System.Globalization.CultureInfo.InvariantCulture)
                minPower = Convert.ToDouble(tmpString(2), System.Globalization.CultureInfo.InvariantCulture)
                crestPower = Convert.ToDouble(tmpString(3), System.Globalization.CultureInfo.InvariantCulture)

                Return True
            Else
                Throw New InstrumentException("Failed to get Gate Power (Invalid number of return values)")
            End If
        End If


    End Function

    Public Overridable Function GetDetectorVoltage(ByVal detectorType As DetectorPowerSetting) As Double Implements IUSBSensor.GetDetectorVoltage


        Dim mVoltage As Double
        Dim mDetectorDescriptor As String = String.Empty

        ' HIGH, MEDIUM and LOW map to MA, MB and MC. Any other value leaves the descriptor empty,
        ' and that empty string is what QueryDouble receives.
        Select Case detectorType
            Case DetectorPowerSetting.HIGH
                mDetectorDescriptor = "MA\n"
            Case DetectorPowerSetting.MEDIUM
                mDetectorDescriptor = "MB\n"
            Case DetectorPowerSetting.LOW
                mDetectorDescriptor = "MC\n"
        End Select

        QueryDouble(mDetectorDescriptor, mVoltage)

        Return mVoltage

    End Function

    Public Overridable Function GetDetectorRange() As DetectorRangeSetting Implements IUSBSensor.GetDetectorRange
        Dim mRetVal As DetectorRangeSetting
        Dim mReadBack As String = ""

        Me.Write("SETRNG?\n")
        Me.Read(mReadBack)

        Try
            ' The reply is converted with CInt and cast to the enum with no range check, so a
            ' value outside 1 to 3 is returned as is.
            Dim range As Integer = CInt(mReadBack)
            mRetVal = DirectCast(range, DetectorRangeSetting)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get detector range: " & mReadBack, ex)
        End Try

        Return mRetVal

    End Function

    Public Overridable Function GetSensorTemperature() As Double Implements IUSBSensor.GetSensorTemperature

        Dim mTemp As Double
        QueryDouble("TMP?\n", mTemp)

        Return mTemp

    End Function

    Public Overridable Function GetCalFactorFreq() As Long Implements IUSBSensor.GetCalFactorFreq
        Dim mFrequency As Double

        ' The sensor reports gigahertz, so a reply of 2.45 becomes 2450000000 Hz, rounded to the
        ' nearest whole number by the Long conversion.
        QueryDouble("FREQ?\n", mFrequency)
        mFrequency *= 1000000000
        Return CType(mFrequency, Long)

    End Function

    Public Overridable Function ReadSensorBuffer() As String Implements IUSBSensor.ReadSensorBuffer
        Dim mReadBuffer As String = ""

        ' Trims the reply only when it is non-empty and returns it unparsed.
        Me.Write("RDBUF\n")
        Me.Read(mReadBuffer)
        If mReadBuffer <> "" Then mReadBuffer = mReadBuffer.Trim()

        Return mReadBuffer
    End Function

    Public Overridable Function ReadSensorBuffer(ByVal numOfAveraging As Integer) As String Implements IUSBSensor.ReadSensorBuffer
        Dim mReadBuffer As String = ""

        Me.Write("RDBUF\n")

        ' The loop runs from 0 to numOfAveraging inclusive, so 3 performs four reads. Only the
        ' last reply is kept and returned.
        For x As Integer = 0 To numOfAveraging
            Me.Read(mReadBuffer)
        Next

        If mReadBuffer <> "" Then mReadBuffer = mReadBuffer.Trim()
        Return mReadBuffer

    End Function

    Public Overridable Function GetReverseChannelReading() As Decimal
        Dim mReadBack As String = String.Empty

        Try
            Me.Write("PWR?\n")
            Me.Read(mReadBack)
            Dim vals() As String = Split(mReadBack, ",")
            ' Takes the second comma-separated field of the PWR? reply; with no comma the index
            ' error is rethrown as the reverse-reading failure.
            Dim pwr As Decimal = ConvertStringToDecimal(vals(1).Trim())
            Return pwr
        Catch ex As Exception
            Throw New InstrumentException("Failed to get reverse channel reading: " & mReadBack, ex)
        End Try

    End Function


    ''' <summary>
    ''' Sends the averaging type first and the count second. If the type is not acknowledged, the
    ''' count is never sent. Enum values go out as integers, so REPEAT gives "AVGTYP 1".
    ''' </summary>
    Public Overridable Sub SetAveraging(ByVal avgType As AveragingType, ByVal avgValue As Integer) Implements IUSBSensor.SetAveraging

        Me.Write("AVGTYP " & CType(avgType, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set averaging type " & avgType.ToString())
        End If

        Me.Write("AVGCNT " & CStr(avgValue) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set averaging count to " & avgValue.ToString())
        End If

    End Sub


    Public Overridable Sub SetDetectorRange(ByVal powerRange As DetectorRangeSetting) Implements IUSBSensor.SetDetectorRange

        ' The range goes out as its integer value, for example Range2 gives "SETRNG 2".
        Dim mCmd As String = "SETRNG " & CType(powerRange, Integer).ToString() & "\n"

        Me.Write(mCmd)

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set detector range to " & powerRange.ToString())
        End If

    End Sub

    Public Overridable Sub SetCalFactorFreq(ByVal frequencyInHz As Long) Implements IUSBSensor.SetCalFactorFreq
        Dim freqInGHz As Double

        ' 2450000000 Hz is sent as 2.45, formatted with the invariant culture.
        freqInGHz = frequencyInHz / 1000000000.0
        Me.Write("FREQ " & freqInGHz.ToString(System.Globalization.CultureInfo.InvariantCulture) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set CF frequency to " & CStr(frequencyInHz) & " Hz")
        End If

    End Sub

    ''' <summary>
    ''' Sends ZERO and requires an OK reply.
    ''' </summary>
    Public Overridable Sub Zero() Implements IUSBSensor.Zero

        Me.Write("ZERO\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to zero power sensor")
        End If

    End Sub

    ''' <summary>
    ''' The mode goes out as its integer, for example SCOPE gives "CHMOD 2".
    ''' </summary>
    Public Overridable Sub SetOperationMode(ByVal operationMode As OperationMode) Implements IUSBSensor.SetOperationMode

        Write("CHMOD " & CType(operationMode, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Operation Mode")
        End If


    End Sub

    Public Overridable Sub SetTriggerArmingState(ByVal armType As ArmType) Implements IUSBSensor.SetTriggerArmingState

        Me.Write("TRGARMTYP " & CType(armType, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Trigger Arm State")
        End If

    End Sub

    Public Overridable Sub SetTriggerDelay(ByVal delayInMilliSec As Double) Implements IUSBSensor.SetTriggerDelay

        ' The Double is turned into text by string concatenation, which follows the current
        ' culture; this differs from SetCalFactorFreq, which formats with the invariant culture.
        Me.Write("TRGDLY " & CType(delayInMilliSec, Double) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Trigger Delay")
        End If

    End Sub

    Public Overridable Sub SetTriggerEdge(ByVal edgeType As Integer) Implements IUSBSensor.SetTriggerEdge

        Me.Write("TRGEDG " & CType(edgeType, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Trigger Edge Type")
        End If

    End Sub

    Public Overridable Sub SetTriggerLevel(ByVal level As Double) Implements IUSBSensor.SetTriggerLevel

        Me.Write("TRGLVL " & CType(level, Double) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Trigger Level")
        End If

    End Sub

    Public Overridable Sub SetTriggerSource(ByVal source As TriggerSource) Implements IUSBSensor.SetTriggerSource

        Me.Write("TRGSRC " & CType(source, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to Set Trigger Source")
        End If

    End Sub

    Public Overridable Sub SetAutoAveragingMode(ByVal autoAvgMode As AutoAveragingMode) Implements IUSBSensor.SetAutoAveragingMode

        Me.Write("AUTOAVG " + CType(autoAvgMode, Integer).ToString() + "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Auto Averaging Mode to " & CType(autoAvgMode, Integer))
        End If

    End Sub

    Public Overridable Sub SetAutoAveragingResolution(ByVal avgRes As AveragingResolution) Implements IUSBSensor.SetAutoAveragingResolution

        Me.Write("AUTOAVGRES " + CType(avgRes, Integer).ToString() + "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Auto Averaging Resolution to " & CType(avgRes, Integer))
        End If

    End Sub


    ''' <summary>
    ''' True sends "GENABLE 1" and False sends "GENABLE 0", each followed by the OK check.
    ''' </summary>
    Public Overridable Sub SetGateEnable(ByVal enable As Boolean) Implements IUSBSensor.SetGateEnable

        If enable = True Then
            Me.Write("GENABLE 1\n")
        Else
            Me.Write("GENABLE 0\n")
        End If

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Gate Enable")
        End If

    End Sub

    ''' <summary>
    ''' Sends the four values as comma-separated text without validation; any argument left out is
    ''' sent as the literal "*".
    ''' </summary>
    Public Overridable Sub SetGateParameters(Optional ByVal gateStart As String = "*", _
    Optional ByVal gateEnd As String = "*", Optional ByVal fenceStart As String = "*", _
    Optional ByVal fenceEnd As String = "*") Implements IUSBSensor.SetGateParameters

        Me.Write("GATEPARAMS " & gateStart & "," & gateEnd & "," & fenceStart & "," & fenceEnd & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Gate parameters")
        End If

    End Sub

    ''' <summary>
    ''' Sends capture time and point count as comma-separated text; an omitted argument is sent as
    ''' the literal "*".
    ''' </summary>
    Public Overridable Sub SetScopeParameters(Optional ByVal captureTime As String = "*", _
    Optional ByVal numOfPoints As String = "*") Implements IUSBSensor.SetScopeParameters

        Me.Write("SCOPEPARAMS " & captureTime & "," & numOfPoints & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Scope parameters")
        End If

    End Sub

    Public Overridable Sub SetTriggerNoiseImmunityFactor(ByVal noise As Integer) Implements IUSBSensor.SetTriggerNoiseImmunityFactor

        Me.Write("TRGNOISE " & CType(noise, Integer) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Trigger Noise Immunity factor")
        End If

    End Sub

    ''' <summary>
    ''' Parses the reply with the invariant culture and round-trips it through Decimal before
    ''' returning a Double. A value outside Decimal's range throws inside the Try and is wrapped.
    ''' </summary>
    Public Overridable Function GetCwDutyCycle() As Double Implements IUSBSensor.GetCwDutyCycle

        Dim mDutyCycle As Decimal
        Dim mReadBack As String = ""
        Me.Write("CWDUTY?\n")
        Me.Read(mReadBack)

        Try
            mDutyCycle = CType(Convert.ToDouble(mReadBack, System.Globalization.CultureInfo.InvariantCulture), Decimal)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get CW Duty Cycle: " & mReadBack, ex)
        End Try

        Return CType(mDutyCycle, Double)

    End Function


    Public Overridable Sub SetCwDutyCycle(ByVal dutyCycle As Double) Implements IUSBSensor.SetCwDutyCycle

        Me.Write("CWDUTY " & CStr(dutyCycle) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set CW Duty Cycle")
        End If
    End Sub


    Public Overridable Sub SetApertureTime(ByVal apertureTimeInMs As Double) Implements IUSBSensor.SetApertureTime

        Me.Write("CHAPERT " & CStr(apertureTimeInMs) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set Aperture time")
        End If

    End Sub

    Public Overridable Sub SetOffsetAveraging(ByVal avgValue As Integer) Implements IUSBSensor.SetOffsetAveraging

        Me.Write("EAVG " & CStr(avgValue) & "\n")

        If Not Me.IsResponseOK Then
            Throw New InstrumentException("Failed to set offset averaging")
        End If

    End Sub
    ''' <summary>
    ''' Reads one reply and compares its first two characters, uppercased, with "OK", so "ok" also
    ''' passes. A reply shorter than two characters throws instead of returning False. Every setter
    ''' here calls it exactly once after its single Write, keeping commands and replies paired.
    ''' </summary>
    Protected Overridable Function IsResponseOK() As Boolean

        Dim mReadBack As String = ""

        Me.Read(mReadBack)
        If mReadBack.Substring(0, 2).ToUpper = "OK" Then Return True
        Return False

    End Function

#Region "Interface IUSBSensor implementation"

    ''' <summary>
    ''' Writes factory calibration through the shared routine, which uses the LOADFACCAL command.
    ''' </summary>
    Public Overridable Function WriteSensorFactoryCalData(ByVal calData As List(Of String)) As Boolean Implements IUSBSensor.WriteSensorFactoryCalData

        Return WriteSensorCalData(calData, CalDataType.FACTORY)

    End Function
    ''' <summary>
    ''' Writes user calibration through the shared routine, which uses the LOADCAL command.
    ''' </summary>
    Public Overridable Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean Implements IUSBSensor.WriteSensorUserCalData

        Return WriteSensorCalData(calData, CalDataType.USER)

    End Function

    ''' <summary>
    ''' Has no implementation here; every concrete sensor class must supply it.
    ''' </summary>
    Public MustOverride Function UpdateSensorCalDateInfo(ByVal serialExternalSN As String, ByVal calDate As Date) As Boolean Implements IUSBSensor.UpdateSensorCalDateInfo
    

#End Region

#Region "----------- SensorEnums -----------"

    ''' <summary>
    ''' Chooses which load command WriteSensorCalData sends.
    ''' </summary>
    Public Enum CalDataType As Integer
        FACTORY = 0
        USER
    End Enum

    Public Enum ArmType As Integer
        AUTO_ARMED = 0
        SINGLE_ARMED
        MULTI_ARMED
        STANDBY
    End Enum

    Public Enum AutoAveragingMode As Integer
        _OFF = 0
        _ON
        AUTO_ONCE
    End Enum

    Public Enum AveragingResolution As Integer
        _1 = 0
        _0_1
        _0_01
    End Enum

    ''' <summary>
    ''' Numbering starts at 1; only these three values map to a detector query in
    ''' GetDetectorVoltage.
    ''' </summary>
    Public Enum DetectorPowerSetting As Integer
        HIGH = 1
        MEDIUM
        LOW
    End Enum

    ''' <summary>
    ''' These integers are sent with SETRNG and accepted back unchecked by GetDetectorRange.
    ''' </summary>
    Public Enum DetectorRangeSetting As Integer
        Range1 = 1
        Range2
        Range3
    End Enum

    Public Enum OperationMode As Integer
        CONTINUOUS_AVERAGE = 0
        TIME_SLOT
        SCOPE
        IDLE
    End Enum

    Public Enum TriggerSource As Integer
        CONTINUOUS = 0
        INTERNAL
        EXTERNAL
    End Enum

    Public Enum AveragingType As Integer
        MOVING = 0
        REPEAT
    End Enum


#End Region

End Class

''' <summary>
''' High is 0 and Low is 1 here, while DetectorPowerSetting numbers HIGH as 1, so the two sets of
''' values are not interchangeable.
''' </summary>
Public Class DetectorPowerType
    Public Const High As Integer = 0
    Public Const Low As Integer = 1
End Class
