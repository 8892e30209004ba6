' Adapts the shared handheld driver so queries that would go through the operation-complete path
' run as plain queries instead.
Imports Rendalor.Instrument.Hardware

<Serializable()> _
Public Class Rendalor_HandHeld_L_Pre1_10
    Inherits Rendalor_HandHeld_SH

#Region " < Constructors > "

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

    Protected Overrides Sub QueryOPC(ByVal command As String, ByRef responseString As String, Optional ByVal timeoutInSeconds As Integer = 20)
        ' The reply is cleared before the plain Query so no earlier text remains. The
        ' timeoutInSeconds argument is accepted but not used.
        responseString = String.Empty
        Me.Query(command, responseString)

    End Sub

End Class
