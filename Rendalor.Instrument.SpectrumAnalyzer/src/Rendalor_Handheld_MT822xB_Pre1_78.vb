Imports System
Imports System.Xml.Serialization
Imports System.Threading
Imports Rendalor.Instrument

''' <summary>
''' Derives from the SH base directly rather than Diet, so tracking generator state, preamp and
''' trace averaging use the SH implementations.
''' </summary>
<Serializable()>
Public Class Rendalor_Handheld_MT822xB_Pre1_78

    Inherits Rendalor_HandHeld_SH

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

        ' Worked example: 3.3 V is sent as 3300.
        voltage *= 1000     'here we are converting voltage from volts to mV
        Write("SENSe:BIAStee:VOLTage " & CStr(voltage))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Returns whether the instrument is locked to an external reference.
    ''' </summary>
    ''' <returns>True if the instrument is locked to an external reference.</returns>
    ''' <remarks>
    ''' <para>Notes:</para>
    ''' <list type="bullet">
    '''		<item>The "SENSe:EXTRefstatus?" command is not supported while the SA is in GPS mode ("SYST:APP:NUM 25").</item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function IsLockedToExtRef() As Boolean

        ' The application number is queried on every call, before the reference status. In GPS
        ' mode this throws instead of sending an unsupported command.
        If Me.GetCurrentApplicationNumber = 25 Then     'GPS mode
            Throw New InstrumentException(":SENSe:EXTRefstatus? is not supported by MT822xB fw 1.77 and lower.")
        End If

        Dim isLocked As Boolean
        QueryBoolean(":SENSe:EXTRefstatus?", isLocked)
        Return isLocked
    End Function

    ''' <summary>
    ''' This function sets SA UI command whether the calibration table is valid or not.
    ''' </summary>
    ''' <param name="calState">The valid state of the power calibration table.</param>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub TG_SetCalValidState(ByVal calState As TGCalState)
        ' The enum's numeric value is sent, not its name, so changing the values of TGCalState
        ' changes the command.
        Write("DEBug:TG:CALibration:VALid " & CInt(calState))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
End Class
