''' <summary>
''' Drives a single-sensor meter with terse mnemonic commands, most ending in "EN", sent through the
''' base class's Write. Readings come back through the base Query overload that fills a Decimal.
''' Requests for channel 2 or sensor B are rejected with InstrumentException before anything is
''' sent. Zero and calibration block the thread, for 12 s and 8 s, so later commands wait for them.
''' </summary>
<Serializable()> _
Public Class HP_437x
    Inherits PowerMeter_Base

#Region "Constructor"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region "Public Methods"

    Public Overrides Sub Reset()
        Write("PR")
    End Sub

    Public Overrides Sub Clear()
        Write("*CLS")
    End Sub

    Public Sub SetSRE(ByVal value As String)
        Write("*SRE " & value)
    End Sub

    Public Overrides Sub Zero()
        Write("ZE")
        System.Threading.Thread.Sleep(12000)
    End Sub

    Public Overrides Sub Calibrate0dBm(ByVal sensorUsed As PowerMeter_Base.SensorPort)
        ' Only sensor A is accepted, and this form always calibrates with a 99.0 % cal factor,
        ' which goes out as "CL99% EN".
        If sensorUsed = PowerMeter_Base.SensorPort.B Then
            Throw New InstrumentException("Sensor B is not supported in this model!", "Calibrate0dBm")
        End If
        Calibrate0dBm(99.0)
    End Sub

    Public Overloads Sub Calibrate0dBm(ByVal calFactorPercentage As Double)
        ' The value is formatted with the invariant culture, e.g. 98.5 gives "CL98.5% EN". The
        ' call then blocks for 8 s.
        Dim cmd As String = "CL" & calFactorPercentage.ToString(System.Globalization.CultureInfo.InvariantCulture) & "% EN"
        Write(cmd)
        System.Threading.Thread.Sleep(8000)
    End Sub

    Public Overrides Sub SetCalFactorValue(ByVal calFactorPercentage As String)
        ' The string goes out unchecked, so "98.5" becomes "KB98.5% EN", and callers must pass a
        ' value the meter accepts.
        Dim cmd As String = "KB" & calFactorPercentage + "% EN"
        Write(cmd)
    End Sub
    Public Sub SetCalFactorFreqInGHz(ByVal frequencyInGHz As String)
        Dim cmd As String = "FR" & frequencyInGHz + "GZ EN"
        Write(cmd)
    End Sub

    Public Overrides Sub SetCalFactorFreq(ByVal frequencyInHz As Long)
        ' Hz are sent as plain digits with no conversion, so 50,000,000 becomes "FR50000000HZ EN".
        Dim cmd As String = "FR" & frequencyInHz.ToString() & "HZ EN"
        Write(cmd)
    End Sub
    Public Overloads Overrides Function GetChannelReading(ByVal channelNumber As PowerMeter_Base.ChannelNumber, Optional ByVal triggerImmediately As Boolean = False) As Decimal
        If channelNumber = PowerMeter_Base.ChannelNumber.Channel2 Then
            Throw New InstrumentException("Channel 2 is not supported in this model!", "GetChannelReading")
        End If

        Dim trigCommand As String

        ' TR1 is sent when an immediate trigger is requested and TR2 otherwise. The parameterless
        ' overload below always uses TR2, which matches this method's default.
        If triggerImmediately Then
            trigCommand = "TR1"
        Else
            trigCommand = "TR2"
        End If

        Dim pwrReading As Decimal
        Query(trigCommand, pwrReading)
        Return pwrReading
    End Function

    Public Overloads Overrides Function GetChannelReading() As Decimal
        Dim pwrReading As Decimal
        Query("TR2", pwrReading)
        Return pwrReading
    End Function

    Public Overrides Sub SetChannelResolution(ByVal channelNumber As PowerMeter_Base.ChannelNumber, ByVal resolution As Integer)
        If channelNumber = PowerMeter_Base.ChannelNumber.Channel2 Then
            Throw New InstrumentException("Channel 2 is not supported in this model!", "SetChannelResolution")
        End If
        ' No range check is made here, so a resolution of 3 becomes "RE3EN".
        Dim cmd As String = "RE" & resolution.ToString() & "EN"
        Write(cmd)
    End Sub

#End Region

End Class
