' Agilent_11713x only forwards both constructor forms to SwitchDriver_Base, so it uses the base
' class's attenuation command strings and simulated identity reply.
Imports Rendalor.Instrument.SCPI_Commands
<Serializable()> _
Public Class Agilent_11713x
    Inherits SwitchDriver_Base

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)

        ' Call base class constructor
        MyBase.New(interfaceType, address)

    End Sub
    
    Public Sub New(ByVal resourceName As String)

        ' Call base class constructor
        MyBase.New(resourceName)

    End Sub

End Class
