''' <summary>
''' Contract for a function generator built on IInstrument: callers set the shape, frequency,
''' amplitude, DC offset, pulse timing, burst and trigger settings, and can switch the main and sync
''' outputs. Amplitude can be given as peak-to-peak volts or as dBm. SetOutputVpp and SetOutputPower
''' set shape, frequency and amplitude in a single call. Shape and trigger source are enums on
''' WaveformGenerator_Base, and frequency unit and state are enums on InstrumentObject. GetSyncState
''' is the only query; every other member only writes a setting.
''' </summary>
Public Interface IWaveformGenerator
    Inherits IInstrument

    Sub SetAmplitudePower(ByVal powerInDbm As Double)

    Sub SetAmplitudeVpp(ByVal vppInVolt As Double)

    Sub SetBurstCount(ByVal count As Integer)

    Sub SetBurstMode(ByVal mode As InstrumentObject.State)

    Sub SetBurstPeriod(ByVal periodInMilliSeconds As Integer)

    Sub SetDCOffset(ByVal offset As Single)

    Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    Sub SetOutputVpp(ByVal shape As WaveformGenerator_Base.WaveformShape, ByVal frequency As Decimal, ByVal frequencyUnit As InstrumentObject.FrequencyUnit, ByVal vppInVolt As Double)

    Sub SetOutputPower(ByVal shape As WaveformGenerator_Base.WaveformShape, ByVal frequency As Decimal, ByVal frequencyUnit As InstrumentObject.FrequencyUnit, ByVal powerInDbm As Double)

    Sub SetOutputState(ByVal _state As InstrumentObject.State)

    Sub SetPeakToPeakVoltage(ByVal volts As Single)

    Sub SetSquareWaveDutyCycle(ByVal percentDutyCycle As Integer)

    Sub SetTriggerSource(ByVal source As WaveformGenerator_Base.TriggerSource)

    Sub SetWaveformShape(ByVal shape As WaveformGenerator_Base.WaveformShape)

    Sub ToggleTrigger()

    Sub SetSyncState(ByVal _state As InstrumentObject.State)

    Function GetSyncState() As InstrumentObject.State

    Sub SetPulseWidth(ByVal pulseWidth As Double, ByVal widthUnits As String)

    Sub SetPulsePeriod(ByVal pulseWidth As Double, ByVal widthUnits As String)
End Interface
