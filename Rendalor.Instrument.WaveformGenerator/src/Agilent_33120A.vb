''' <summary>
''' Waveform generator model that overrides nothing, so every command it sends uses the base class
''' SCPI strings as written.
''' </summary>
<Serializable()> Public Class Agilent_33120A
    Inherits WaveformGenerator_Base

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
End Class
