' Adapts the shared handheld driver for a model where the data multiplier cannot be changed and
' queries skip the operation-complete path.
Imports Rendalor.Instrument.Hardware

<Serializable()> _
Public Class Rendalor_HandHeld_L_Pre1_04
    Inherits Rendalor_HandHeld_SH

#Region " < Constructors > "

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

    ''' <summary>
    ''' The call succeeds without sending anything, so the instrument's multiplier stays as it was.
    ''' </summary>
    Public Overrides Sub SetFormatReadingDataMultiplier(ByVal dataMultiplier As DataMultiplier)
        ''This instrument was not allowed to set data mutiplier
    End Sub

    Protected Overrides Sub QueryOPC(ByVal command As String, ByRef responseString As String, Optional ByVal timeoutInSeconds As Integer = 20)
        ' Clearing the ByRef reply first keeps earlier text from reaching the caller. A plain
        ' Query follows, and timeoutInSeconds goes unused here.
        responseString = String.Empty
        Me.Query(command, responseString)
    End Sub

End Class
