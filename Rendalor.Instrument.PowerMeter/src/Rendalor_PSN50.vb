''' <summary>
''' Drives a USB power sensor on top of Rendalor_MA24100x and replaces its averaging, identity
''' parsing, reading and calibration-data transfer. Averaging is done on the host: SetAveraging only
''' stores a count in AveragingCnt, and TriggerImmediate sets the sensor to AVG 1, polls POW? that
''' many times and returns the mean. The Read override removes NUL characters, and
''' GetSensorTemperature, GetDetectorVoltage and QueryDecimal all read through it before converting.
''' Calibration data is read and written between a HAT and a LAT command, with the page count 16
''' passed to the transfer routines.
''' </summary>
Public Class Rendalor_PSN50

    Inherits Rendalor_MA24100x
    
#Region "Contants and Enums"

    Protected Const TOTAL_FLASH_PAGES As Integer = 16


#End Region


#Region "Private Variables"

    Private _isSessionOpen As Boolean = False
    Private _avgCnt As Integer

#End Region

#Region "Constructors"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region "Property Declaration"

    Protected Property AveragingCnt As Integer
        Get
            Return _avgCnt
        End Get
        Set(ByVal value As Integer)
            _avgCnt = value
        End Set
    End Property

#End Region

#Region "Public Functions"

    Public Overrides Function TriggerImmediate() As Decimal
        Dim noOfReadings As Integer
        Dim queryCmd As String = "POW?"
        Dim count As Integer = 0
        Dim averageResult As Decimal = 0
        Dim powerReading As Decimal = 0
        Dim respStr As String = ""
        ' Sensor-side averaging is forced to 1, so each POW? reply is a single reading and the
        ' mean below is the only averaging. A reply that is not OK aborts before any reading is
        ' taken.
        SendWriteCommand("AVG 1" & vbLf)

        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set averaging to power sensor")
        End If
        noOfReadings = AveragingCnt

        ' Each pass writes POW?, waits 500 ms, then reads and adds the reply, so N readings take
        ' at least N × 0.5 s. For example, a count of 4 with replies -10.0, -10.2, -9.8 and -10.0
        ' gives a sum of -40.0 and a result of -10.0. Until a count has been stored, AveragingCnt
        ' is 0, the loop is skipped and the Decimal division throws DivideByZeroException.
        For count = 1 To noOfReadings
            Write(queryCmd)
            System.Threading.Thread.Sleep(500)
            Read(respStr)
            powerReading = powerReading + Convert.ToDecimal(respStr, System.Globalization.CultureInfo.InvariantCulture)
        Next
        averageResult = powerReading / noOfReadings
        Return averageResult
    End Function

    Public Overrides Sub SetAveraging(ByVal avgType As AveragingType, ByVal avgValue As Integer)

        ' Only the host-side count is stored: nothing is sent to the sensor and avgType is not
        ' used. The accepted range is 1 to 256 inclusive.
        If avgValue < 1 Or avgValue > 256 Then
            Throw New InstrumentException("Averaging value must be a number between 1 to 256", New ArgumentException("Avg Value: " & avgValue))
        End If
        AveragingCnt = avgValue

    End Sub

    Public Overrides Function GetSensorTemperature() As Double
        Dim temperature As Double
        Dim respStr As String = ""
        Dim queryCmd As String
        queryCmd = "TEMP?" & vbLf
        Write(queryCmd)
        respStr = ""
        Read(respStr)
        ' The overridden Read has already stripped NUL characters. The conversion uses the
        ' invariant culture.
        temperature = Convert.ToDouble(respStr, System.Globalization.CultureInfo.InvariantCulture)
        Return temperature

    End Function

    Public Overrides Function GetDetectorVoltage(detectorType As DetectorPowerSetting) As Double
        Dim respStr As String
        Dim detectorVoltage As Double = 0
        Dim queryCmd As String = String.Empty

        ' HIGH selects the MA query and MEDIUM the MB query. The reply passes through the
        ' NUL-stripping Read and is parsed with the invariant culture.
        Select Case detectorType
            Case USBSensor_Base.DetectorPowerSetting.HIGH
                queryCmd = "MA" & vbLf
                Exit Select
            Case USBSensor_Base.DetectorPowerSetting.MEDIUM
                queryCmd = "MB" & vbLf
                Exit Select
        End Select

        Write(queryCmd)
        respStr = ""
        Read(respStr)
        detectorVoltage = Convert.ToDouble(respStr, System.Globalization.CultureInfo.InvariantCulture)
        Return detectorVoltage
    End Function
    Public Overrides Sub IdentityQuery(ByRef response As String)

        Try
            MyBase.Query("IDN?" & vbLf, response)
            ' A simulated reply carries no identity fields to parse.
            If SimulationMode Then Return
            Try


                ' The base parser fills Manufacturer, ModelNumber, SerialNumber and Version.
                ' Version is then replaced by the fifth comma-separated field, with spaces,
                ' slashes and quotes trimmed from both ends. A reply with fewer than five fields
                ' throws here, is wrapped as "Failed to parse IDN response", and is wrapped again
                ' by the outer Catch.
                MyBase.ParseIDNResponse(response, Me.Manufacturer, Me.ModelNumber, Me.SerialNumber, Me.Version)
                Dim items() As String = response.Split(New Char() {","c})
                Dim charToTrim() As Char = {" ", "/", ControlChars.Quote}
                Me.Version = items(4).Trim(charToTrim)

            Catch e As Exception
                Throw New InstrumentException("Failed to parse IDN response", "IDN?", e)
            End Try

        Catch e As Exception
            Throw New InstrumentException("Failed to query PSN50 sensor identity.", e)
        End Try

    End Sub

    Protected Overrides Overloads Sub Read(ByRef responseString As String)
        MyBase.Read(responseString)
        ' Every caller in this class reads through this override, so all of them convert a reply
        ' that is free of NUL characters.
        responseString = responseString.Replace(Convert.ToChar(0), "")
    End Sub

    Protected Overrides Overloads Sub QueryDecimal(ByVal command As String, ByRef responseNumeric As Decimal)
        Write(command)
        Dim response As String = ""
        Read(response)
        responseNumeric = ConvertStringToDecimal(response)
    End Sub


    Public Overrides Overloads Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        Dim response As String = ""
        OpenSessionUSBSensorBase(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
    End Sub

    Public Overrides Sub Reset()
        'No reset command available for PSN50 Sensor
    End Sub

    Public Overrides Sub SetCalFactorFreq(ByVal frequencyInHz As Long)
        ' Hz is sent as GHz, e.g. 2,400,000,000 Hz becomes "CFFREQ 2.4". The quotient is
        ' formatted with the invariant culture.
        Write("CFFREQ " & (frequencyInHz / 1.0E+09).ToString(System.Globalization.CultureInfo.InvariantCulture) & "\n")
        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set CF frequency to " & frequencyInHz & " Hz")
        End If
    End Sub

    Public Overrides Function WriteSensorUserCalData(calData As List(Of String)) As Boolean
        'PSN50 Sensor expects LOADCAL command to be done in user cal mode with HAT or LAT; so sending it HAT
        'Multiple HATs issued in a row will incrementally write to the user cal data. An LAT must follow the last set of data
        Dim respCal As String = ""
        ' If WriteCalData throws, the exception leaves this method before LAT is written.
        SendQueryCommand("HAT" & vbLf, respCal)
        Dim res As Boolean = WriteCalData(calData, TOTAL_FLASH_PAGES)
        SendQueryCommand("LAT" & vbLf, respCal)

        Return res
    End Function

    Public Overrides Function ReadSensorCalData() As List(Of String)
        Dim data As New List(Of String)
        Dim respCal As String = ""
        SendQueryCommand("HAT" & vbLf, respCal)
        data = MyBase.ReadCalData(TOTAL_FLASH_PAGES)
        SendQueryCommand("LAT" & vbLf, respCal)
        Return data
    End Function

    Public Overrides Function WriteCalData(calData As Collections.Generic.List(Of String), totalNoOfFlashPages As Integer)
        Dim queryCmd As String = ""
        Dim pages As Integer = totalNoOfFlashPages
        Dim bytesPerPage As Integer
        Dim res As Boolean
        Dim calibData As String = ""
        Dim line As Integer = 0
        Dim pageNumber As Integer = 0
        Dim i As Integer = 0
        Dim st As String = ""
        Try
            'In Rendalor_PSN50, calib data is loaded only for the default area.
            SendQueryCommand("LOADCAL" & vbLf, queryCmd) ' LOADCAL is used only to allow writing of cal data
            ' The LOADCAL reply must contain OK. Otherwise no calibration bytes are written, and
            ' the abort surfaces through the outer Catch.
            If queryCmd.Contains("OK") = False Then
                Throw New InstrumentException("Sensor returned incorrect response. Operation aborted.")
            End If
            Threading.Thread.Sleep(100)
            For Each item As String In calData
                calibData = calData(line)
                st = ""
                If calibData.Contains(",") Then
                    Dim splitStr() As String = calibData.Split(New Char() {","c})
                    ' Only the second comma-separated field is used. The first field and any later
                    ' fields are ignored.
                    st = splitStr(1)
                Else
                    Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
                End If

                Dim splitItems() As String = st.Split(New Char() {" "c})
                Dim itemLength = splitItems.Length

                ' Splitting on single spaces must give exactly 512 tokens, which is 8 chunks of 64
                ' bytes. A doubled space adds an empty token and fails this check.
                If (Not itemLength = 512) Then
                    Throw New InstrumentException("Data line contained invalid elements length. ")
                End If
                pageNumber = line - 1
                Dim bytes(64) As Byte

                'Send 8 pages of data, each page has 64 bytes of data
                For i = 0 To 7
                    Dim j As Integer
                    ' Chunk i takes tokens i×64 to i×64+63, so chunk 3 uses tokens 192 to 255. The
                    ' radix passed to Convert.ToByte is TOTAL_FLASH_PAGES, whose value 16 makes
                    ' each token parse as hex, so "1A" gives 26.
                    For j = 0 To 63
                        'Converting data to hex (base 16) and filling 64 byte array
                        bytes(j) = Convert.ToByte(splitItems(j + (i * 64)), TOTAL_FLASH_PAGES)
                    Next
                    ' The bytes array holds 65 elements, and only indexes 0 to 63 are sent.
                    SendWriteByte(bytes, 0, 64)
                    Array.Clear(bytes, 0, bytes.Length)
                Next
                Array.Clear(splitItems, 0, splitItems.Length)
                line = line + 1
            Next
        Catch e As Exception
            ' Any failure, including the LOADCAL and format checks above, surfaces as "Failed to
            ' write cal data" with the cause held inside. On success the method returns True.
            Throw New InstrumentException("Failed to write cal data ", e)
        End Try
        Return True

    End Function
#End Region

End Class
