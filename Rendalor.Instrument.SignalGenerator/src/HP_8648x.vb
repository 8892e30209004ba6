' Exposes the base signal generator under this model name; both constructors only forward their
' arguments, so all behaviour comes from the base class.
Imports Rendalor.Instrument

<Serializable()> Public Class HP_8648x
    Inherits SignalGenerator_Base

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
End Class
