Imports Rendalor.Instrument

''' <summary>
''' Both operations take enums declared on SwitchDriver_Base, so every implementer depends on
''' that class.
''' </summary>
Public Interface ISwitchDriver
    Inherits IInstrument

    'This interface can be expanded by adding any necessary common switch functions
    Sub SetAttenuationLevel(ByVal attenPort As SwitchDriver_Base.Atten_Port, ByVal attenValue As SwitchDriver_Base.Atten_Value)
    Sub SetAttenuationSection(ByVal attenPort As SwitchDriver_Base.Atten_Port, ByVal attenSection As SwitchDriver_Base.Atten_Section)

End Interface
