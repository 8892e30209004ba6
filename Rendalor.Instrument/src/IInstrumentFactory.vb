''' <summary>
''' Builds an IInstrument from a model number, hardware interface type and address.
''' </summary>
Public Interface IInstrumentFactory
    Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument
End Interface
