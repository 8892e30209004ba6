Option Explicit On

Imports System.Text.RegularExpressions
Imports System.IO
Imports Rendalor.Instrument.SensorStream

#Region "Rendalor Power Sensor Class"

''' <summary>
''' Shared driver for the MA242xx/MA243xx sensors. The derived classes supply page size, date
''' byte count and frequency range to WriteCalDateToSensor. Here UpdateSensorCalDateInfo and
''' SetOperationMode throw NotSupportedException.
''' </summary>
<Serializable()> _
Public Class Rendalor_MA24200x
    Inherits USBSensor_Base

#Region "Sensor Info Byte DataSet Format"
    ''' <summary>
    ''' UpdateSensorSN rebuilds these four fields on every call, and LoadSensorInfoToFirmware
    ''' then sends them.
    ''' </summary>
    Private SensorInfoByteArray() As Byte
    Private TotalSensorInfoBytes As UInteger
    Private TotalSensorInfoBytesToSendToFirmware As UInteger
    Private SensorInfoSizeDictionary As Dictionary(Of SensorInfoByteOffset, UInteger)
#End Region

    Private model As String
    Private cFreqScale As Single = 1000000
    Private asciiNull As String = "" ' nothing to fill
    Private asciiZero As String = "0" ' 48 = fill front with zeros
    ''' <summary>
    ''' Written unpadded into the 1, 3 and 3 byte type, hardware and firmware fields. A longer
    ''' value makes Process_StringToAscii throw.
    ''' </summary>
    Private sensorType As String = "1"
    Private sensorHardwareRev As String = "001"
    Private sensorFirmwareRev As String = "001"
    Private cfrequencyList As List(Of Single)

#Region "Constructors/Destructor Methods"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Private Sensor Info Data class "
    ''' <summary>
    ''' Process_StringToAscii pads at the front for any mode other than InsertAtEnd, so
    ''' InsertNothing pads like InsertAtFront.
    ''' </summary>
    Private Enum InsertAsciiCharacterMode
        InsertNothing = 0
        InsertAtFront = 1
        InsertAtEnd = 2
    End Enum

    ''' <summary>
    ''' Byte offsets into SensorInfoByteArray. Each offset is the previous offset plus that
    ''' field's size in SensorInfoSizeDictionary, e.g. HwRev 1 + 3 = FWVer 4 and MfgYear 19 + 4
    ''' = SerialNum 23. Resizing a field means shifting every later offset.
    ''' </summary>
    Private Enum SensorInfoByteOffset
        'Minimum data required 
        SensorTypeOffset = 0
        HwRevOffset = 1
        FWVerOffset = 4
        MinFreqGHzOffset = 7
        MaxFreqGHzOffset = 11
        MfgDateOffset = 15
        MfgMonthOffset = 17
        MfgYearOffset = 19
        SerialNumOffset = 23 ' 16 char length
        ModelSerialNumOffset = 39 ' 16 char length
        ModelNumOffset = 55 ' 28 char length

        ''' <summary>
        ''' 55 + 28 = 83, the first byte after the fixed fields. This equals the sum of the
        ''' sizes added in UpdateSensorSN.
        ''' </summary>
        TotalFrequencyOffset = ModelNumOffset + 28

    End Enum

#End Region

#Region "Overriden PowerSensor_Base Methods"
    Public Overrides Sub SetOperationMode(ByVal operationMode As OperationMode)
        Throw New System.NotSupportedException("Unsupported method in MA24200x sensor. Please use the USB Sensor interface to access this method.")
    End Sub

    ''' <summary>
    ''' The range is checked before any command is sent, so an out-of-range value leaves the
    ''' sensor settings untouched.
    ''' </summary>
    Public Overrides Sub SetAveraging(ByVal avgType As AveragingType, ByVal avgValue As Integer)
        If avgValue < 1 Or _
           avgValue > 524288 Then Throw New InstrumentException("Averaging value must be a number between 1 to 524288", New System.ArgumentException("Avg Value: " & avgValue))

        ' In VB "\n" is a backslash and an n, not a newline, and the command goes out with
        ' those two characters. If setting the type fails, the count is not sent.
        Write("AVGTYP " & CInt(avgType) & "\n")
        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set averaging type " & avgType.ToString)
        End If

        'Set the averaging value
        Write("EAVG " & avgValue & "\n")
        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set averaging count to " & avgValue.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Retrieves the power measurement from the power meter.
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetChannelReading() As String
        ' The reply is read only after STANDARD_COMMAND_DELAY has passed.
        Write("PWR?\n")

        Threading.Thread.Sleep(STANDARD_COMMAND_DELAY)

        Dim readvalue As String = ""
        Read(readvalue)

        'return ONLY the sensor measurement value
        Return readvalue.Trim

    End Function
