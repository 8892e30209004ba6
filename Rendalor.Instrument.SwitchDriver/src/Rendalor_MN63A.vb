' Drives the MN63A with its own text commands. Each method writes a command and waits 500 ms, and
' a query then reads one reply through SendReadCommand. Its Single SetAttenuationLevel overloads
' the base class's enum version and does not replace it.
Imports Rendalor.Instrument.SCPI_Commands
Imports System.Threading

<Serializable()> _
Public Class Rendalor_MN63A
    Inherits SwitchDriver_Base

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)

        ' Call base class constructor
        MyBase.New(interfaceType, address)

    End Sub

    Public Sub New(ByVal resourceName As String)

        ' Call base class constructor
        MyBase.New(resourceName)

    End Sub

    Public Sub SetAttenuationLevel(ByVal attenLevel As Single)
        ' A level of 30 is sent as AS30DB followed by the trailing characters.
        Write("AS" & CStr(attenLevel) & "DB" & "\r\n")
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetAttenuationLevel() As Integer
        Dim returnString As String = String.Empty

        Write("AR\r\n")
        System.Threading.Thread.Sleep(500)

        SendReadCommand(returnString)

        ' Trim removes padding first; a non-numeric reply makes CInt throw.
        Return CInt(returnString.Trim())
    End Function

    Public Function GetActualAttenuation(ByVal freqInHz As Double, ByVal attenValue As Integer) As Double

        Dim returnString As String = String.Empty

        ' The reply is treated as a loss and added back, so a reply of 0.4 for attenValue 30
        ' returns 30.4.
        Write("CA " & CStr(freqInHz) & "HZ," & attenValue & "\r\n")
        System.Threading.Thread.Sleep(500)
        SendReadCommand(returnString)

        ' convert loss to attenuation
        Return (CDbl(returnString.Trim()) + attenValue)
    End Function

End Class
