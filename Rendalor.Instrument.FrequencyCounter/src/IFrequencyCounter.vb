' Declares the frequency counter operations, on top of IInstrument, that FrequencyCounterFactory
' returns and FrequencyCounter_Base implements with SCPI commands, with model classes overriding
' members.
Imports Rendalor.Instrument

Public Interface IFrequencyCounter
    Inherits IInstrument

    Function GetMeasuredFreq() As Decimal
    Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal) As Decimal
    Function GetMeasuredFreq(ByVal expectedFreqInHz As Decimal, ByVal resolutionInHz As Decimal) As Decimal
    ''' <summary>
    ''' This is the only overload that names the input channel; the base implementation waits 60
    ''' rather than 10 for completion.
    ''' </summary>
    Function GetMeasuredFreq(ByVal channelNumber As FrequencyCounter_Base.ChannelNumber, ByVal expectedFreqInHz As Decimal, ByVal resolutionInHz As Decimal) As Decimal
    Sub Initialize()
    Sub SetActiveChannel(ByVal channelNumber As FrequencyCounter_Base.ChannelNumber)
    Sub SetStatisticalFunctionState(ByVal state As InstrumentObject.State)
    Sub SetStatisticalFunctionType(ByVal funcType As FrequencyCounter_Base.StatisticalFunctionType)
    Sub SetStatisticalSampleCount(ByVal sampleCount As Integer)

    ''' <summary>
    ''' The base polls the status byte for about 60 seconds before reading, while Pendulum_CNT90x
    ''' throws NotSupportedException for these three and for the filter setters.
    ''' </summary>
    Function GetStatisticalMean() As Decimal
    Function GetStatisticalMin() As Decimal
    Function GetStatisticalMax() As Decimal

    Sub SetFilterLowerLimit(ByVal lowerLimit As Decimal)
    Sub SetFilterUpperLimit(ByVal upperLimit As Decimal)
    Sub SetStatisticFilterState(ByVal state As InstrumentObject.State)

End Interface