#End Region

#Region "Virtual methods"
    ''' <summary>
    ''' Order of steps: pack the new date, read and pack the sensor's current date, rewrite the
    ''' info header, then patch the last cal data line and write it. The date and serial are
    ''' read back at the end. If either differs, the saved list is written again and False is
    ''' returned.
    ''' </summary>
    Protected Overridable Function WriteCalDateToSensor(ByVal updateExternalSN As String,
                                           ByVal newCalDate As Date,
                                            ByVal calDateNumberOfByte As Integer,
                                            ByVal calPageSize As Integer,
                                            ByVal maxFreqInGHz As Single, ByVal minFreqInGHz As Single)
        'Get all the current cal data to a list of cal data strings
        Dim newCalDataList As List(Of String)
        Dim caldateInSaveData As Integer
        Dim calDateString As String
        Dim sensorModel As String
        Dim tempLineSepSplit() As String
        Dim newCalDataLine() As String
        Dim sensorModelSplit() As String
        Dim dataLineStartingPoint As Integer
        Dim currentCalDataList As List(Of String)
        Dim currentCalDate As Date
        Dim currentCalDateString As String
        Dim retNewCalDate As Date
        Dim count As Integer
        Dim retCurrentCalDate As Date
        Dim sendToSensorCalDateString As String
        Dim currentAsciiCalDate As String = ""

        ' Packing: day << 27, month << 23, (year - 2000) << 17, hour << 12, minute << 6,
        ' second in the low bits. Milliseconds are dropped. For example, 15 Mar 2024 10:30:45
        ' ORs to &H79B0A7AD before masking, and X8 gives "79B0A7AD", most significant byte
        ' first.
        Dim newCalDay As UInteger = CUInt(newCalDate.Day)
        Dim newCalMonth As UInteger = CUInt(newCalDate.Month)
        Dim newCalYear As UInteger = CUInt(newCalDate.Year)
        Dim newCalHour As UInteger = CUInt(newCalDate.Hour)
        Dim newCalMinute As UInteger = CUInt(newCalDate.Minute)
        Dim newCalSecond As UInteger = CUInt(newCalDate.Second)
        Dim bitshiftedNewVal As UInteger = 0

        Dim currentCalDay As UInteger
        Dim currentCalMonth As UInteger
        Dim currentCalYear As UInteger
        Dim currentCalHour As UInteger
        Dim currentCalMinute As UInteger
        Dim currentCalSecond As UInteger
        Dim currentShiftedVal As UInteger

        'millisecond is not in the 24200 interger calibration data
        'BitShift the data to matach the 32 bit interger calibration data
        bitshiftedNewVal = bitshiftedNewVal Or ((newCalDay << &H1B) And CalDataBitShift.DayMask)
        bitshiftedNewVal = bitshiftedNewVal Or ((newCalMonth << &H17) And CalDataBitShift.MonthMask)
        bitshiftedNewVal = bitshiftedNewVal Or ((newCalYear - 2000) << &H11 And CalDataBitShift.YearMask)
        bitshiftedNewVal = bitshiftedNewVal Or ((newCalHour << &HC) And CalDataBitShift.HourMask)
        bitshiftedNewVal = bitshiftedNewVal Or ((newCalMinute << 6) And CalDataBitShift.MinuteMask)
        bitshiftedNewVal = bitshiftedNewVal Or (newCalSecond And CalDataBitShift.SecondMask)
        'Get a string representation of the new cal date
        sendToSensorCalDateString = bitshiftedNewVal.ToString("X8")

        'Get the current cal date in sensor
        SendQueryCommand("CALDATE", currentAsciiCalDate)
        ' Date.Parse uses the current culture. A CALDATE reply it cannot parse throws
        ' FormatException before anything is written.
        currentCalDate = Date.Parse(currentAsciiCalDate)
        currentCalDay = CUInt(currentCalDate.Day)
        currentCalMonth = CUInt(currentCalDate.Month)
        currentCalYear = CUInt(currentCalDate.Year)
        currentCalHour = CUInt(currentCalDate.Hour)
        currentCalMinute = CUInt(currentCalDate.Minute)
        currentCalSecond = CUInt(currentCalDate.Second)
        ' Use the current cal year instead of the new cal year                                                                      
        currentShiftedVal = 0
        ' The current date is packed the same way so it can be found as hex text in the stored
        ' cal data line.
        currentShiftedVal = currentShiftedVal Or ((currentCalDay << &H1B) And CalDataBitShift.DayMask)
        currentShiftedVal = currentShiftedVal Or ((currentCalMonth << &H17) And CalDataBitShift.MonthMask)
        currentShiftedVal = currentShiftedVal Or ((currentCalYear - 2000) << &H11 And CalDataBitShift.YearMask)
        currentShiftedVal = currentShiftedVal Or ((currentCalHour << &HC) And CalDataBitShift.HourMask)
        currentShiftedVal = currentShiftedVal Or ((currentCalMinute << 6) And CalDataBitShift.MinuteMask)
        currentShiftedVal = currentShiftedVal Or (currentCalSecond And CalDataBitShift.SecondMask)
        ' Get the string to compare with the 24200 sting format because it is bigger endian cal data format
        currentAsciiCalDate = currentShiftedVal.ToString("X8")
        ' Bigger Endian Insert a space between every two chars from the back of the string value
        Dim k As Integer = 2
        ' This loop turns "79B0A7AD" into "79 B0 A7 AD ", with a trailing space. A match
        ' therefore needs at least one more byte token after the date in the line.
        While k <= currentAsciiCalDate.Length
            currentAsciiCalDate = currentAsciiCalDate.Insert(k, " ")
            k = k + 3
        End While

        Dim tempSn As String = ""
        Dim tempModelNo As String = ""
        Dim tempSensorModel As String = ""
        ' GetSensorInfo's ByRef order puts IDN field 1 in tempSensorModel, field 2 in
        ' tempModelNo and field 3 in tempSn. Field 3 becomes the module serial, and
        ' updateExternalSN replaces the serial. UpdateSensorSN returns True or throws, so a
        ' header failure stops the method before the cal data is touched.
        GetSensorInfo(tempSensorModel, tempModelNo, tempSn) ' Read all the info from the firmware
        UpdateSensorSN(updateExternalSN, tempSn, tempSensorModel, maxFreqInGHz, minFreqInGHz)

        ' Get the current 24200 cal data 
        currentCalDataList = New List(Of String)
        ' The copy made below keeps currentCalDataList unchanged for the rollback at the end.
        currentCalDataList = ReadSensorCalData()

        'Get current cal date
        newCalDataList = New List(Of String)(currentCalDataList)
        'get cal date
        calDateString = ""
        ' The last line holds the cal date, in the form "prefix,hexbyte hexbyte ...". An empty
        ' list throws here, and only the text between the first and second comma is used.
        caldateInSaveData = newCalDataList.Count - 1
        If newCalDataList(caldateInSaveData).Contains(",") Then
            tempLineSepSplit = newCalDataList(caldateInSaveData).Split(","c)
            calDateString = tempLineSepSplit(1)
        Else
            Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
        End If
        newCalDataLine = calDateString.Split(" "c)
        ' The byte list must hold exactly calPageSize tokens (512 for every derived class), or
        ' nothing is written.
        If Not newCalDataLine.Length = calPageSize Then
            Throw New InstrumentException("Data line contained invalid elements length. ")
        End If

        'Get the current 24200 cal data
        'Truncate the string up to the sno. & sensor model which should contain cal date from firmware
        ' and calibration point(s). 
        If newCalDataList(caldateInSaveData).Contains(currentAsciiCalDate) Then
            ' Ignore the current cal date in firmware file. Use only the new cal date in the passed in variable.
            sensorModel = newCalDataList(caldateInSaveData).Substring(0, newCalDataList(caldateInSaveData).IndexOf(currentAsciiCalDate)).Trim()
            ' IndexOf takes the first match. If the same hex run appears earlier in the line,
            ' the start position moves there.
            tempLineSepSplit = sensorModel.Split(","c)
        Else
            Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
        End If
        sensorModelSplit = tempLineSepSplit(1).Split(" "c)
        ' The number of byte tokens before the current date is the index where the new date
        ' starts. For example, "14,01 02 03 79 B0 ..." gives a start of 3.
        dataLineStartingPoint = sensorModelSplit.Length
        ' Four slots from the start index are set to "00", whatever calDateNumberOfByte is.
        ' The start plus 3 must stay below calPageSize.
        For count = dataLineStartingPoint To sensorModelSplit.Length + 3
            newCalDataLine(count) = "00"
        Next


        'Now replace all the fill items with provided informaiton
        Dim k1 As Integer = 0
        Dim tempNewCalVal As String = ""
        ' Two hex digits are taken per byte, so calDateNumberOfByte above 4 runs past the
        ' eight X8 digits and throws.
        For count = 0 To calDateNumberOfByte - 1
            tempNewCalVal = sendToSensorCalDateString.Substring(0, 2)
            newCalDataLine(dataLineStartingPoint + k1) = tempNewCalVal
            sendToSensorCalDateString = sendToSensorCalDateString.Substring(2)
            k1 = k1 + 1
        Next

        'Now we are ready to rebuild the data line
        Dim newDataLine As String = ""
        ' The rebuilt line starts with its list index (Count - 1) followed by a comma, not
        ' with the prefix read from the sensor.
        For count = 0 To newCalDataLine.Length - 1
            If count = 0 Then
                newDataLine = caldateInSaveData.ToString() & "," & newCalDataLine(count)
            Else
                newDataLine = newDataLine & " " & newCalDataLine(count)
            End If
        Next
        ' Success is judged by the read-back below, not by any result of the write call.
        newCalDataList(caldateInSaveData) = newDataLine
        'Write new cal date back to sensor
        WriteSensorUserCalData(newCalDataList)
        'Verify if new cal_date is successfully updated.
        SendQueryCommand("CALDATE", currentCalDateString)

        retCurrentCalDate = Date.Parse(currentCalDateString)
        ' CStr followed by Date.Parse drops sub-second parts, so the comparison with the
        ' sensor's date works at one-second resolution, like the packed value.
        retNewCalDate = Date.Parse(CStr(newCalDate))

        Dim compareCalDateVal As Integer = Date.Compare(retCurrentCalDate, retNewCalDate)

        Dim calDateVal As String = ""
        Dim delimiters() As Char = {" "c, "/"c, Chr(34)} ' Chr(34) = "
        Dim compareModelSnNoVal As Integer
        Dim strarray() As String

        SendQueryCommand("IDN?\n", calDateVal)
        strarray = calDateVal.Split(","c)

        ' IDN field 2 must equal updateExternalSN exactly, with case counted, for the update
        ' to be kept.
        sensorModel = strarray(2).Trim(delimiters)
        compareModelSnNoVal = String.Compare(sensorModel, updateExternalSN)

        ' Both checks must pass. Otherwise the saved cal data list is written back.
        If compareCalDateVal = 0 AndAlso compareModelSnNoVal = 0 Then
            Return True
        End If
        ' write the original content back to the device 
        WriteSensorUserCalData(currentCalDataList)
        Return False
    End Function
    ''' <summary>
    ''' Update the User_Info with the current Serial no. in the ModuleISN & UserInfo location in Firmmware.
    ''' </summary>
    ''' <param name="sn"></param>
    ''' <param name="modualNo"></param>
    ''' <param name="sensorModel"></param>
    ''' <param name="maxFreqInGHz"></param>
    ''' <param name="minFreqInGHz"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateSensorSN(ByVal sn As String, ByVal modualNo As String, ByVal sensorModel As String, ByVal maxFreqInGHz As Single, ByVal minFreqInGHz As Single) As Boolean
        Dim currentDate As Date = Date.Now
        ' Process_MfgDate needs exactly two '/' characters. The invariant culture keeps '/' as
        ' the date separator.
        Dim sensorMfgDate As String = currentDate.ToString("M/d/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        Dim sensorSerialNo As String = sn ' Pass in paramter
        Dim sensorModuleSerialNo As String = modualNo ' Pass in paramter
        Dim sensorModelNo As String = sensorModel.ToString()

        ' Update the UserInfo & ModuleISN in Firmware	
        'Step 1. Read the sensor info DataSet from the 24200 Firmware 
        SensorInfoSizeDictionary = New Dictionary(Of SensorInfoByteOffset, UInteger)
        ' Field sizes in bytes. They must agree with the spacing of the SensorInfoByteOffset
        ' values.
        With SensorInfoSizeDictionary
            'Minimum data required 
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.SensorTypeOffset, 1)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.HwRevOffset, 3)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.FWVerOffset, 3)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.MinFreqGHzOffset, 4)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.MaxFreqGHzOffset, 4)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.MfgDateOffset, 2)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.MfgMonthOffset, 2)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.MfgYearOffset, 4)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.SerialNumOffset, 16)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.ModelSerialNumOffset, 16)
            .Add(Rendalor_MA24200x.SensorInfoByteOffset.ModelNumOffset, 28)

            ' Full dataset filled. Add new dataset to above 
        End With
        ' count the existing sensor info bytes
        TotalSensorInfoBytes = 0
        For Each SensorInfoItemSize As KeyValuePair(Of SensorInfoByteOffset, UInteger) In SensorInfoSizeDictionary
            TotalSensorInfoBytes += SensorInfoItemSize.Value
        Next

        ' Incremented after the previous cal date is read from the firmware 
        TotalSensorInfoBytesToSendToFirmware = TotalSensorInfoBytes + 32

        ' The array is 83 + 32 = 115 bytes and starts zero-filled. The last 32 bytes and any
        ' unfilled field bytes are sent as zero.
        ReDim SensorInfoByteArray(0 To CInt(TotalSensorInfoBytesToSendToFirmware - 1))
        'Step 2. modify the readed Sensor info DataSet info by using binary array Convert approach 
        ' Process 24200 Sensor Info data 

        Process_StringToAscii(sensorType, SensorInfoByteOffset.SensorTypeOffset, InsertAsciiCharacterMode.InsertNothing, asciiNull)

        Process_StringToAscii(sensorHardwareRev, SensorInfoByteOffset.HwRevOffset, InsertAsciiCharacterMode.InsertNothing, asciiNull)
        Process_StringToAscii(sensorFirmwareRev, SensorInfoByteOffset.FWVerOffset, InsertAsciiCharacterMode.InsertNothing, asciiNull)
        ' Frequencies fill 4-character fields with leading zeros, e.g. 0.01 gives "0.01" and 8
        ' gives "0008". Text longer than four characters throws.
        Process_StringToAscii(minFreqInGHz.ToString(System.Globalization.CultureInfo.InvariantCulture), SensorInfoByteOffset.MinFreqGHzOffset, InsertAsciiCharacterMode.InsertAtFront, asciiZero)
        Process_StringToAscii(maxFreqInGHz.ToString(System.Globalization.CultureInfo.InvariantCulture), SensorInfoByteOffset.MaxFreqGHzOffset, InsertAsciiCharacterMode.InsertAtFront, asciiZero)
        Process_MfgDate(sensorMfgDate)
        ' The serial, module serial and model are left-aligned. Text longer than 16, 16 or 28
        ' characters throws.
        Process_StringToAscii(sensorSerialNo.ToString(), SensorInfoByteOffset.SerialNumOffset, InsertAsciiCharacterMode.InsertAtEnd, asciiNull)
        Process_StringToAscii(sensorModuleSerialNo.ToString(), SensorInfoByteOffset.ModelSerialNumOffset, InsertAsciiCharacterMode.InsertAtEnd, asciiNull)
        'Sensor Model is not part of the returned model number from the 24200 firmware  (but its is used in updating, and reading the calibration info to and from the firmware)
        Process_StringToAscii(sensorModelNo.ToString(), SensorInfoByteOffset.ModelNumOffset, InsertAsciiCharacterMode.InsertAtEnd, asciiNull)
        'Step 3  Download the sensor info DataSet into Firmware
        Return LoadSensorInfoToFirmware()

    End Function
    Private Function LoadSensorInfoToFirmware() As Boolean
        ' Protocol sequence: LOAD_CAL_HEADER must answer exactly "OK", then a 4-byte length is
        ' sent, then the header bytes. Each step must be acknowledged before the next.
        Try
            '  Do a check to ensure it doesn't exceed 512 bytes 
            If TotalSensorInfoBytesToSendToFirmware > 512 Then
                Throw New InstrumentException("LoadSensorInfoToFirmware() byte array > 512 bytes!")
            End If
            Dim response As String
            'Send the Command to notify of sensor info DataSet download
            response = ""
            SendQueryCommand("LOAD_CAL_HEADER", response)
            'Receive Response 
            If response <> "OK" Then
                Throw New InstrumentException("LoadSensorInfoToFirmware() load cal header response error!")
            End If

            ' BitConverter follows the host byte order. On a little-endian host, 115 goes out
            ' as 73 00 00 00.
            Dim SensorInfoByteSizeArray As Byte() = BitConverter.GetBytes(TotalSensorInfoBytesToSendToFirmware)
            ' Send the byte Data Response
            SendWriteByte(SensorInfoByteSizeArray, 0, 4)

            'Receive Response        
            If Not IsResponseOK() Then
                Throw New InstrumentException("LoadSensorInfoToFirmware() send byte size response error!")
            End If

            ' Send the Sensor Info Download DataSet;
            SendWriteByte(SensorInfoByteArray, 0, CInt(TotalSensorInfoBytesToSendToFirmware))
            ' recive the OK response from the Firmware
            If Not IsResponseOK() Then
                Throw New InstrumentException("LoadSensorInfoToFirmware() send sensor info response error!")
            End If

            Return True
        Catch ex As Exception
            ' Every failure, including the specific ones above, surfaces as this one message
            ' with no inner exception.
            Throw New InstrumentException("LoadSensorInfoToFirmware() exception!")
        End Try
    End Function
    Private Sub Process_MfgDate(ByVal tbMfgDate As String)
        ' 24200 Caldata
        Try
            ' The date is expected as month/day/year. Month and day are padded to two digits
            ' ("3" becomes "03") and the year to four.
            Dim DelimiterCount As Integer = Regex.Split(tbMfgDate, "/").Length - 1
            Dim TextStr As String
            Dim TextStrSeparated() As String
            If DelimiterCount = 2 Then
                TextStr = tbMfgDate
                TextStrSeparated = Regex.Split(TextStr, "/")
                TextStrSeparated(0) = TextStrSeparated(0).Trim
                TextStrSeparated(1) = TextStrSeparated(1).Trim
                TextStrSeparated(2) = TextStrSeparated(2).Trim
                ' Add Month
                Process_StringToAscii(TextStrSeparated(0), SensorInfoByteOffset.MfgMonthOffset, InsertAsciiCharacterMode.InsertAtFront, asciiZero)
                ' Add Day
                Process_StringToAscii(TextStrSeparated(1), SensorInfoByteOffset.MfgDateOffset, InsertAsciiCharacterMode.InsertAtFront, asciiZero)
                ' Add Year
                Process_StringToAscii(TextStrSeparated(2), SensorInfoByteOffset.MfgYearOffset, InsertAsciiCharacterMode.InsertAtFront, asciiZero)
            Else
                Throw New InstrumentException("Process_MfgDate() incorrect format")
            End If
        Catch ex As Exception
            Throw New InstrumentException("Process_MfgDate() exception!")
        End Try
    End Sub
    ''' <summary>
    ''' Writes TextStr as ASCII at the byte index given by Offset, padded to the field size.
    ''' Characters outside ASCII are encoded as '?'.
    ''' </summary>
    Private Sub Process_StringToAscii(ByVal TextStr As String, ByVal Offset As SensorInfoByteOffset, ByVal InsertCharMode As InsertAsciiCharacterMode, ByVal AsciiToAdd As String)
        Try

            Dim AsciiByteArray() As Byte
            If (TextStr.Length < SensorInfoSizeDictionary(Offset)) Then
                Dim StrLenDiff As Integer = Convert.ToInt32(SensorInfoSizeDictionary(Offset) - TextStr.Length)

                ' Insert the required ascii value at the last word in the input string
                If (InsertCharMode = InsertAsciiCharacterMode.InsertAtEnd) Then
                    For count As Integer = 0 To StrLenDiff - 1
                        TextStr = TextStr.Insert(TextStr.Length, AsciiToAdd.ToString) ' Insert end of string
                    Next
                Else ' Fill in front string Default or else
                    InsertCharMode = InsertAsciiCharacterMode.InsertAtFront
                    For count As Integer = 0 To StrLenDiff - 1
                        TextStr = TextStr.Insert(0, AsciiToAdd) ' Insert at front string
                    Next
                End If
            End If

            'Convert String to Ascii Format String
            AsciiByteArray = System.Text.ASCIIEncoding.ASCII.GetBytes(TextStr)
            ' replace the string value into byte array , return all Ascii Char array byte value
            If AsciiByteArray.Length <= SensorInfoSizeDictionary(Offset) Then
                ' The length is checked after padding, so only text that is still too long is
                ' rejected.
                For count As Integer = 0 To AsciiByteArray.Length - 1
                    ' convert String to Ascii array input defined in AsciiByteArray() variable. 
                    SensorInfoByteArray(Convert.ToUInt32(CType(Offset, Integer)) + count) = AsciiByteArray(count)
                Next
            Else
                Throw New InstrumentException("Process_StringToAscii() string too long: " & TextStr)
            End If

        Catch ex As Exception
            ' Any failure, including a bad offset or the length error, is reported only as
            ' this message.
            Throw New InstrumentException("Process_StringToAscii exception!")
        End Try
    End Sub
    Private Sub GetSensorInfo(ByRef model As String, ByRef serialNo As String, ByRef internalModulSerialNo As String)
        Dim idn As String = ""
        Dim delimiters() As Char = {" "c, "/"c, Chr(34)} ' Chr(34) = "
        SendQueryCommand("IDN?\n", idn)

        ' The IDN reply must have at least four comma-separated fields. Spaces, '/' and quotes
        ' are trimmed from each end.
        Dim strArray() As String = idn.Split(","c)
        model = strArray(1).Trim(delimiters)
        serialNo = strArray(2).Trim(delimiters)
        internalModulSerialNo = strArray(3).Trim(delimiters)
    End Sub
