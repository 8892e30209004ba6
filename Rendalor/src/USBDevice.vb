''' <summary>
''' A USB instrument found by the USB scan: the text shown in the device list (model and serial
''' number) and its VISA address.
''' </summary>
Public Class USBDevice
    Public Text As String
    Public Address As String

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
