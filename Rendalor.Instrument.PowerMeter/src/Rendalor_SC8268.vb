''' <summary>
''' Reuses the inherited calibration-data transfer of Rendalor_MA24100x and changes only the flash
''' page count, passing 46 to WriteCalData and ReadCalData. Unlike Rendalor_PSN50, no HAT or LAT
''' command surrounds these transfers.
''' </summary>
Public Class Rendalor_SC8268
    Inherits Rendalor_MA24100x

#Region "Contants and Enums"

    Protected Const TOTAL_FLASH_PAGES As Integer = 46

#End Region

#Region "Private Variables"

    Private _isSessionOpen As Boolean = False
  
#End Region

#Region "Constructors"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region "Public Functions"

    Public Overrides Function WriteSensorUserCalData(calData As List(Of String)) As Boolean
        Dim res As Boolean = MyBase.WriteCalData(calData, TOTAL_FLASH_PAGES)
        Return res
    End Function

    Public Overrides Function ReadSensorCalData() As List(Of String)
        Dim data As New List(Of String)
        data = ReadCalData(TOTAL_FLASH_PAGES)
        Return data
    End Function


#End Region

End Class
