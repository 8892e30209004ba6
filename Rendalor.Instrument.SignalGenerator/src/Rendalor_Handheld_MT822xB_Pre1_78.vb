Imports Rendalor.Instrument

''' <summary>
''' Driver for an MT8221B or MT8222B whose firmware is older than 1.78, chosen by
''' SignalGeneratorFactory.Create after it reads the model and version. It adds no behavior;
''' all commands come from Rendalor_Handheld_SH.
''' </summary>
<Serializable()> Public Class Rendalor_Handheld_MT822xB_Pre1_78
    Inherits Rendalor_Handheld_SH

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
End Class
