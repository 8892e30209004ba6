''' <summary>
''' Represents an Rendalor_MA24105A USB based sensor.
''' </summary>
''' <remarks></remarks>
Public Class Rendalor_MA24105A
    Inherits Rendalor_MA24100x
    ''' <summary>
    ''' This model's cal data is 44 blocks of 512 bytes, 22,528 bytes in all.
    ''' </summary>
    Protected Const TOTAL_FLASH_PAGES As Integer = 44

#Region "Data Members"
    Private _isSessionOpen As Boolean = False
#End Region

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Constructor for the Rendalor_MA24105A object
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

#Region "Public Overridable Methods"
    ''' <summary>
    ''' Writes the Calibration data to the specified sensor
    ''' </summary>
    ''' <param name="calData"> A collection of (Strings) that represents the Calibration Data that will be written to the sensor.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean
        ' Uses the base write sequence with the FALCON and READY handshakes. calData.Count,
        ' not the page count passed in, decides how many lines are sent.
        Dim success As Boolean = MyBase.WriteCalData(calData, TOTAL_FLASH_PAGES)
        Return success
    End Function

    ''' <summary>
    ''' Reads the Calibration data to the specified sensor
    ''' </summary>
    ''' <returns>A collection of (Strings) that represents the sensor's Calibration data</returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadSensorCalData() As List(Of String)
        Dim calData As Object = New List(Of String)

        ' Returns 44 lines in ReadCalData's "index,hex bytes" format.
        calData = ReadCalData(TOTAL_FLASH_PAGES)
        Return calData
    End Function

#End Region

End Class
