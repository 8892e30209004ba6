' Declares the interfaces that signal generator drivers implement. ISignalGenerator adds
' frequency, power, RF output, pulse modulation, power protection and mode selection members to
' IInstrument. IRendalorSignalGenerator and IVectorSignalGenerator each build on it: the first
' adds DAC and line-state setters, and the second adds digital modulation and the loading and
' deletion of modulation patterns. The option types come from SignalGenerator_Base,
' VectorSignalGenerator_Base and InstrumentObject.
Imports Rendalor.Instrument

Public Interface IRendalorSignalGenerator
    Inherits ISignalGenerator
    Sub SetYTOCFDAC(ByVal dacValue As Integer)

    Sub SetCWFilterModeState(ByVal state As InstrumentObject.State)


    Sub SetEXTFMModeState(ByVal state As InstrumentObject.State)


    Sub SetFMEnableLineState(ByVal state As InstrumentObject.State)
End Interface

Public Interface ISignalGenerator
    Inherits IInstrument

    ReadOnly Property MaxFrequency() As Decimal
    ReadOnly Property MinFrequency() As Decimal
    ReadOnly Property RatedOutputPower() As Double
    Property IgnoreRFUnleveled() As Boolean
    Property CheckStatusByte() As Boolean

    ''' <summary>
    ''' unit defaults to the FrequencyUnit member whose value is 0. The vector base implementation
    ''' appends the unit's name directly after the number in its FREQ command.
    ''' </summary>
    Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = 0)
    Sub SetPower(ByVal powerInDBm As Double)
    Sub SetRFOutputOn()
    Sub SetRFOutputOff()
    Sub SetRFStateAtReset(ByVal onOff As InstrumentObject.State)
    Function GetTemperature() As Double
    Function IsRFOutputUnleveled() As Boolean
    Sub SetPulseModulationSource(ByVal pulseSource As SignalGenerator_Base.PulseModulationSource)
    Sub SetPulseModulationPolarity(ByVal polarity As SignalGenerator_Base.PulseModulationPolarity)
    Sub SetPulseModulationState(ByVal state As InstrumentObject.State)
    Function GetPulseModulationState() As InstrumentObject.State
    Sub SetStepAttenuatorCouplingState(ByVal attenState As InstrumentObject.State)
    Sub ClearPowerProtectionTrippedStatus()
    Sub SetPowerProtectionState(ByVal state As InstrumentObject.State)
    ''' <summary>
    ''' waitTimeInSec defaults to 60 seconds. VectorSignalGenerator_Base implements this method as a
    ''' no-op, so neither argument is used there.
    ''' </summary>
    Sub VerifyAndSelectMode(ByVal appNumber As SignalGenerator_Base.ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
End Interface

Public Interface IVectorSignalGenerator
    Inherits ISignalGenerator

    Overloads Sub SetDigitalModState(ByVal state As InstrumentObject.State)
    Overloads Sub SetModulationPattern(ByVal patternParam As VectorSignalGenerator_Base.PatternParameter)
    Overloads Sub DeleteModulationPattern(ByVal patternParam As VectorSignalGenerator_Base.PatternParameter)
    Overloads Sub DeleteAllModulationPatterns()

End Interface
