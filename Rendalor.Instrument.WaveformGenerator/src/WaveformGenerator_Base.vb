''' <summary>
''' Default implementation of the generator interface on top of InstrumentObject. Each setting
''' becomes one SCPI command string sent through WriteOPC with the Fast timeout. Overridable setters
''' let model classes replace the command text, while the trigger, amplitude, APPL and sync members
''' are the same for every model. Enum member names are written into commands through ToString, so
''' renaming a member changes what the instrument receives. In simulation mode the identity query
''' returns a fixed string instead of reaching hardware.
''' </summary>
<Serializable()> Public Class WaveformGenerator_Base
    Inherits InstrumentObject
    Implements IWaveformGenerator

#Region " Constants "
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Agilent,33120A,12345678,V0.00"
#End Region

#Region " Definitions "
    ''' <summary>
    ''' The mixed case follows the SCPI long form, with the short form in capitals. ToString sends
    ''' the name exactly as written, for example SINusoid, and the brackets are not part of the
    ''' returned name.
    ''' </summary>
    Public Enum WaveformShape
        SINusoid
        [SQUare]
        TRIangle
        RAMP
        NOISe
        DC
        USER
        [PULSe]
    End Enum

    Public Enum TriggerSource
        IMMediate
        EXTernal
        BUS
    End Enum

    ''' <summary>
    ''' Timeouts in seconds passed to WriteOPC for commands the generator completes at once.
    ''' </summary>
    Public Enum Throughput
        Fast = 10
    End Enum
#End Region