#End Region

#Region "Sensor Specific Methods"
    ''' <summary>
    ''' Overridden in the derived sensor classes.
    ''' </summary>
    ''' <param name="sensorExternalSN"></param>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean
        Throw New System.NotSupportedException("Unsupported method in MA24200x class.")
    End Function

    ''' <summary>
    ''' A leading "e" in the reply is removed before conversion. Convert.ToDecimal uses the
    ''' invariant culture, and an empty or non-numeric reply throws FormatException.
    ''' </summary>
    Overrides Function TriggerImmediate() As Decimal
        Write("TRGIMM\n")
        Dim value As Decimal
        Dim readValue As String = ""
        Read(readValue)
        If Left(readValue, 1) = "e" Then
            ' remove the leading character
            readValue = readValue.Substring(1)
        End If
        value = Convert.ToDecimal(readValue.ToString(), System.Globalization.CultureInfo.InvariantCulture)
        Return value
    End Function
#End Region

End Class

#Region "MA24208A Sensor"
''' <summary>
''' Supplies the MA24208A constants to WriteCalDateToSensor. The four classes below differ only
''' in frequency range.
''' </summary>
<Serializable()> _
Public Class Rendalor_MA24208A
    Inherits Rendalor_MA24200x

    ' Page size is defined by an driver implementation constant. It does not affect the firmware.
    Private Const CAL_PAGE_SIZE As Integer = 512

    ''' <summary>
    ''' Four bytes match the eight hex digits that X8 gives for the packed date.
    ''' </summary>
    Private Const CALDATE_NUM_BYTES As Integer = 4
    ''' <summary>
    ''' These are Double constants, narrowed to Single when passed. Each must print in at most
    ''' four characters.
    ''' </summary>
    Private Const MAX_FREQUENCY_IN_GHZ As Double = 8
    Private Const MIN_FREQUENCY_IN_GHZ As Double = 0.01

#Region "Constructors/Destructor Methods"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub


#End Region

#Region "Sensor Specific Methods"

    ''' <summary>
    ''' Updates the calibration date in the sensor. 
    ''' </summary>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks>Will update with the passed in 'calDate'.</remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

        Return MyBase.WriteCalDateToSensor(sensorExternalSN, calDate, CALDATE_NUM_BYTES, CAL_PAGE_SIZE, MAX_FREQUENCY_IN_GHZ, MIN_FREQUENCY_IN_GHZ)

    End Function
