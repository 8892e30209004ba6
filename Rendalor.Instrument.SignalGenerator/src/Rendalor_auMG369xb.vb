Imports Rendalor.Instrument

''' <summary>
''' Driver for an MG369xB signal generator, created for ModelNumber.Rendalor_auMG369xB. It adds
''' no behavior; all commands come from Rendalor_MG3690x, which drives the MG369xB models.
''' </summary>
<Serializable()> Public Class Rendalor_auMG369xb
    Inherits Rendalor_MG3690x

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
End Class
