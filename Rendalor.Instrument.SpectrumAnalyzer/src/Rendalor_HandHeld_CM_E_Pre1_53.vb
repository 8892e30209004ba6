''' <summary>
''' Adds power-meter limit and bias-tee voltage setters on top of the Diet handheld driver; each
''' writes one SENSe command and then pauses for EMPIRICAL_DELAY before returning.
''' </summary>
<Serializable()> _
Public Class Rendalor_HandHeld_CM_E_Pre1_53
    Inherits Rendalor_HandHeld_Diet

#Region " Constructors "

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region "SA Overrides (Power Meter)"

    Public Overrides Sub PM_SetMinAmplitude(ByVal minValue As Double)
        ' The value is sent as CStr gives it, with no unit suffix.
        Write("SENSe:PWRMeter:MIN " & CStr(minValue))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Sub PM_SetMaxAmplitude(ByVal maxValue As Double)
        Write("SENSe:PWRMeter:MAX " & CStr(maxValue))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Sub SetBiasTeeVoltage(ByVal voltage As Double)

        voltage *= 1000     'here we are converting voltage from volts to mV
        ' A 12 V request is sent as "SENSe:BIAStee:VOLTage 12000".
        Write("SENSe:BIAStee:VOLTage " & CStr(voltage))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

#End Region

End Class
