''' <summary>
''' Represents an Rendalor_MA24106A USB based sensor.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Rendalor_MA24106A
    Inherits Rendalor_MA24100x
    ''' <summary>
    ''' Applied after every Write through the override below, so each command costs at least 100
    ''' ms.
    ''' </summary>
    Protected Const AVERAGING_TRIGGERIMMEDIATE_DELAY_MS As Integer = 100
    Protected Const MAX_RETRY_COUNT As Integer = 3
    ''' <summary>
    ''' 16 blocks of 512 bytes, 8,192 bytes of cal data.
    ''' </summary>
    Protected Const TOTAL_FLASH_PAGES As Integer = 16
    ''' <summary>
    ''' Starts at 1, so TriggerImmediate takes a single reading until SetAveraging changes it.
    ''' </summary>
    Private _avgCnt As Integer = 1

#Region "Constructors/Destructor"

    ''' <summary>
    ''' Constructor for the Rendalor_MA24106A object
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

#Region "Properties"
    Protected Property AveragingCnt() As Integer
        Get
            Return Me._avgCnt
        End Get
        Set(ByVal value As Integer)
            Me._avgCnt = value
        End Set
    End Property

#End Region

#Region "Public Overridable Methods"
    ''' <summary>
    ''' This function does nothing because the Rendalor_MA24106A Sensor does not support this command.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Reset()

    End Sub

    ''' <summary>
    ''' Setup the Sensor Averaging setting
    ''' </summary>
    ''' <param name="avgType">The type of averaging</param>
    ''' <param name="avgValue">The range of the averaging value is 1 to 256</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetAveraging(ByVal avgType As AveragingType, ByVal avgValue As Integer)
        ''this instrument set the averaging by software counting
        If (avgValue < 1 Or avgValue > 256) Then
            Throw New InstrumentException("Averaging value must be a number between 1 to 256", New ArgumentException("Avg Value: " & avgValue))
        End If
        ' Only the count is kept in the driver and avgType has no effect; averaging happens in
        ' TriggerImmediate.
        AveragingCnt = avgValue
    End Sub

    ''' <summary>
    ''' Writes the Calibration data to the specified sensor
    ''' </summary>
    ''' <param name="calData"> A collection of (Strings) that represents the Calibration Data that will be written to the sensor.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean
        Dim tempStr As String = ""
        ' HAT is sent before the write and LAT after it. SetApertureTime uses the same
        ' commands for 160 ms and 10 ms, so this call leaves the sensor in the LAT setting
        ' whatever aperture was set before. If the write throws, LAT is not sent.
        SendQueryCommand("HAT\n", tempStr)
        Dim success As Boolean = WriteCalData(calData, TOTAL_FLASH_PAGES)
        SendQueryCommand("LAT\n", tempStr)
        Return success
    End Function

    ''' <summary>
    ''' Reads the Calibration data to the specified sensor
    ''' </summary>
    ''' <returns>A collection of (Strings) that represents the sensor's Calibration data</returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadSensorCalData() As List(Of String)
        Dim calData As Object = New List(Of String)
        Dim tempStr As String = ""

        ' Same HAT/LAT bracket as the write; a read also leaves the sensor in the LAT setting.
        SendQueryCommand("HAT\n", tempStr)
        calData = ReadCalData(TOTAL_FLASH_PAGES)
        SendQueryCommand("LAT\n", tempStr)

        Return calData
    End Function

    ''' <summary>
    ''' Writes the Calibration data to the specified sensor
    ''' </summary>
    ''' <param name="calData"> A collection of (Strings) that represents the Calibration Data that will be written to the sensor.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteCalData(ByVal calData As List(Of String), ByVal totalNoOfFlashPages As Integer) As Object
        ' Same line format and 8-packet split as the base version, but without the FALCON step
        ' and without the READY? check before each line.
        Dim tempStr As [String] = ""
        Dim numOfFlashPages As Integer = totalNoOfFlashPages
        Dim rdLine As [String] = ""
        Dim lineStr As [String]
        Dim tempByte As Byte()
        Dim i As Integer = 0
        Dim page As Integer = 0
        Dim n As Integer
        Dim dataArray As String()
        Dim tempStr2 As String
        Dim eleCount As Object
        Dim tempLine As String()
        Dim j As Integer


        Try
            SendQueryCommand("LOADCAL\n", tempStr)
            If Not tempStr.Contains("OK") Then
                Throw New InstrumentException("Sensor returned incorrect response. Operation aborted.")
            End If

            System.Threading.Thread.Sleep(100)

            For Each lineStr In calData
                rdLine = calData(i)
                tempStr2 = ""
                If rdLine.Contains(",") Then
                    tempLine = rdLine.Split(",")
                    tempStr2 = tempLine(1)
                Else
                    Throw New InstrumentException("Data format error, please verify and make sure data is in correct format.")
                End If
                dataArray = tempStr2.Split(" ")
                eleCount = dataArray.Length
                If eleCount <> 512 Then
                    Throw New InstrumentException("Data line contained invalid elements length. ")
                End If

                n = i - 1
                'negation necessary to convert to index in calData array
                tempByte = New Byte(64) {}

                page = 0
                While page < 8
                    For j = 0 To 64 - 1
                        ' Packet page covers elements page*64 to page*64+63.
                        tempByte(j) = Convert.ToByte(dataArray((j + (page * 64))), 16)
                    Next
                    SendWriteByte(tempByte, 0, 64)
                    Array.Clear(tempByte, 0, tempByte.Length)
                    page = page + 1
                End While

                Array.Clear(dataArray, 0, dataArray.Length)

                i = i + 1
            Next
        Catch ex As Exception
            Throw New InstrumentException("Failed to write cal data ", ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Set the instrument aperture time in milliseconds.
    ''' </summary>
    ''' <param name="apertureTimeInMs">Instrument aperture time setting</param>
    ''' <remarks>
    ''' Refer to respective instrument manual for available aperture time selection
    ''' </remarks>
    Public Overrides Sub SetApertureTime(ByVal apertureTimeInMs As Double)
        'This instrument aperture time is limited to either 10ms or 160ms.  depending on the averaging time by sensor firmware
        If (apertureTimeInMs <> 10 And apertureTimeInMs <> 160) Then
            Throw New InstrumentException("Aperture time value exceeds the limitation of the firmware.  This aperture value must either be equal to 10 ms or 160 ms", New ArgumentException("Aperture Value: " & apertureTimeInMs))
        End If

        ' 160 ms maps to HAT and 10 ms to LAT; no other value reaches here.
        If apertureTimeInMs = 160 Then
            Write("HAT\n")
        Else
            Write("LAT\n")
        End If

        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set Aperture time for the Power sensor")
        End If
    End Sub

    ''' <summary>
    ''' Trigger the power sensor to read and return power reading in logarithmic format (dBm)
    ''' </summary>
    ''' <returns>logScale (DecibelMilliWatt) power reading value.</returns>
    ''' <remarks></remarks>
    Public Overrides Function TriggerImmediate() As Decimal
        ' The sensor is set to one sample per reading, and AveragingCnt readings are averaged
        ' here. The mean is taken of the dBm values as returned: -10 and -20 give -15.
        Dim queryCmd As String = "PWR?"
        Dim i As Integer = 0
        Dim pwrReading As Decimal = 0
        Dim strData As String
        Dim averagingCounter As Integer
        Dim retryCount As Integer
        Dim success As Boolean

        SendWriteCommand("AVG 1\n")
        If Not IsResponseOK() Then
            Throw New InstrumentException("Failed to set averaging to power sensor")
        End If

        averagingCounter = AveragingCnt
        ' Write waits 100 ms, so each reading costs at least that; 256 averages take over 25.6
        ' s.
        For i = 1 To averagingCounter
            strData = ""
            retryCount = 0
            success = False
            ' Up to three attempts per reading. Only InstrumentException is retried; any other
            ' exception ends the call at once.
            While retryCount < 3
                Try
                    Write(queryCmd)
                    Read(strData)
                    success = True
                Catch err As InstrumentException
                    retryCount = retryCount + 1
                    Continue While
                End Try

                Exit While
            End While

            If (Not success) Then
                Throw New InstrumentException("Sensor failed PWR? command response checked", "PWR?")
            End If

            ' A reply that cannot be converted is not retried.
            pwrReading = pwrReading + ConvertStringToDecimal(strData)
        Next

        ' SetAveraging and the default keep AveragingCnt at least 1, so the division is
        ' defined.
        Return pwrReading / averagingCounter
    End Function

    ''' <summary>
    ''' Returns the USB Sensor detector voltage at the specified detector power setting
    ''' </summary>
    ''' <param name="detectorType">Specified Detector Power Setting</param>
    ''' <returns>Detector Voltage in microvolts</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDetectorVoltage(ByVal detectorType As DetectorPowerSetting) As Double
        Dim queryCmd As String = 0
        Dim detectoVoltage As Double
        Dim strData As String

        ''Each command request only contains one argument in each command
        Select Case detectorType
            Case DetectorPowerSetting.HIGH
                queryCmd = "MA\n"
            ' MEDIUM and LOW share the MB query; only HIGH uses MA.
            Case DetectorPowerSetting.MEDIUM, DetectorPowerSetting.LOW
                queryCmd = "MB\n"
        End Select
        ' The override waits 100 ms after sending, before the read.
        Write(queryCmd)

        strData = ""
        Read(strData)

        Try
            detectoVoltage = ConvertStringToDouble(strData)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get detector voltage reading: " + strData, ex)
        End Try

        Return detectoVoltage
    End Function

    ''' <summary>
    ''' Sends a SCPI write command to the sensor instrument.  
    ''' </summary>
    ''' <param name="command">Command string</param>
    ''' <remarks>Refer to the sensor documentation for available SCPI commands</remarks>
    Protected Overrides Sub Write(ByVal command As String)
        MyBase.Write(command)
        System.Threading.Thread.Sleep(AVERAGING_TRIGGERIMMEDIATE_DELAY_MS)
    End Sub


    ''' <summary>
    ''' Returns the Internal sensor temperature in Celsius
    ''' </summary>
    ''' <returns>SensorTemperature in Celsius</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSensorTemperature() As Double
        Dim queryCmd As String = 0
        Dim sensorTemp As Double
        Dim strData As String

        ''Each command request only contains one argument in each command
        queryCmd = "TMP?\n"
        Write(queryCmd)

        strData = ""
        Read(strData)
        sensorTemp = 0.0
        Try
            sensorTemp = ConvertStringToDouble(strData)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get DUT temperature reading: " + strData, ex)
        End Try

        Return sensorTemp
    End Function

    ''' <summary>
    ''' Returns the Calibration Factor Frequency in Hz.
    ''' ie: the value of the 1st frequency data points of the currently selected standard
    ''' </summary>
    ''' <returns>The Cal Factor Frequency in Hz</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetCalFactorFreq() As Long
        Dim queryCmd As String = 0
        Dim calFreq As Double
        Dim strData As String

        ''Each command request only contains one argument in each command
        queryCmd = "FREQ?\n"
        Write(queryCmd)

        strData = ""
        Read(strData)
        calFreq = 0.0
        Try
            ' The reply is taken in GHz: "2.4" becomes 2,400,000,000 Hz.
            calFreq = ConvertStringToDouble(strData) * 10 ^ 9    '## convert To Hz
        Catch ex As Exception
            Throw New InstrumentException("Failed to get DUT Cal factor frequecy reading: " + strData, ex)
        End Try

        ' CLng rounds to the nearest whole hertz.
        Return CLng(calFreq)
    End Function

#End Region

End Class