#End Region

End Class

#End Region

#Region "MA24218A Sensor"
<Serializable()>
Public Class Rendalor_MA24218A
    Inherits Rendalor_MA24200x

    ' Page size is defined by an driver implementation constant. It does not affect the firmware.
    Private Const CAL_PAGE_SIZE As Integer = 512

    Private Const CALDATE_NUM_BYTES As Integer = 4
    ''' <summary>
    ''' The maximum must print in at most four characters to fit its header field.
    ''' </summary>
    Private Const MAX_FREQUENCY_IN_GHZ As Single = 18
    Private Const MIN_FREQUENCY_IN_GHZ As Single = 0.01F

#Region "Constructors/Destructor Methods"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub


    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub


#End Region

#Region "Sensor Specific Methods"

    ''' <summary>
    ''' Updates the calibration date in the sensor. 
    ''' </summary>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks>Will update with the passed in 'calDate'.</remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

        Return MyBase.WriteCalDateToSensor(sensorExternalSN, calDate, CALDATE_NUM_BYTES, CAL_PAGE_SIZE, MAX_FREQUENCY_IN_GHZ, MIN_FREQUENCY_IN_GHZ)

    End Function
#End Region

End Class

#End Region

#Region "MA24330A Sensor"
<Serializable()> _
Public Class Rendalor_MA24330A
    Inherits Rendalor_MA24200x

    ' Page size is defined by an driver implementation constant. It does not affect the firmware.
    Private Const CAL_PAGE_SIZE As Integer = 512

    Private Const CALDATE_NUM_BYTES As Integer = 4
    Private Const MAX_FREQUENCY_IN_GHZ As Single = 33
    Private Const MIN_FREQUENCY_IN_GHZ As Single = 0.01F

