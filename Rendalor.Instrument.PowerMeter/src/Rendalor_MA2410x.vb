Option Explicit On

Imports Rendalor.Instrument

#Region "Rendalor Power Sensor Class"

#Region "MA24126A Sensor"
''' <summary>
''' MA24126A specific implementation of the PowerSensor_Base Class.
''' </summary>
''' <remarks></remarks>
Public Class Rendalor_MA24126A
    Inherits Rendalor_MA24100x

    ''' <summary>
    ''' Both ReadSensorCalData and WriteSensorUserCalData pass this flash page count to the base
    ''' class, so changing it changes how much this model reads and writes.
    ''' </summary>
    Protected Const TOTAL_FLASH_PAGES As Integer = 33

    Dim _isSessionOpen As Boolean = False

#Region "Constructor/Destructor Methods"
    ''' <summary>
    ''' Public constructor for Rendalor_MA24126A.
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <param name="sAddress">String representing the instrument address.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub
    ''' <summary>
    ''' Public constructor for Rendalor_MA24126A.
    ''' </summary>
    ''' <param name="resourceName">String representing the instrument resource name.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Sensor Specific Methods"
    ''' <summary>
    ''' Overrides the calibration data for a given sensor, based on the calibration factors passed in.
    ''' </summary>
    ''' <param name="calData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean
        ' The base routine does the write using this model's page count. Its result is
        ' returned unchanged.
        Dim ret As Boolean = MyBase.WriteCalData(calData, TOTAL_FLASH_PAGES)
        Return ret
    End Function
    ''' <summary>
    ''' Returns list of calibration data from the sensor as string.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function ReadSensorCalData() As List(Of String)
        Dim calData As New List(Of String)

        ' The list returned by the base routine replaces the empty one created above. The
        ' caller gets only what ReadCalData returns.
        calData = ReadCalData(TOTAL_FLASH_PAGES)

        Return calData
    End Function

#End Region

End Class

#End Region

#Region "MA24118A Sensor"
''' <summary>
''' MA24118A specific implementation of the PowerSensor_Base Class.
''' </summary>
''' <remarks></remarks>
Public Class Rendalor_MA24118A
    Inherits Rendalor_MA24100x

    ''' <summary>
    ''' Flash page count for this model, passed to the base class for reads and writes alike.
    ''' </summary>
    Protected Const TOTAL_FLASH_PAGES As Integer = 25

    Dim _isSessionOpen As Boolean = False

#Region "Constructor/Destructor Methods"
    ''' <summary>
    ''' Public constructor for Rendalor_MA24118A.
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <param name="sAddress">String representing the instrument address.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub
    ''' <summary>
    ''' Public constructor for Rendalor_MA24118A.
    ''' </summary>
    ''' <param name="resourceName">String representing the instrument resource name.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Sensor Specific Methods"
    ''' <summary>
    ''' Overrides the calibration data for a given sensor, based on the calibration factors passed in.
    ''' </summary>
    ''' <param name="calData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean
        ' The write covers TOTAL_FLASH_PAGES pages. A list read with ReadSensorCalData uses
        ' the same count.
        Dim ret As Boolean = MyBase.WriteCalData(calData, TOTAL_FLASH_PAGES)
        Return ret
    End Function
    ''' <summary>
    ''' Returns list of calibration data from the sensor as string.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function ReadSensorCalData() As List(Of String)
        Dim calData As New List(Of String)

        ' VB identifiers ignore case, so CalData is the local calData declared above.
        CalData = ReadCalData(TOTAL_FLASH_PAGES)

        Return calData
    End Function

#End Region

End Class

#End Region

#Region "MA24108A Sensor"
''' <summary>
''' MA24108A specific implementation of the PowerSensor_Base Class.
''' </summary>
''' <remarks></remarks>
Public Class Rendalor_MA24108A
    Inherits Rendalor_MA24100x

    ''' <summary>
    ''' Flash page count for this model, passed to the base class for reads and writes alike.
    ''' </summary>
    Protected Const TOTAL_FLASH_PAGES As Integer = 15

    Dim _isSessionOpen As Boolean = False

#Region "Constructor/Destructor Methods"
    ''' <summary>
    ''' Public constructor for Rendalor_MA24108A.
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <param name="sAddress">String representing the instrument address.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub
    ''' <summary>
    ''' Public constructor for Rendalor_MA24108A.
    ''' </summary>
    ''' <param name="resourceName">String representing the instrument resource name.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Sensor Specific Methods"
    ''' <summary>
    ''' Overrides the calibration data for a given sensor, based on the calibration factors passed in.
    ''' </summary>
    ''' <param name="calData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function WriteSensorUserCalData(ByVal calData As List(Of String)) As Boolean
        ' The write covers TOTAL_FLASH_PAGES pages. A list read with ReadSensorCalData uses
        ' the same count.
        Dim ret As Boolean = MyBase.WriteCalData(calData, TOTAL_FLASH_PAGES)
        Return ret
    End Function
    ''' <summary>
    ''' Returns list of calibration data from the sensor as string.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function ReadSensorCalData() As List(Of String)
        Dim calData As New List(Of String)

        ' VB identifiers ignore case, so CalData is the local calData declared above.
        CalData = ReadCalData(TOTAL_FLASH_PAGES)

        Return calData
    End Function

#End Region

End Class

#End Region

#End Region
