''' <summary>
''' Sends FUNCtion, OUTPut and BURSt style SCPI commands in place of the base class strings. Shape
''' goes out as FUNCtion with the enum name, and duty cycle goes through FUNCtion:SQUare:DCYCle.
''' Burst timing is sent as an internal period in milliseconds, not as a rate in hertz. Frequency,
''' amplitude, offset, trigger and sync settings are inherited from WaveformGenerator_Base. Each
''' override makes one WriteOPC call with the Fast timeout.
''' </summary>
<Serializable()> Public Class Agilent_33220A
    Inherits WaveformGenerator_Base

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

    Public Overrides Sub SetWaveformShape(ByVal shape As WaveformGenerator_Base.WaveformShape)
        Me.WriteOPC("FUNCtion " & shape.ToString, Throughput.Fast)
    End Sub

    Public Overrides Sub SetSquareWaveDutyCycle(ByVal percentDutyCycle As Integer)
        Me.WriteOPC("FUNCtion:SQUare:DCYCle " & CStr(Convert.ToString(percentDutyCycle)), Throughput.Fast)
    End Sub

    Public Overrides Sub SetOutputState(ByVal _state As InstrumentObject.State)
        Me.WriteOPC("OUTPut " + _state.ToString.Remove(0, 1), Throughput.Fast)
    End Sub

    Public Overrides Sub SetBurstMode(mode As State)
        Me.WriteOPC("BURS:STAT " + mode.ToString.Remove(0, 1), Throughput.Fast)
    End Sub

    Public Overrides Sub SetBurstCount(count As Integer)
        Me.WriteOPC("BURS:NCYC " + count.ToString(), Throughput.Fast)
    End Sub

    Public Overrides Sub SetBurstPeriod(periodInMilliSeconds As Integer)
        Me.WriteOPC("BURS:INT:PER " + periodInMilliSeconds.ToString() + " MS", Throughput.Fast)
    End Sub
End Class
