''' <summary>
''' Raises cal-factor frequencies from 1 MHz up to just under 10 MHz to 10 MHz before the
''' Rendalor_MA24108A base sends them, so 5,000,000 Hz becomes 10,000,000. Values below 1 MHz, or at
''' 10 MHz and above, pass unchanged.
''' </summary>
Public Class Rendalor_SC8361
    Inherits Rendalor_MA24108A

#Region "Constructors"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region "Public Functions"

    Public Overrides Sub SetCalFactorFreq(ByVal frequencyInHz As Long)
        If (frequencyInHz < 10000000 And frequencyInHz >= 1000000) Then
            frequencyInHz = 10000000
        End If
        MyBase.SetCalFactorFreq(frequencyInHz)
    End Sub
#End Region

End Class
