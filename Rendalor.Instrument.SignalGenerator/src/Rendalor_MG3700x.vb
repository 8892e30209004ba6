' Provides a vector signal generator with its own fixed identity reply for simulation. In
' simulation mode, IdentityQuery returns the stored reply without querying the instrument;
' otherwise it defers to the base query.
Imports Rendalor.Instrument

<Serializable()> Public Class Rendalor_MG3700x
    Inherits VectorSignalGenerator_Base

    Private SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MG3700A,12345678,V0.00"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
        InitializeForSimulation()
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub

    ''' <summary>
    ''' Left empty, so this class sets no simulation numeric range of its own.
    ''' </summary>
    Protected Overrides Sub InitializeForSimulation()
    End Sub

    Public Overrides Sub IdentityQuery(ByRef response As String)
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub
End Class
