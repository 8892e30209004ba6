' Adapts the shared handheld driver so the sweep point count is written and read through the
' SENSe:SWEep:RESolution command. Setting and getting use the same command, so a value set here is
' what the query later returns.
Imports Rendalor.Instrument.Hardware

<Serializable()> _
Public Class Rendalor_HandHeld_Diet
    Inherits Rendalor_HandHeld_SH

#Region " < Constructors > "

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

    Public Overrides Sub SetSweepPoint(ByVal numOfDataPoint As Long)
        ' The count is sent as decimal text, for example 201 gives "SENSe:SWEep:RESolution 201",
        ' with 60 passed to WriteOPC.
        Me.WriteOPC("SENSe:SWEep:RESolution " & numOfDataPoint.ToString(), 60)
    End Sub

    Public Overrides Function GetSweepPoint() As Long
        Dim bufString As String = String.Empty
        Me.Query("SENSe:SWEep:RESolution?", bufString)
        ' A reply that is not numeric makes CLng throw InvalidCastException.
        Return CLng(bufString)
    End Function

End Class