#Region "Constructors/Destructor Methods"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub


    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub


#End Region

#Region "Sensor Specific Methods"

    ''' <summary>
    ''' Updates the calibration date in the sensor. 
    ''' </summary>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks>Will update with the passed in 'calDate'.</remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

        Return MyBase.WriteCalDateToSensor(sensorExternalSN, calDate, CALDATE_NUM_BYTES, CAL_PAGE_SIZE, MAX_FREQUENCY_IN_GHZ, MIN_FREQUENCY_IN_GHZ)

    End Function
#End Region

End Class

#End Region

#Region "MA24340A Sensor"
<Serializable()> _
Public Class Rendalor_MA24340A
    Inherits Rendalor_MA24200x

    ' Page size is defined by an driver implementation constant. It does not affect the firmware.
    Private Const CAL_PAGE_SIZE As Integer = 512

    Private Const CALDATE_NUM_BYTES As Integer = 4
    Private Const MAX_FREQUENCY_IN_GHZ As Single = 40
    Private Const MIN_FREQUENCY_IN_GHZ As Single = 0.01F

#Region "Constructors/Destructor Methods"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub


#End Region

#Region "Sensor Specific Methods"

    ''' <summary>
    ''' Updates the calibration date in the sensor. 
    ''' </summary>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks>Will update with the passed in 'calDate'.</remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

        Return MyBase.WriteCalDateToSensor(sensorExternalSN, calDate, CALDATE_NUM_BYTES, CAL_PAGE_SIZE, MAX_FREQUENCY_IN_GHZ, MIN_FREQUENCY_IN_GHZ)

    End Function
