Option Explicit On
Option Strict On

''' <summary>
''' Every implementation must also satisfy IInstrument, and adding or changing a member here
''' forces a matching change in each class that implements this interface. The frequency setters
''' take a Decimal with a FrequencyUnit that defaults to Hz. A caller who means 1.5 GHz but
''' omits the unit therefore sets 1.5 Hz; pass FrequencyUnit.GHz or 1500000000. RBW and VBW take
''' a Long, so fractional values cannot be passed: 1.5 kHz must be given as 1500 with the Hz
''' default, and with Option Strict On a Decimal argument needs an explicit conversion. The
''' marker X and Y values carry no unit of their own. Only the SetMarkerToXValue overload with
''' the string unit states it, and the other marker methods depend on the unit currently set in
''' the instrument. TriggerSweepAndWaitForSweepToComplete has two overloads, with and without an
''' average count, so callers choose between them by argument count.
''' </summary>
Public Interface ISpectrumAnalyzer
    Inherits Rendalor.Instrument.IInstrument

    'FREQUENCY SPAN CONTROL LOGIC (START, CENTER, STOP, SPAN)

    ''' <summary>
    ''' Sets the Center Freq
    ''' </summary>
    ''' <param name="frequency">The new center frequency</param>
    ''' <param name="units">The units of the frequency</param>
    Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Sets the FreqSpan
    ''' </summary>
    ''' <param name="frequency">The new freq span</param>
    ''' <param name="units">The units of the frequency</param>
    Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Sets the Start Freq
    ''' </summary>
    ''' <param name="frequency">The new start frequency</param>
    ''' <param name="units">The units of the frequency</param>
    Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Sets the Stop Freq
    ''' </summary>
    ''' <param name="frequency">The new stop frequency</param>
    ''' <param name="units">The units of the frequency</param>
    Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Sets the External Reference State
    ''' </summary>
    ''' <param name="state">On       = Ext Ref is On
    ''' Off      = Ext Ref is Off</param>
    Sub SetExtRefState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the Start Freq
    ''' </summary>
    ''' <returns>The start frequency</returns>
    Overloads Function GetStartFreq() As Decimal

    ''' <summary>
    ''' Gets the Stop Freq
    ''' </summary>
    ''' <returns>The stop frequency</returns>
    Overloads Function GetStopFreq() As Decimal

    ''' <summary>
    ''' Gets the Freq Span
    ''' </summary>
    ''' <returns>The frequency span</returns>
    Overloads Function GetFreqSpan() As Decimal

    ''' <summary>
    ''' Gets the Center Freq
    ''' </summary>
    ''' <returns>The center frequency</returns>
    Overloads Function GetCenterFreq() As Decimal

    ''' <summary>
    ''' Gets status of whether the instrument is locked to the external reference
    ''' </summary>
    ''' <returns>Boolean</returns>
    Function IsLockedToExtRef() As Boolean

    ''' <summary>
    ''' Sets the Input Attenuation in unit of dB in manual mode
    ''' </summary>
    ''' <param name="attenIndB">The input Attenuation in dB</param>
    Sub SetInputAttenuation(ByVal attenIndB As Integer)

    ''' <summary>
    ''' Sets the Input Attenuation to auto 
    ''' </summary>
    ''' <param name="inputAttenState">
    ''' On     = Input attenuation automatically be changed without asking
    ''' </param>
    Sub SetInputAttenuationAuto(ByVal inputAttenState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the Preamplifier State
    ''' </summary>
    ''' <param name="preampState">On     = Preamp is On</param>
    Sub SetPreampState(ByVal preampState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the Ref Level 
    ''' </summary>
    Sub SetRefLevel(ByVal refLevel As Single)

    ''' <summary>
    ''' Sets the Y scale
    ''' </summary>
    Sub SetYScale(ByVal dBmPerDiv As Single)

    ''' <summary>
    ''' Sets the RBW value
    ''' </summary>
    Sub SetRBW(ByVal RBWValue As Long, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Set RBW Auto 
    ''' </summary>
    Sub SetRBWAuto(ByVal autoRWBState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the VBW value
    ''' </summary>
    Sub SetVBW(ByVal VBWValue As Long, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)

    ''' <summary>
    ''' Set VBW Auto 
    ''' </summary>
    Sub SetVBWAuto(ByVal autoVBWState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the state of a marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker to set the state of</param>
    ''' <param name="markerState">On       = Marker is On
    ''' Off      = Marker is Off</param>
    Sub SetMarkerState(ByVal markerNumber As Integer, ByVal markerState As InstrumentObject.State)

    ''' <summary>
    ''' This function turns marker counter On/Off 
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker to set the state of</param>
    ''' <param name="markerState">On       = Marker is On
    ''' Off      = Marker is Off</param>
    Sub SetMarkerCountState(ByVal markerNumber As Integer, ByVal markerState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the X Value of the marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker</param>
    ''' <param name="xValue">The X Value to set the marker At
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</param>
    Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)

    ''' <summary>
    ''' Sets the X Value of the marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker</param>
    ''' <param name="xValue">The X Value to set the marker to</param>
    ''' <param name="xUnit">The unit of the X vale</param>
    Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal, ByVal xUnit As String)

    ''' <summary>
    ''' Sets the marker to the Peak
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker</param>
    Sub SetMarkerToPeak(ByVal markerNumber As Integer)

    ''' <summary>
    ''' Gets the X Value of the marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker</param>
    ''' <returns>The X Value of the marker
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</returns>
    Function GetMarkerXValue(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Gets the Y Value of the marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the marker</param>
    ''' <returns>The Y Value of the marker
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</returns>
    Function GetMarkerYValue(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Sets the state of the Delta marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the  Delta marker to set the state of</param>
    ''' <param name="markerState">On       = Marker is On
    ''' Off      = Marker is Off</param>
    Sub SetDeltaMarkerState(ByVal markerNumber As Integer, ByVal markerState As InstrumentObject.State)

    ''' <summary>
    ''' Sets the X Value of the Delta marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the Delta marker</param>
    ''' <param name="xValue">The X Value to set the Delta marker At
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</param>
    Sub SetDeltaMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)

    ''' <summary>
    ''' Gets the X Value of the  Delta marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the  Delta marker</param>
    ''' <returns>The X Value of the  Delta marker
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</returns>
    Function GetDeltaMarkerXValue(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Gets the Y Value of the  Delta marker
    ''' </summary>
    ''' <param name="markerNumber">The number of the Delta marker</param>
    ''' <returns>The Y Value of the  Delta marker
    ''' ****NOTE THE UNIT USED DEPENDS ON WHAT IS SET IN THE INSTRUMENT****</returns>
    Function GetDeltaMarkerYValue(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Gets the trace data for the specified trace in comma seperated list (ASCII)
    ''' </summary>
    ''' <param name="traceNumber">The number of the trace to get the trace from</param>
    ''' <returns>The trace data in comma seperated list (ASCII)</returns>
    Function GetTraceData(ByVal traceNumber As Integer) As String

    ''' <summary>
    ''' Required to maintain over all data points at FSW 
    ''' </summary>
    ''' <param name="numberOfDataPoints">number of data points to set</param>
    Sub SetDataPoints(ByVal numberOfDataPoints As Integer)

    ''' <summary>
    ''' Required to get the number of data points really needed to retrieves the trace data
    ''' </summary>
    ''' <returns> number of data points to set</returns>
    Function GetDataPoints() As Integer

    ''' <summary>
    ''' Sets the sweep mode to fresh, repetitive or single sweep
    ''' </summary>
    ''' <param name="sweepMode">Single   = Single Sweep
    ''' Repetitive  = Repetitive Sweep
    ''' Fresh   = Fresh Sweep</param>
    Sub SetSweepMode(ByVal sweepMode As SpectrumAnalyzer_Base.SweepModeEnum)

    ''' <summary>
    ''' Sets the detection method from SpectrumAnalyzer_Base.DetectionMethodEnum, so only the
    ''' values defined in that enum can be passed.
    ''' </summary>
    Sub SetDetectionMethod(ByVal detectionMethod As SpectrumAnalyzer_Base.DetectionMethodEnum)

    ''' <summary>
    ''' Sets the Trace Averaging Type as video,RMS, LOG average
    ''' </summary>
    ''' <param name="averagingType"></param>
    Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)

    ''' <summary>
    ''' Sets the average count of number of sweeps to be avarage
    ''' </summary>
    ''' <param name="traceCount">Averaging count</param>
    Sub SetTraceAveragingCount(ByVal traceCount As Integer)

    ''' <summary>
    ''' gets number of sweeps to be avarage
    ''' </summary>
    Function GetTraceAveragingCount() As Integer

    ''' <summary>
    ''' Triggers a sweep
    ''' </summary>
    Sub TriggerSweep()

    ''' <summary>
    ''' Gets status of whether the sweep is complete
    ''' </summary>
    ''' <returns>Boolean</returns>
    Function IsSweepComplete() As Boolean

    ''' <summary>
    ''' Gets Ref Level 
    ''' </summary>
    Function GetRefLevel() As Single

    ''' <summary>
    ''' Sets the sweep time for spectrum analyzer mode
    ''' </summary>
    ''' <param name="sweepTimeSecond"></param>
    Sub SetSweepTime(ByVal sweepTimeSecond As Single)

    ''' <summary>
    ''' Sets the trigger type
    '''</summary>
    ''' <param name="trigType"></param>
    Sub SetTriggerType(ByVal trigType As SpectrumAnalyzer_Base.TriggerType)

    ''' <summary>
    ''' Sets the trigger source
    '''</summary>
    ''' <param name="trigSource"></param>
    Sub SetTriggerSource(ByVal trigSource As SpectrumAnalyzer_Base.TriggerSource)

    ''' <summary>
    ''' Sets the trigger delay (delay between Trigger receive & Sweep start)
    ''' Sets trigger delay for pulse trigger type for pulse width and pulse interval
    ''' </summary>
    ''' <param name="delay"></param>
    ''' <param name="units"></param>
    Sub SetTriggerVideoDelay(ByVal delay As Double, ByVal units As String)

    ''' <summary>
    ''' Enables the trigger mode(ON) and disables the free run mode(OFF).
    ''' </summary>
    ''' <param name="state"></param>
    Sub SetTriggerState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Sets the slope of the external trigger signal
    ''' </summary>
    ''' <param name="triggerNum">1 = third party software
    ''' 2 = trigger alignment software</param>
    ''' <param name="slopeType"></param>
    Sub SetExternalTriggerSlope(ByVal slopeType As SpectrumAnalyzer_Base.TriggerSlope, Optional ByVal triggerNum As Integer = 1)

    ''' <summary>
    ''' Sets the Trigger type, source, slope and video delay and then triggers single
    ''' sweep and waits till the sweep is completed
    ''' </summary>
    Sub TriggerSweepAndWaitForSweepToComplete()

    ''' <summary>
    ''' Sets the Trigger type, source, slope and average count and then triggers
    ''' single sweep and waits till the sweep is completed
    ''' </summary>
    Sub TriggerSweepAndWaitForSweepToComplete(ByVal averageCount As Integer)

    ''' <summary>
    ''' checks the application number and makes it active in the instrument. This function
    ''' will return if already the same application is active or will activate the passed application
    ''' number ( Displayed As waitmessge in UI Client)
    ''' </summary>
    ''' <param name="appNumber">Spec An Application number</param>
    ''' <param name="waitTimeInSec">Maximum wait time in seconds</param>
    Sub VerifyAndSelectMode(ByVal appNumber As SpectrumAnalyzer_Base.ApplicationNumber, Optional waitTimeInSec As Integer = 60)

    ''' <summary>
    ''' Performs initianl configurations
    ''' </summary>
    Sub Preset()

    ''' <summary>
    ''' Resets the sweep
    ''' </summary>
    Sub ResetSweep()

    ''' <summary>
    ''' Returns the specified value in dBm of the average noise level as set
    ''' in the sprectrum analyzer
    ''' </summary>
    ''' <param name="frequency">Frequency at which the average noise level is to be measured</param>
    ''' <param name="units">FrequencyUnit.Hz
    ''' FrequencyUnit.kHz
    ''' FrequencyUnit.MHz
    ''' FrequencyUnit.GHz</param>
    ''' <returns>Specified value in dBm of noise level. </returns>
    Function GetDisplayedAverageNoiseLevelSpec(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) As Decimal

End Interface
