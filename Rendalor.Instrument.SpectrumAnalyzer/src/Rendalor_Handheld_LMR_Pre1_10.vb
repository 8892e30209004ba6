''' <summary>
''' Same power meter and bias-tee overrides as Rendalor_HandHeld_CM_E_Pre1_53, on the Diet base.
''' Each setter pauses EMPIRICAL_DELAY after writing.
''' </summary>
<Serializable()> _
Public Class Rendalor_Handheld_LMR_Pre1_10
    Inherits Rendalor_HandHeld_Diet

#Region " Constructors "
    ''' <summary>
    ''' Creates a new Rendalor SH instrument class with the default VISA address.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    ''' <summary>
    ''' Creates a new Rendalor SH instrument class with the specified VISA address.
    ''' </summary>
    ''' <param name="resourceName">The VISA resource name used to access the instrument.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "SA Overrides (Power Meter)"

    Public Overrides Sub PM_SetMinAmplitude(ByVal minValue As Double)
        ' Limits are sent as given, with no unit conversion.
        Write("SENSe:PWRMeter:MIN " & CStr(minValue))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Sub PM_SetMaxAmplitude(ByVal maxValue As Double)
        Write("SENSe:PWRMeter:MAX " & CStr(maxValue))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Sub SetBiasTeeVoltage(ByVal voltage As Double)

        ' Worked example: 0.5 V is sent as 500.
        voltage *= 1000     'here we are converting voltage from volts to mV
        Write("SENSe:BIAStee:VOLTage " & CStr(voltage))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

#End Region

End Class