#End Region

End Class

#End Region


#Region "MA24350A Sensor"
<Serializable()> _
Public Class Rendalor_MA24350A
    Inherits Rendalor_MA24200x

    ' Page size is defined by an driver implementation constant. It does not affect the firmware.
    Private Const CAL_PAGE_SIZE As Integer = 512

    Private Const CALDATE_NUM_BYTES As Integer = 4
    Private Const MAX_FREQUENCY_IN_GHZ As Single = 50
    Private Const MIN_FREQUENCY_IN_GHZ As Single = 0.01F

#Region "Constructors/Destructor Methods"

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub


    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub


#End Region

#Region "Sensor Specific Methods"

    ''' <summary>
    ''' Updates the calibration date in the sensor. 
    ''' </summary>
    ''' <param name="calDate"></param>
    ''' <returns></returns>
    ''' <remarks>Will update with the passed in 'calDate'.</remarks>
    Overrides Function UpdateSensorCalDateInfo(ByVal sensorExternalSN As String, ByVal calDate As Date) As Boolean

        Return MyBase.WriteCalDateToSensor(sensorExternalSN, calDate, CALDATE_NUM_BYTES, CAL_PAGE_SIZE, MAX_FREQUENCY_IN_GHZ, MIN_FREQUENCY_IN_GHZ)

    End Function
#End Region

End Class

#End Region

#End Region
