Imports Rendalor.Instrument

''' <summary>
''' Adds handheld-only controls to ISpectrumAnalyzer. CreateRendalorHHSPA returns this type for the
''' HandHeld, Raptor and UltraPortable drivers, so a member added here must be provided by each of
''' them.
''' </summary>
Public Interface IRendalorHandheldSpectrumAnalyzer
    Inherits ISpectrumAnalyzer

    ''' <summary>
    ''' Set Trace Avg Type
    ''' </summary>
    ''' <param name="averagingType">Trace Average Type</param>
    Overloads Sub SetTraceAveragingType(ByVal averagingType As Rendalor_Handheld.TraceAvgTypeEnum)

    ''' <summary>
    ''' Sweep Suspends Measurement
    ''' </summary>
    Sub SuspendMeasurement()

    ''' <summary>
    ''' Set Reference Output
    ''' </summary>
    ''' <param name="refState">Reference output Option ON or OFF</param>
    Sub SetReferenceOutputState(ByVal refState As Rendalor.Instrument.InstrumentObject.State)

    ''' <summary>
    ''' Get Reference Output
    ''' </summary>
    ''' <returns>Reference Output</returns>
    Function GetReferenceOutputState() As Rendalor.Instrument.InstrumentObject.State

    ''' <summary>
    ''' Set Span To RBW Ratio
    ''' </summary>
    ''' <param name="spanToRBWRatio">Span to RBW Ratio</param>
    Sub SetSpanToRBWRatio(ByVal spanToRBWRatio As Integer)

End Interface
