Option Strict On
Option Explicit On

Imports Rendalor.Instrument

''' <summary>
''' This is the contract for every driver that Create returns. CreateIInstrument hands the same
''' object back typed as IInstrument, so callers cast to reach these members. Members without a
''' channel or trace argument act on the active channel or trace, so SetActiveChannel or
''' SetActiveTrace must come first when several are in use. Where the unit argument is optional,
''' leaving it out passes the FrequencyUnit member whose value is 0.
''' </summary>
Public Interface IVectorNetworkAnalyzer
    Inherits IInstrument

    ''' <summary>
    ''' The Set Active Trace commands sets the specified trace number to be the 
    ''' active trace.
    ''' Traces: 1 to 16
    ''' </summary>
    Sub SetActiveTrace(ByVal traceNumber As Integer)

    ''' <summary>
    ''' Queries the active trace number.
    ''' e.g. TRACe?
    ''' Traces: 1 to 16
    ''' </summary>
    Function GetActiveTrace() As Integer

    ''' <summary>
    ''' Sets the display format of the specified trace.
    ''' This does not affect the underlying data format.
    ''' </summary>
    Sub SetTraceFormat(ByVal traceNumber As Integer, _
                            ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType)

    ''' <summary>
    ''' Gets the display format of the specified trace.
    ''' This does not affect the underlying data format.
    ''' </summary>
    Function GetTraceFormat(ByVal traceNumber As Integer) _
                            As VectorNetworkAnalyzer_Base.DisplayType

    ''' <summary>
    ''' Sets the format of the active trace.
    ''' This does not affect the underlying data format.
    ''' </summary>
    Sub SetDisplayFormat(ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType)

    ''' <summary>
    ''' Sets the measurement parameter of the specified trace.
    ''' </summary>
    Sub SetMeasurementParameter(ByVal traceNumber As Integer, _
                            ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)

    ''' <summary>
    ''' Sets the measurement parameter of the active trace.
    ''' </summary>
    Sub SetMeasurementParameter(ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)

    ''' <summary>
    ''' Sets the measurement parameters for the active channel
    ''' </summary>
    Sub SetMeasurementParameter(ByVal measParamReceiverInput As VectorNetworkAnalyzer_Base.MeasurementParameter, _
                                ByVal measParamDrivePort As VectorNetworkAnalyzer_Base.MeasurementParameter)

    ''' <summary>
    ''' Specifies the measurement parameters for specified channel and trace.
    ''' </summary>
    Sub SetMeasurementParameter(ByVal channel As Integer, _
                                ByVal traceNumber As Integer, _
                                ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter, _
                                ByVal numerator As VectorNetworkAnalyzer_Base.MeasurementParameter, _
                                ByVal denominator As VectorNetworkAnalyzer_Base.MeasurementParameter, _
                                ByVal additionalParam As VectorNetworkAnalyzer_Base.MeasurementParameter)

    ''' <summary>
    ''' Sets the state of the specified marker on the active trace
    ''' </summary>
    Sub SetMarkerState(ByVal markerNumber As Integer, _
                            ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Executes the desired marker search on the active trace
    ''' </summary>
    Sub SetMarkerSearch(ByVal channel As Integer, _
                            ByVal searchType As VectorNetworkAnalyzer_Base.MarkerSearchType)

    ''' <summary>
    ''' Places the X value of the specified marker.
    ''' </summary>
    ''' <param name="xValue">The desired X value</param>
    ''' <param name="markerNumber">The marker number.  Markers: 1 to 10</param>
    Sub SetMarkerX(ByVal markerNumber As Integer, _
                            ByVal xValue As Decimal)

    ''' <summary>
    ''' Gets the X position of the specified marker on the active trace
    ''' </summary>
    Function GetMarkerX(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Gets the Y value of the specified marker on the active trace
    ''' </summary>
    Function GetMarkerY(ByVal markerNumber As Integer) As Decimal

    ''' <summary>
    ''' Sets the number of trace displayed on the VNA
    ''' </summary>
    ''' <param name="traceCount">
    ''' A single trace is displayed when set to 1
    ''' Traces: 1 to 16 
    ''' </param>
    Sub SetTraceCount(ByVal traceCount As Integer)

    ''' <summary>
    ''' Sets the current smoothing aperture, this defines the percent width of the
    ''' smoothing aperture.
    ''' </summary>
    Sub SetSmoothingAperture(ByVal smoothingPercent As Single)

    ''' <summary>
    ''' Gets the current smoothing aperture, this defines the percent width of the
    ''' smoothing aperture.
    ''' </summary>
    Function GetSmoothingAperture() As Single

    ''' <summary>
    ''' Sets smoothing state on the active trace
    ''' </summary>
    Sub SetSmoothingState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Queries to whether the smoothing is on or off on the active trace
    ''' </summary>
    Function GetSmoothingState() As InstrumentObject.State

    ''' <summary>
    '''  Sets the display scale (graticule units per division) of the active trace
    ''' </summary>
    Sub SetTracePerDivScale(ByVal yValue As Single)

    ''' <summary>
    ''' This overload takes the trace explicitly instead of acting on the active trace, so it can
    ''' change a trace without changing which trace is active.
    ''' </summary>
    Sub SetTracePerDivScale(ByVal traceNumber As Integer, _
                            ByVal yValue As Single)

    ''' <summary>
    ''' The result is a Single, the same type both setters take, so a value read here can be written
    ''' back unchanged.
    ''' </summary>
    Function GetTracePerDivScale(ByVal traceNumber As Integer) As Single

    ''' <summary>
    ''' Sets the Reference Level of the active trace
    ''' </summary>
    Sub SetTraceReferenceLevel(ByVal yValue As Integer)

    ''' <summary>
    ''' This is the trace-specific form. It takes a Single, while the active-trace form takes an
    ''' Integer. Under Option Strict On, a value read from GetTraceReferenceLevel needs an explicit
    ''' conversion before it can go to the one-argument form. CInt rounds it, so -12.5 becomes -12
    ''' and -12.7 becomes -13.
    ''' </summary>
    Sub SetTraceReferenceLevel(ByVal traceNumber As Integer, _
                                ByVal yValue As Single)

    ''' <summary>
    ''' The result is a Single, the same type as the trace-specific setter, so it can be written
    ''' back through that overload without conversion.
    ''' </summary>
    Function GetTraceReferenceLevel(ByVal traceNumber As Integer) As Single

    ''' <summary>
    ''' Sets the Reference Position of the active trace
    ''' This is the pixel from the top of the screen.  Data below the Reference
    ''' Position are positive, above the Reference Position are negative
    ''' </summary>
    Sub SetTraceReferencePosition(ByVal yValue As Integer)

    ''' <summary>
    ''' Both reference-position setters and the getter use Integer. This matches the pixel-based
    ''' position described on the active-trace form.
    ''' </summary>
    Sub SetTraceReferencePosition(ByVal traceNumber As Integer, _
                                ByVal yValue As Integer)

    ''' <summary>
    ''' The result is in the same Integer units the two setters take.
    ''' </summary>
    Function GetTraceReferencePosition(ByVal traceNumber As Integer) As Integer

    ''' <summary>
    ''' Sets the display layout, whether or not multiple channels are stacked or overlaid.
    ''' In windowed parameters dispaly mode, they can also be layered vertically or horizontally.
    ''' </summary>
    Sub SetTraceLayout(ByVal dispLayout As VectorNetworkAnalyzer_Base.DisplayLayout)

    ''' <summary>
    ''' Gets the display layout, whether channels are stacked or overlaid.
    ''' </summary>
    Function GetTraceLayout() As VectorNetworkAnalyzer_Base.DisplayLayout

    ''' <summary>
    ''' Gets data for log magnitude trace from the VNA
    ''' </summary>
    ''' <param name="logMagValue">Log magnitude value of each sweep point</param>
    ''' <returns>String containing error message if any. Returns Nothing, if no error</returns>
    Function GetTraceDataLogMag(ByVal numOfPoints As Integer, _
                                ByRef logMagValue As Decimal()) _
                                        As String

    ''' <summary>
    ''' Sets the Active Channel
    ''' </summary>
    Sub SetActiveChannel(ByVal channelNumber As Integer)

    ''' <summary>
    ''' Queries the active channel.
    ''' </summary>
    Function GetActiveChannel() As Integer

    ''' <summary>
    ''' Auto scales the data of the active trace
    ''' </summary>
    Sub AutoScale()

    ''' <summary>
    ''' Recalls the cal file giving the correction constants.
    ''' </summary>
    Sub RecallCalibrationFile(ByVal calFileName As String)

    ''' <summary>
    ''' Saves the cal file giving the correction constants.
    ''' </summary>
    Sub SaveCalibrationFile(ByVal calFileName As String)

    ''' <summary>
    ''' Deletes the specified file.
    ''' </summary>
    Sub DeleteFile(ByVal calFileName As String)

    ''' <summary>
    ''' Recalls the data file given the active trace.
    ''' </summary>
    Sub RecallDataFileToActiveTraceMemory(ByVal dataFileName As String)

    ''' <summary>
    ''' Sets the start frequency of the band.
    ''' </summary>
    Sub SetStartFreq(ByVal frequency As Decimal, _
                        Optional ByVal unit As InstrumentObject.FrequencyUnit = CType(0, InstrumentObject.FrequencyUnit))

    ''' <summary>
    ''' Gets the start frequency of the band.
    ''' </summary>
    Function GetStartFreq() As Decimal

    ''' <summary>
    ''' Sets the stop frequency of the band.
    ''' </summary>
    Sub SetStopFreq(ByVal frequency As Decimal, _
                        Optional ByVal unit As InstrumentObject.FrequencyUnit = CType(0, InstrumentObject.FrequencyUnit))

    ''' <summary>
    ''' Gets the stop frequency of the band.
    ''' </summary>
    Function GetStopFreq() As Decimal

    ''' <summary>
    ''' Sets the span of the frequency.
    ''' </summary>
    Sub SetFreqSpan(ByVal frequency As Decimal, _
                        Optional ByVal unit As InstrumentObject.FrequencyUnit = CType(0, InstrumentObject.FrequencyUnit))

    ''' <summary>
    ''' Gets the span of the frequency.
    ''' </summary>
    Function GetFreqSpan() As Decimal

    ''' <summary>
    ''' Sets the center freqnecy of the band.
    ''' </summary>
    Sub SetCenterFreq(ByVal frequency As Decimal, _
                        Optional ByVal unit As InstrumentObject.FrequencyUnit = CType(0, InstrumentObject.FrequencyUnit))

    ''' <summary>
    ''' Gets the center freqnecy of the band.
    ''' </summary>
    Function GetCenterFreq() As Decimal

    ''' <summary>
    ''' Sets the IF bandwidth.
    ''' </summary>
    Sub SetIFBW(ByVal iFBWInHz As Long)

    ''' <summary>
    ''' Sets the IF bandwidth.
    ''' </summary>
    Sub SetIFBW(ByVal iFBW As VectorNetworkAnalyzer_Base.IFBandwidth)

    ''' <summary>
    ''' Gets the IF bandwidth in Hz.
    ''' </summary>
    Function GetIFBW() As Long

    ''' <summary>
    ''' Sets turning the averaging function on or off.
    ''' </summary>
    Sub SetAverageState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the state of the averaging function.
    ''' </summary>
    Function GetAverageState() As InstrumentObject.State

    ''' <summary>
    ''' Sets the number of averages.
    ''' </summary>
    Sub SetAverageCount(ByVal avgCount As Integer)

    ''' <summary>
    ''' Gets the number of averages to which the counter is set
    ''' </summary>
    Function GetAverageCount() As Integer

    ''' <summary>
    ''' Gets the number of average sweep taken
    ''' </summary>
    Function GetAverageFillCount() As Integer

    ''' <summary>
    ''' Clear average fill count
    ''' </summary>
    Sub ClearAverageFillCount()

    ''' <summary>
    ''' Sets the sweep point.
    ''' </summary>
    Sub SetSweepPoint(ByVal numOfDataPoint As Long)

    ''' <summary>
    ''' Gets the sweep point.
    ''' </summary>
    Function GetSweepPoint() As Long

    ''' <summary>
    ''' Sets turning the RF Correction on or off.
    ''' </summary>
    Sub SetRFCorrectionState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Sets the holdmode of the hold function
    ''' </summary>
    Sub SetHoldFunction(ByVal holdMode As VectorNetworkAnalyzer_Base.HoldMode)

    ''' <summary>
    ''' Gets the holdmode from the hold function
    ''' </summary>
    Function GetHoldFunction() As VectorNetworkAnalyzer_Base.HoldMode

    ''' <summary>
    ''' Sets the averaging type.
    ''' </summary>
    Sub SetAverageType(ByVal avgType As VectorNetworkAnalyzer_Base.AverageType)

    ''' <summary>
    ''' Turns on or off the correction.
    ''' </summary>
    Sub SetCalibrationCorrectionState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the correction state.
    ''' </summary>
    Function GetCalibrationCorrectionState() As InstrumentObject.State

    ''' <summary>
    ''' Sets the current power level on both ports. 
    ''' </summary>
    ''' <param name="powerLevel">This is a value between -105.0 dBm to +10 dBm.</param>
    Sub SetPowerLevel(ByVal powerLevel As Double)

    ''' Sets the power level on specified port. 
    Sub SetPowerLevel(ByVal source As Integer, ByVal powerLevel As Double)
    ''' <summary>
    ''' Gets the current power level.
    ''' </summary>
    Function GetPowerLevel() As Double

    ''' <summary>
    ''' Gets the current power level for the specified port.
    ''' </summary>
    Function GetPowerLevel(ByVal vnaPort As Integer) As Double

    ''' <summary>
    ''' Sets the power coupling mode.
    ''' </summary>
    Sub SetPowerCouplingMode(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the power coupling mode.
    ''' </summary>
    Function GetPowerCouplingMode() As InstrumentObject.State

    ''' <summary>
    ''' Triggers a sweep.
    ''' </summary>
    Sub TriggerSweep()

    ''' <summary>
    ''' Triggers a sweep and returns when complete.
    ''' </summary>
    Sub TriggerSweepAndWait()

    ''' <summary>
    ''' Sets the User-Defined Receiver Parameter State on the active trace. 
    ''' </summary>
    Sub SetReceiverParamState(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined, ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the User-Defined Receiver Parameter State on the active trace. 
    ''' </summary>
    Function GetReceiverParamState(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined) As InstrumentObject.State

    ''' <summary>
    ''' Performs Receiver Calibration on the specified port
    ''' </summary>
    Sub PerformReceiverCal(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined, ByVal drivePort As Integer)

    ''' <summary>
    ''' Flat power state is set per port. No channel argument is taken, unlike the calibration and
    ''' multi-source members.
    ''' </summary>
    Sub SetFlatPowerState(ByVal port As Integer, ByVal state As InstrumentObject.State)
    ''' <summary>
    ''' Returns the state for a single port, as set by SetFlatPowerState for that port.
    ''' </summary>
    Function GetFlatPowerState(ByVal port As Integer) As InstrumentObject.State
    ''' <summary>
    ''' The target is a Double, like the level in SetPowerLevel. Setting a target is a separate call
    ''' from turning the state on with SetFlatPowerState.
    ''' </summary>
    Sub SetFlatPowerTarget(ByVal port As Integer, ByVal calPowerTargetValue As Double)
    ''' <summary>
    ''' Reads back the target for a single port, as stored by SetFlatPowerTarget.
    ''' </summary>
    Function GetFlatPowerTarget(ByVal port As Integer) As Double
    ''' <summary>
    ''' This takes only a file name and no port, whereas StoreFlatPowerCal names the port the data
    ''' belongs to. Which ports a loaded file affects is decided by the implementation.
    ''' </summary>
    Sub LoadFlatCoeff(ByVal flatPowerCalFile As String)
    ''' <summary>
    ''' Saves the flat power calibration for portNumber under flatPowerCalFile. LoadFlatCoeff takes
    ''' the same kind of file name to bring the data back.
    ''' </summary>
    Sub StoreFlatPowerCal(ByVal flatPowerCalFile As String, ByVal portNumber As Integer)

    ' Power Coefficients are used to calibrate source power when external sources are used in 
    ' multi-source mode.
    ''' <summary>
    ''' Loads the Power Coefficient cal files into the 37xxxx VNA.
    ''' </summary>
    ''' <param name="powerCoeffCalFile">The name of the file on the VNA 
    ''' where the power coeff constants exist.  EG "PwrGainCal08.mfcg.bin"</param>
    Sub LoadMFCGLinCoeff(ByVal powerCoeffCalFile As String)
    ''' <summary>
    ''' Gets the current state of Multi Source Faster Power Correction.
    ''' </summary>
    Function GetMFCGPowerCorrState(ByVal portNumber As Integer) As InstrumentObject.State


    ''' <summary>
    ''' Clear All channels in Multi Source Mode. This clears all the Multi Source lists. 
    ''' </summary>
    Sub ClearAllMultiSource(ByVal channel As Integer)
    ''' <summary>
    ''' Sets Multi Source state to ON|OFF
    ''' ON - Turns Multi Source mode ON for the given Channel.
    ''' OFF - Turns  Multi Source mode OFF for the given Channel.
    ''' </summary>
    Sub SetMultiSourceState(ByVal channel As Integer, ByVal state As InstrumentObject.State)
    ''' <summary>
    ''' Gets whether Multi Source mode is ON|OFF
    ''' </summary>
    Function GetMultiSourceState(ByVal channel As Integer) As InstrumentObject.State
    ''' <summary>
    ''' Sets the last defined receiver multiplier for multi source sweep.
    ''' </summary>
    Sub SetMultiSourceLastDefinedReceiverMultiplier(ByVal channel As Integer, ByVal rcvrMultiplier As Integer)
    ''' <summary>
    '''  Gets the last defined receiver multiplier for multi source sweep. 
    ''' </summary>
    Function GetMultiSourceLastDefinedReceiverMultiplier(ByVal channel As Integer) As Integer

    ''' <summary>
    ''' Sets the last defined Receiver Source multiplier for multi source sweep. 
    ''' </summary>
    Sub SetMultiSourceLastDefinedReceiverSourceMultiplier(ByVal channel As Integer, ByVal rcvrSrcRcvrMultiplier As Integer)
    ''' <summary>
    ''' Gets the last defined Receiver Source multiplier for multi source sweep. 
    ''' </summary>
    Function GetMultiSourceLastDefinedReceiverSourceMultiplier(ByVal channel As Integer) As Integer

    ''' <summary>
    ''' Sets the last defined Start frequency for Multi Source sweep. 
    ''' </summary>
    Sub SetMultiSourceLastDefinedStartFrequency(ByVal channel As Integer, ByVal frequency As Decimal)
    ''' <summary>
    ''' Gets the last defined Start frequency for Multi Source sweep. 
    ''' </summary>
    Function GetMultiSourceLastDefinedStartFrequency(ByVal channel As Integer) As Decimal

    ''' <summary>
    ''' Sets the last defined Stop frequency for Multi Source sweep. 
    ''' </summary>
    Sub SetMultiSourceLastDefinedStopFrequency(ByVal channel As Integer, ByVal frequency As Decimal)
    ''' <summary>
    ''' Gets the last defined Stop frequency for Multi Source sweep. 
    ''' </summary>
    Function GetMultiSourceLastDefinedStopFrequency(ByVal channel As Integer) As Decimal

    ''' <summary>
    ''' Ends Multi Source Definition and starts Measurements. 
    ''' </summary>
    Sub SetMultiSourceDone(ByVal channel As Integer)

    ''' <summary>
    ''' Turns the source on or off during a multi-source instrument state when 
    ''' defining the different receiver/receiver source/external source connections 
    ''' for each source frequency. 
    ''' Sources: 1...n
    ''' where n is the maximum port or source number depending on the VNA type
    ''' </summary>
    Sub SetInternalMultiSourceState(ByVal channel As Integer, ByVal source As Integer, ByVal state As VectorNetworkAnalyzer_Base.MSourceInternalSourceState)

    ''' <summary>
    ''' Turns the source on or off during a multi-source instrument state when 
    ''' defining the different receiver/receiver source/external source connections 
    ''' for each source frequency
    ''' Sources: 1...n
    ''' where n is the maximum port or source number depending on the VNA type.
    ''' </summary>
    Function GetInternalMultiSourceState(ByVal channel As Integer, ByVal source As Integer) As VectorNetworkAnalyzer_Base.MSourceInternalSourceState

    ''' <summary>
    ''' Sets the current multi-rcvr frequency source to the selected Receiver CW frequency.
    ''' </summary>
    Sub SetMultiSourceReceiverCWState(ByVal channel As Integer, ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets the current multi-rcvr frequency source state of the Receiver CW frequency.
    ''' </summary>
    Function GetMultiSourceReceiverCWState(ByVal channel As Integer) As InstrumentObject.State

    ''' <summary>
    ''' Sets the current multi-rcvr frequency source to the selected Receiver Source CW frequency. 
    ''' </summary>
    Sub SetMultiSourceReceiverSourceCWState(ByVal channel As Integer, ByVal state As InstrumentObject.State)
    ''' <summary>
    ''' Gets the current multi-rcvr frequency source to the selected Receiver Source CW frequency.
    ''' </summary>
    Function GetMultiSourceReceiverSourceCWState(ByVal channel As Integer) As InstrumentObject.State

    ''' <summary>
    ''' Sets the value of the external programmable power level for source 1 or 2. 
    ''' </summary>
    Sub SetExternalSourceState(ByVal channel As Integer, ByVal source As Integer, ByVal state As InstrumentObject.State)
    ''' <summary>
    ''' Gets the current value of the external programmable power level for source 1 or 2. 
    ''' </summary>
    Function GetExternalSourceState(ByVal channel As Integer, ByVal source As Integer) As InstrumentObject.State

    ''' <summary>
    ''' Sets an external programmable power source to the specified power 
    ''' in dBm (or specified current units) when in multi-source mode. The external 
    ''' programmable power source is connected to the VNA GPIB connection. 
    ''' </summary>
    Sub SetExternalSourcePower(ByVal source As Integer, ByVal powerLevel As Double)

    ''' <summary>
    ''' Gets the external programmable power source level. 
    ''' </summary>
    Function GetExternalSourcePower(ByVal source As Integer) As Double

    ''' <summary>
    ''' Clears the VNA error queue.
    ''' This command empties the VNA error queue, which can eventually be filled with 
    ''' errors, causing newer errors to not be queued. 
    ''' e.g. ERRor:EXTended:CLEar
    ''' </summary>
    Sub ClearErrorQueue()

    ''' <summary>
    ''' Returns a string of all messages in the error queue. 
    ''' Each error element is separated by a comma; the first item returned is 
    ''' the oldest error in the queue. 
    ''' </summary>
    Function GetErrorQueue() As String

    ''' <summary>
    ''' Queries (and then clears) the next error in the error queue. 
    ''' e.g. SYSTem:ERRor? returns -485,"Mismatch, check units"
    ''' </summary>
    Function GetSystemError() As String

    ''' <summary>
    ''' Turns the auto IF BW cal on or off
    ''' </summary>
    Sub SetAutoIfCalState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Sets the current transfer data block header type to extended or verbose. 
    ''' 'VERBOSE' ASCII and verbose IEEE binary data header options. 
    ''' 'EXTENDED' ASCII protocol or extended IEEE binary data header options. 
    ''' </summary>
    Sub SetDataBlockHeaderType(ByVal headerType As VectorNetworkAnalyzer_Base.DataBlockHeaderType)

    ''' <summary>
    ''' Sets the current transfer data block header type to extended or verbose. 
    ''' </summary>
    Function GetDataBlockHeaderType() As VectorNetworkAnalyzer_Base.DataBlockHeaderType

    ''' <summary>
    ''' Sets format of data transferred between the PC and VNA in the 37xxxB.
    ''' </summary>
    Sub SetDataBlockFormat(ByVal blockFormat As VectorNetworkAnalyzer_Base.DataBlockFormat)

    ''' <summary>
    ''' Gets format of data transferred between the PC and VNA in the 37xxxB.
    ''' </summary>
    Function GetDataBlockFormat() As VectorNetworkAnalyzer_Base.DataBlockFormat

    ''' <summary>
    ''' Turns on or off the ASCII data transfer format enhancement. This command 
    ''' applies when SYST:BLOC:FORM is set to ASC. This command is only available 
    ''' when the VNA block data header type is set to extended via SYSTem:BDATa:HEADer. 
    ''' </summary>
    Sub SetDataBlockAsciiEnhancementState(ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets ON|OFF indicating whether ASCII data transfer format enhancement is on/off. 
    ''' </summary>
    Function GetDataBlockAsciiEnhancementState() As InstrumentObject.State

    ''' <summary>
    ''' Extract Data from the Active Trace of specified channel. 
    ''' Specify array capacity to be same as size of Trace Data. 
    ''' </summary>
    ''' <param name="channel">Active Channel</param>
    ''' <param name="traceResult">Array to extract Trace Data from the Active Trace</param>
    Sub GetTraceDataOnActiveTrace(ByVal channel As Integer, ByRef traceResult() As Double)

    ''' <summary>
    ''' Extract Frequency Data values from the Active Trace of specified channel. 
    ''' Specify array capacity to be same as length of Trace Data.  
    ''' </summary>
    ''' <param name="channel">Active Channel</param>
    ''' <param name="frequencyListResult">Array to extract List of Frequency Values from the Active Trace</param>
    Sub GetFrequencyPointsValuesOnActiveTrace(ByVal channel As Integer, ByRef frequencyListResult() As Double)

    ''' <summary>
    ''' Sets the VNA to use linear sweeping.This command sets the sweep type for 
    ''' the specified channel to linear. 
    ''' </summary>
    Sub SetSweepType(ByVal channel As Integer, ByVal sweepType As VectorNetworkAnalyzer_Base.SweepType)

    ''' <summary>
    ''' Gets the VNA to use linear sweeping.This command sets the sweep type for 
    ''' the specified channel to linear. 
    ''' </summary>
    Function GetSweepType(ByVal channel As Integer) As VectorNetworkAnalyzer_Base.SweepType

    ''' <summary>
    ''' Sets VNA to sweep in CW Mode
    ''' </summary>
    Sub SetCwSweepModeState(ByVal channel As Integer, ByVal state As InstrumentObject.State)

    ''' <summary>
    ''' Gets whether the VNA sweeps in CW Mode
    ''' </summary>
    Function GetCwSweepModeState(ByVal channel As Integer) As InstrumentObject.State

    ''' <summary>
    ''' Sets frequency of the VNA to CW Frequency
    ''' </summary>
    Sub SetCwFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = CType(0, InstrumentObject.FrequencyUnit))

    ''' <summary>
    ''' Gets the current CW Frequency on which the CW sweeps
    ''' </summary>
    Function GetCwFreq(ByVal channel As Integer) As Decimal

    ''' <summary>
    ''' Sets the number of points on which the VNA sweeps in CW Mode
    ''' </summary>
    Sub SetCwSweepPoint(ByVal channel As Integer, ByVal cwPoints As Long)

    ''' <summary>
    ''' Gets the number of points on which the VNA sweeps in CW Mode
    ''' </summary>
    Function GetCwSweepPoint(ByVal channel As Integer) As Long

    ''' <summary>
    ''' Specifies the current CW Mode as discrete mode from the frequency list.
    ''' </summary>
    Sub SetDiscreteFrequencyListMHz(ByVal freqList As List(Of Decimal), ByVal sweepPointsCountExpected As Integer)

    ''' <summary>
    ''' Sets the calibration type to be performed.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="calType">Calibration type value</param>
    Sub SetCorrectionCalibrationType(ByVal channel As Integer, ByVal calType As VectorNetworkAnalyzer_Base.CalibrationType)

    ''' <summary>
    ''' Sets the calibration type to be performed.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="calType">Calibration type value</param>
    Sub SetCalibrationType(ByVal channel As Integer, ByVal calType As VectorNetworkAnalyzer_Base.CalibrationType)

    ''' <summary>
    ''' Specify the calibration method for test port setup.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="method">Calibration method</param>
    Sub SetCorrectionCalibrationMethod(ByVal channel As Integer, ByVal method As VectorNetworkAnalyzer_Base.CalibrationMethod)

    ''' <summary>
    ''' Specify the calibration method for test port setup.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="method">Calibration method</param>
    Sub SetCalibrationMethod(ByVal channel As Integer, ByVal method As VectorNetworkAnalyzer_Base.CalibrationMethod)

    ''' <summary>
    ''' Sets the calibration line type.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="line">Calibration line type value</param>
    Sub SetCorrectionCalibrationLineType(ByVal channel As Integer, ByVal line As VectorNetworkAnalyzer_Base.CalibrationLineType)

    ''' <summary>
    ''' Select a calibration load type. 
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="line">Calibration line type value</param>
    Sub SetCorrectionCalibrationLoadType(ByVal channel As Integer, ByVal line As VectorNetworkAnalyzer_Base.CalibrationLoadType)

    ''' <summary>
    ''' Sets the Calibration Connector type
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="port">Port number</param>
    ''' <param name="line">Calibration Connector type</param>
    Sub SetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer, ByVal line As VectorNetworkAnalyzer_Base.CalibrationConnectorType)

    ''' <summary>
    ''' Measure the open standard for calibration.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="port">Dut port number</param>
    Sub PerformMeasureOPENCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)

    ''' <summary>
    ''' Measure the short standard for calibration.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="port">Dut port number</param>
    Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)

    ''' <summary>
    ''' Measure the short standard for calibration.
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="port">Dut port number</param>
    ''' <param name="shortNumber"> Specify which cal short kit to measure.
    ''' Some Calkits have more than one short in a cal-kit</param>
    Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer, ByVal shortNumber As Integer)

    ''' <summary>
    ''' Measures the load standard.Used in calibration
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    ''' <param name="port">Dut port number</param>
    Sub PerformMeasureLOADCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)

    ''' <summary>
    ''' Calculates the error terms and saves the calibration coefficients
    ''' </summary>
    ''' <param name="channel">Active channel</param>
    Sub CalculateAndSaveCalibrationCoefficients(ByVal channel As Integer)

    ''' <summary>
    ''' Sets the desired application Mode.
    ''' </summary>
    ''' <param name="appNumber">Specifies the Application Mode</param>
    ''' <param name="waitTimeInSec">Specifies the Time in seconds to wait 
    ''' for application modes to load</param>
    ''' <remarks>Use compile safe option for derived class specific
    ''' values of the parameter</remarks>
    Sub VerifyAndSelectMode(ByVal appNumber As VectorNetworkAnalyzer_Base.ApplicationNumber, _
                            Optional ByVal waitTimeInSec As Integer = 60)
End Interface