#Region " Constructors "
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' In simulation the fixed identity string is returned and no query reaches the instrument.
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

    Public Overridable Sub SetDCOffset(ByVal offset As Single) Implements IWaveformGenerator.SetDCOffset
        WriteOPC("VOLTage:OFFSet " & offset, Throughput.Fast)
    End Sub

    Public Overridable Sub SetPeakToPeakVoltage(ByVal volts As Single) Implements IWaveformGenerator.SetPeakToPeakVoltage
        WriteOPC("VOLTage " & volts, Throughput.Fast)
    End Sub

    Public Overridable Sub SetWaveformShape(ByVal shape As WaveformShape) Implements IWaveformGenerator.SetWaveformShape
        WriteOPC("FUNCtion:SHAPe " & shape.ToString, Throughput.Fast)
    End Sub

    Public Overridable Sub SetOutputState(ByVal _state As State) Implements IWaveformGenerator.SetOutputState
    End Sub

    Public Overridable Sub SetSquareWaveDutyCycle(ByVal percentDutyCycle As Integer) Implements IWaveformGenerator.SetSquareWaveDutyCycle
        WriteOPC("PULSe:DCYCle " & CStr(Convert.ToString(percentDutyCycle)), Throughput.Fast)
    End Sub

    Public Overridable Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz) Implements IWaveformGenerator.SetFreq
        ' Convert.ToString on a Decimal keeps its scale, so 1.50D becomes "FREQuency 1.50 Hz",
        ' with a space before the unit name.
        WriteOPC("FREQuency " & CStr(Convert.ToString(frequency)) & " " & unit.ToString, Throughput.Fast)
    End Sub

    Public Overridable Sub SetBurstMode(mode As State) Implements IWaveformGenerator.SetBurstMode
        WriteOPC("BM:STAT " + mode.ToString.Remove(0, 1), Throughput.Fast)
    End Sub

    Public Overridable Sub SetBurstCount(ByVal count As Integer) Implements IWaveformGenerator.SetBurstCount
        WriteOPC("BM:NCYC " + count.ToString(), Throughput.Fast)
    End Sub

    Public Overridable Sub SetBurstPeriod(ByVal periodInMilliSeconds As Integer) Implements IWaveformGenerator.SetBurstPeriod
        ' The period is turned into a rate: 250 ms gives 250 / 1000 = 0.25 s, and 1 / 0.25 = 4 Hz.
        ' Because the arithmetic is Double, 0 ms gives Infinity rather than an exception.
        Dim rateInHz As Double = 1.0 / (periodInMilliSeconds / 1000.0)
        WriteOPC("BM:INT:RATE " & rateInHz & " HZ", Throughput.Fast)
    End Sub

    Public Overridable Sub SetPulseWidth(ByVal pulseWidth As Double, ByVal widthUnits As String) Implements IWaveformGenerator.SetPulseWidth
        ' The unit text is appended after a space without any check.
        WriteOPC(":PULSe:WIDTh " & pulseWidth & " " & widthUnits, Throughput.Fast)
    End Sub

    Public Overridable Sub SetPulsePeriod(ByVal pulsePeriod As Double, ByVal periodUnits As String) Implements IWaveformGenerator.SetPulsePeriod
        WriteOPC(":PULSe:PERiod " & pulsePeriod & " " & periodUnits, Throughput.Fast)
    End Sub

    Public Overridable Sub SetTriggerSource(ByVal source As TriggerSource) Implements IWaveformGenerator.SetTriggerSource
        WriteOPC("TRIGger:SOURce " & source.ToString, Throughput.Fast)
    End Sub

    Public Sub ToggleTrigger() Implements IWaveformGenerator.ToggleTrigger
        ' *TRG is the IEEE 488.2 trigger common command; it goes with TriggerSource.BUS set
        ' through SetTriggerSource.
        WriteOPC("*TRG", Throughput.Fast)
    End Sub

    Public Sub SetAmplitudePower(ByVal powerInDbm As Double) Implements IWaveformGenerator.SetAmplitudePower
        ' Uses the same VOLTage command as SetPeakToPeakVoltage but adds a DBM suffix, while
        ' SetPeakToPeakVoltage sends no unit.
        WriteOPC("VOLTage " & powerInDbm & " DBM", Throughput.Fast)
    End Sub

    Public Sub SetAmplitudeVpp(ByVal vppInVolt As Double) Implements IWaveformGenerator.SetAmplitudeVpp
        WriteOPC("VOLTage " & vppInVolt & " VPP", Throughput.Fast)
    End Sub

    Public Sub SetOutputPower(ByVal shape As WaveformShape, ByVal frequency As Decimal, ByVal frequencyUnit As FrequencyUnit, ByVal powerInDbm As Double) Implements IWaveformGenerator.SetOutputPower
        ' Builds one APPLy command that sets shape, frequency and amplitude together, with each
        ' unit written right after its number: SINusoid, 1000, Hz and -10 give "APPL:SINusoid
        ' 1000Hz, -10DBM".
        WriteOPC("APPL:" & shape.ToString & " " & frequency & frequencyUnit.ToString & ", " & powerInDbm & "DBM", Throughput.Fast)
    End Sub

    Public Sub SetOutputVpp(ByVal shape As WaveformShape, ByVal frequency As Decimal, ByVal frequencyUnit As FrequencyUnit, ByVal vppInVolt As Double) Implements IWaveformGenerator.SetOutputVpp
        WriteOPC("APPL:" & shape.ToString & " " & frequency & frequencyUnit.ToString & ", " & vppInVolt & "VPP", Throughput.Fast)
    End Sub

    Public Sub SetSyncState(ByVal _state As State) Implements IWaveformGenerator.SetSyncState
        WriteOPC("OUTPut:SYNC " + _state.ToString.Remove(0, 1), Throughput.Fast)
    End Sub

    Public Function GetSyncState() As State Implements IWaveformGenerator.GetSyncState
        Dim response As String = String.Empty
        QueryOPC("OUTPut:SYNC?", response, Throughput.Fast)
        ' Only an exact "ON" reply gives State.ON; any other text, including an empty response, is
        ' read as OFF.
        If response = "ON" Then
            Return State.ON
        Else
            Return State.OFF
        End If
    End Function

End Class
