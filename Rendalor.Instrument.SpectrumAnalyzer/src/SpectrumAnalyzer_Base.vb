' Provides an abstract base for spectrum analyzer drivers that turns most ISpectrumAnalyzer calls
' into SCPI text sent through the inherited WriteOPC, QueryOPC, QueryOPCDecimal, QueryOPCInteger
' and Query helpers. Setters join a command path, a space, the argument and often a unit name into
' one string. Getters send the matching path ending in "?" and return the reply as a decimal,
' integer, boolean or string. Both constructors call InitializeForSimulation once the base object
' exists. In SimulationMode, IdentityQuery and the four frequency getters return fixed or random
' values without querying the instrument. Derived classes must supply SetTraceAveragingType and
' may override the other members for model-specific syntax.
Imports Rendalor.Instrument
Imports Rendalor.Driver.Common
Imports Rendalor.Utility
Imports Microsoft.VisualBasic

''' <summary>
''' Implementation of a Spectrum Analyzer Instrument
''' </summary>
<Serializable()>
Partial Public MustInherit Class SpectrumAnalyzer_Base
    Inherits InstrumentObject
    Implements ISpectrumAnalyzer


    ''' <summary>
    ''' IdentityQuery returns this string in SimulationMode without parsing it, so Manufacturer,
    ''' ModelNumber, SerialNumber and Version are not filled from it there.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Agilent,E4448A,12345678,V0.00"
    ''' <summary>
    ''' InitializeForSimulation passes this pair to SetSimulationNumericRange, lower bound first.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20
    Protected Const SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -160

    ''' <summary>
    ''' Bounds for the random values that the start, stop, span and center getters return in
    ''' SimulationMode; GenerateRandomNumber receives the lower bound, then the upper.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 50000000000
    Protected Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 3

    Protected Const DEFAULT_VALUE_SWEEP_MODE = SweepModeEnum.Continuous_Sweep
    Protected Const DEFAULT_VALUE_DETECTION_METHOD = DetectionMethodEnum.POSitive

    ''' <summary>
    ''' A setter appends a space and the value to one of these paths. Several methods below spell
    ''' their paths out as literals instead of using the constants.
    ''' </summary>
    Protected Const CMD_START_FREQ As String = ":SENSe:FREQuency:STARt"
    Protected Const CMD_STOP_FREQ As String = ":SENSe:FREQuency:STOP"
    Protected Const CMD_FREQ_SPAN As String = ":SENSe:FREQuency:SPAN"
    Protected Const CMD_CENTER_FREQ As String = ":SENSe:FREQuency:CENTer"
    Protected Const CMD_INPUT_ATTENUATION As String = ":SENSe:POWer:RF:ATTenuation"
    Protected Const CMD_INPUT_ATTENUATION_AUTO As String = ":SENSe:POWer:RF:ATTenuation:AUTO"
    Protected Const CMD_PREAMP_STATE As String = ":SENSe:POWer:RF:GAIN:STATe"
    Protected Const CMD_REF_LEVEL As String = ":DISP:WIND:TRAC:Y:RLEV"
    Protected Const CMD_YSCALE As String = "DISP:WIND:TRAC:Y:SCAL:PDIV"
    Protected Const CMD_RBW As String = ":SENSe:BANDwidth:RESolution"
    Protected Const CMD_RBW_AUTO As String = ":SENSe:BANDwidth:RESolution:AUTO"
    Protected Const CMD_VBW As String = ":SENSe:BANDwidth:VIDeo"
    Protected Const CMD_VBW_AUTO As String = ":SENSe:BANDwidth:VIDeo:AUTO"
    ''' <summary>
    ''' SetSweepMode sends ON for continuous sweeping and OFF for single sweeping on this path.
    ''' </summary>
    Protected Const CMD_SWEEP_MODE As String = ":INIT:CONT"
    Protected Const CMD_DETECTION_METHOD As String = ":SENSe:DET:FUNC"

    Public Enum ApplicationNumber As Integer
        SPA = 1
    End Enum

    ''' <summary>
    ''' The capitals in each name form the short mnemonic. SetDetectionMethod sends the full name
    ''' through ToString, and GetPropertyValueDetectionMethodEnum maps a short reply back to a
    ''' member by prefix.
    ''' </summary>
    Public Enum DetectionMethodEnum As Integer
        NORMal = 0
        AVERage = 1
        POSitive = 2
        SAMPle = 3
        NEGative = 4
        QPE = 5
    End Enum

    Public Enum SweepModeEnum As Integer
        Single_Sweep = 0
        Continuous_Sweep = 1
    End Enum

    ''' <summary>
    ''' Passed to SetTraceAveragingType, which every derived class must implement.
    ''' </summary>
    Public Enum TraceAvgTypeEnum As Integer
        NORMal = 0
        MINimum = 1
        MAXimum = 2
        AVERage = 3
    End Enum

    ''' <summary>
    ''' SetExternalTriggerSlope sends the member name, POS or NEG, as the slope mnemonic.
    ''' </summary>
    Public Enum TriggerSlope As Integer
        POS = 0
        NEG = 1
    End Enum

    ''' <summary>
    ''' TriggerSource and TriggerType have the same names and values. SetTriggerSource and
    ''' SetTriggerType both send the name to the same SOURce path.
    ''' </summary>
    Public Enum TriggerSource As Integer
        IMMediate = 0
        VIDeo = 1
        LINE = 2
        EXTernal = 3
        EXTernal2 = 4
        RFBurst = 5
    End Enum

    Public Enum TriggerType As Integer
        IMMediate = 0
        VIDeo = 1
        LINE = 2
        EXTernal = 3
        EXTernal2 = 4
        RFBurst = 5
    End Enum


    ''' <summary>
    ''' Both constructors pass the connection details to InstrumentObject and then call the
    ''' Overridable InitializeForSimulation. A derived override therefore runs before the derived
    ''' constructor body and before its field initializers.
    ''' </summary>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)

        InitializeForSimulation()
    End Sub

    ''' <param name="resourceName">GPIB address (GPIB0::22::INSTR) or COM port (ASRL1::INSTR)</param>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)

        InitializeForSimulation()

    End Sub


    ''' <summary>
    ''' Sets the initial values used for simulation mode
    ''' </summary>
    Protected Overridable Sub InitializeForSimulation()

        ' Sets the range for numeric values generated in SimulationMode. A derived override that
        ' never calls MyBase.InitializeForSimulation does not get this range.
        SetSimulationNumericRange(SIMULATION_DEFAULT_POWER_LOWER_BOUND, SIMULATION_DEFAULT_POWER_UPPER_BOUND)

    End Sub


    ''' <summary>
    ''' Reads the IDN response from the instrument and parses it 
    ''' </summary>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' In SimulationMode only response is set, so the identity properties keep whatever values
        ' they held before.
        If (SimulationMode) Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else

            ' Query fills response before parsing starts, so the caller still receives the raw
            ' reply through ByRef even when ParseIDNResponse then throws.
            Query("*IDN?", response)
            Try
                ParseIDNResponse(response, Manufacturer, ModelNumber, SerialNumber, Version)
            Catch ex As Exception
                ' The wrapper carries the query text, so a caller can see which command produced
                ' the reply that failed to parse.
                Throw New InstrumentException("Failed to parse IDN response", "*IDN?", ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Get the sweep mode as enum from instrument.
    ''' </summary>
    ''' <param name="commandString">String command sent to quiry.</param>
    Protected _
        Function GetPropertyValueSweepMode(ByVal commandString As String) As SweepModeEnum
        Dim retVal As String = String.Empty

        QueryOPC(commandString, retVal, 20)

        ' A reply of "1" or one containing "ON" maps to continuous. Every other reply, including an
        ' empty one, yields Single_Sweep.
        If (InStr(retVal, "ON") > 0 OrElse Trim(retVal) = "1") Then
            Return SweepModeEnum.Continuous_Sweep
        Else
            Return SweepModeEnum.Single_Sweep
        End If
    End Function

    ''' <summary>
    ''' Gets the detection method as enum
    ''' </summary>
    ''' <param name="commandString">String Command path to get the value.</param>
    Protected Function GetPropertyValueDetectionMethodEnum(ByVal commandString As String) As DetectionMethodEnum
        Dim retVal As String = String.Empty

        QueryOPC(commandString, retVal, 20)

        Try
            ' Instruments often answer with the short form. The loop swaps the reply for the first
            ' enum name that starts with it, ignoring case, so "POS" becomes "POSitive" and "norm"
            ' becomes "NORMal" before Enum.Parse.
            Dim reply As String = Trim(retVal)
            For Each name As String In [Enum].GetNames(GetType(SpectrumAnalyzer_Base.DetectionMethodEnum))
                ' GetNames lists the names in order of value, so a prefix shared by two names
                ' resolves to the lower value. An empty reply is never matched and reaches
                ' Enum.Parse unchanged.
                If reply.Length > 0 AndAlso name.StartsWith(reply, StringComparison.OrdinalIgnoreCase) Then
                    reply = name
                    Exit For
                End If
            Next
            ' Enum.Parse throws on an empty reply or on text that no name starts with, and the
            ' Catch wraps that in an InstrumentException. A numeric reply such as "2" matches no
            ' name and parses as the member with that value, POSitive.
            Dim detectionMehtod As SpectrumAnalyzer_Base.DetectionMethodEnum = _
                [Enum].Parse(GetType(SpectrumAnalyzer_Base.DetectionMethodEnum), reply, True)
            Return detectionMehtod
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse Detection Method enum", ex)
        End Try
    End Function


    ' Implements ISpectrumAnalyzer.VerifyAndSelectMode
    Public Overridable Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60) Implements ISpectrumAnalyzer.VerifyAndSelectMode

    End Sub

    ' Implements ISpectrumAnalyzer.SetStartFreq
    Public Overridable Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetStartFreq
        ' The invariant culture keeps a dot as the decimal separator. The unit is the
        ' FrequencyUnit member name, so 1500000 with the default unit sends
        ' ":SENSe:FREQuency:STARt 1500000 Hz".
        WriteOPC(":SENSe:FREQuency:STARt " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.GetStartFreq
    Public Overridable Function GetStartFreq() As Decimal Implements ISpectrumAnalyzer.GetStartFreq
        ' Each simulated call draws a new random value from 3 to 50000000000, so simulated start,
        ' stop, span and center values are not related to each other.
        If SimulationMode Then
            Return CDec(GenerateRandomNumber(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND, Nothing))
        End If

        Dim retVal As Decimal
        QueryOPCDecimal(":SENSe:FREQuency:STARt?", retVal, 10)
        Return retVal

    End Function

    'Implements ISpectrumAnalyzer.SetStopFreq
    Public Overridable Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetStopFreq
        ' Built like SetStartFreq: invariant-culture value, a space, then the unit member name.
        WriteOPC(":SENSe:FREQuency:STOP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString(), 60)
    End Sub

    'Implements ISpectrumAnalyzer.GetStopFreq
    Public Overridable Function GetStopFreq() As Decimal Implements ISpectrumAnalyzer.GetStopFreq
        If SimulationMode Then
            Return CDec(GenerateRandomNumber(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND, Nothing))
        End If

        Dim retVal As Decimal
        QueryOPCDecimal(":SENSe:FREQuency:STOP?", retVal, 10)
        Return retVal

    End Function

    'Implements ISpectrumAnalyzer.SetFreqSpan
    Public Overridable Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetFreqSpan
        ' Formatted the same way as the start and stop setters, on the SPAN path.
        WriteOPC(":SENSe:FREQuency:SPAN " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString(), 60)
    End Sub

    'Implements ISpectrumAnalyzer.GetFreqSpan
    Public Overridable Function GetFreqSpan() As Decimal Implements ISpectrumAnalyzer.GetFreqSpan
        If SimulationMode Then
            Return CDec(GenerateRandomNumber(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND, Nothing))
        End If

        Dim retVal As Decimal
        QueryOPCDecimal(":SENSe:FREQuency:SPAN?", retVal, 10)
        Return retVal

    End Function

    'Implements ISpectrumAnalyzer.SetCenterFreq
    Public Overridable Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetCenterFreq
        ' Formatted the same way as the other frequency setters, on the CENTer path.
        WriteOPC(":SENSe:FREQuency:CENTer " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString(), 60)
    End Sub

    'Implements ISpectrumAnalyzer.GetCenterFreq
    Public Overridable Function GetCenterFreq() As Decimal Implements ISpectrumAnalyzer.GetCenterFreq
        If SimulationMode Then
            Return CDec(GenerateRandomNumber(SIMULATION_DEFAULT_FREQ_LOWER_BOUND, SIMULATION_DEFAULT_FREQ_UPPER_BOUND, Nothing))
        End If

        Dim retVal As Decimal
        QueryOPCDecimal(":SENSe:FREQuency:CENTer?", retVal, 10)
        Return retVal

    End Function


    ' Implements ISpectrumAnalyzer.IsLockedToExtRef
    Public Overridable Function IsLockedToExtRef() As Boolean Implements ISpectrumAnalyzer.IsLockedToExtRef
        Dim query = ":SENSe:ROSCillator:SOURce?"
        Dim resp As String = String.Empty
        QueryOPC(query, resp, 20)
        ' The reply is trimmed and upper-cased before comparing, so "ext", "EXT" and "External"
        ' all return True. Any other reply, including an empty one, returns False.
        If (resp.Trim.ToUpper() = "EXT" Or resp.Trim.ToUpper() = "EXTERNAL") Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Implements ISpectrumAnalyzer.SetRBW
    Public Overridable Sub SetRBW(ByVal RBWValue As Long, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetRBW
        ' RBWValue is a Long, so only whole numbers of the chosen unit can be sent; 1000 with the
        ' default unit sends ":SENSe:BANDwidth:RESolution 1000 Hz".
        WriteOPC(CMD_RBW & " " & RBWValue.ToString() & " " & units.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetRBWAuto
    Public Overridable Sub SetRBWAuto(ByVal state As State) Implements ISpectrumAnalyzer.SetRBWAuto
        ' state.ON is reached through the parameter, which VB resolves to the shared member
        ' State.ON. Only ON sends ON, and every other State value sends OFF.
        If state = state.ON Then
            WriteOPC(CMD_RBW_AUTO & " ON", 60)
        Else
            WriteOPC(CMD_RBW_AUTO & " OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetVBW
    Public Overridable Sub SetVBW(ByVal VBWValue As Long, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) Implements ISpectrumAnalyzer.SetVBW
        ' Built like SetRBW: a whole number, a space, then the unit member name.
        WriteOPC(CMD_VBW & " " & VBWValue.ToString() & " " & units.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetVBWAuto
    Public Overridable Sub SetVBWAuto(ByVal state As State) Implements ISpectrumAnalyzer.SetVBWAuto
        ' Only State.ON sends ON; every other State value turns automatic video bandwidth off.
        If state = state.ON Then
            WriteOPC(CMD_VBW_AUTO & " ON", 60)
        Else
            WriteOPC(CMD_VBW_AUTO & " OFF", 60)
        End If
    End Sub


    ' Implements ISpectrumAnalyzer.SetSweepMode
    Public Overridable Sub SetSweepMode(ByVal sweepMode As SweepModeEnum) Implements ISpectrumAnalyzer.SetSweepMode
        ' Scpi Commands
        If sweepMode = SweepModeEnum.Continuous_Sweep Then
            WriteOPC(CMD_SWEEP_MODE & " ON", 60)
        Else
            ' SINGLE
            WriteOPC(CMD_SWEEP_MODE & " OFF", 60)
        End If
    End Sub


    ' Implements ISpectrumAnalyzer.TriggerSweep
    Public Overridable Sub TriggerSweep() Implements ISpectrumAnalyzer.TriggerSweep
        ' Selects the immediate trigger source, then starts a sweep with INITiate, as
        ' ResetSweep does.
        WriteOPC("TRIG:SOUR IMM", 60)
        ' TriggerSweep leaves the trigger source at IMM, replacing any source set earlier through
        ' SetTriggerSource or SetTriggerType.
        WriteOPC(":INITiate:IMMediate", 60)
    End Sub

    ' Implements ISpectrumAnalyzer.IsSweepComplete
    Public Overridable Function IsSweepComplete() As Boolean Implements ISpectrumAnalyzer.IsSweepComplete
        Dim retVal = String.Empty
        ' The operation condition register is read as a number and bit 3 (value 8) is tested. The
        ' sweep counts as complete when that bit is clear, so a reply of "8" gives False and "0"
        ' or "16" gives True.
        Query(":STATus:OPERation:CONDition?", retVal)
        ' Convert.ToInt16 throws on an empty or non-numeric reply, or on one above 32767. Inside
        ' TriggerSweepAndWaitForSweepToComplete, that exception ends the wait loop.
        Return ((Convert.ToInt16(retVal) And 8) = 0)
    End Function

    ' Implements ISpectrumAnalyzer.SetInputAttenuation
    Public Overridable Sub SetInputAttenuation(ByVal attenIndB As Integer) Implements ISpectrumAnalyzer.SetInputAttenuation
        ' Sent as a bare integer with no unit suffix, for example ":SENSe:POWer:RF:ATTenuation
        ' 10".
        WriteOPC(CMD_INPUT_ATTENUATION & " " & attenIndB.ToString(), 60)
    End Sub

    'Implements ISpectrumAnalyzer.SetInputAttenuationAuto
    Public Overridable Sub SetInputAttenuationAuto(ByVal state As State) Implements ISpectrumAnalyzer.SetInputAttenuationAuto
        ' Only State.ON turns automatic attenuation on; every other value sends OFF.
        If state = state.ON Then
            WriteOPC(CMD_INPUT_ATTENUATION_AUTO & " ON", 60)
        Else
            WriteOPC(CMD_INPUT_ATTENUATION_AUTO & " OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetRefLevel
    Public Overridable Sub SetRefLevel(ByVal refLevel As Single) Implements ISpectrumAnalyzer.SetRefLevel
        ' The invariant culture makes a fractional level such as -10.5 go out with a dot
        ' separator.
        WriteOPC(CMD_REF_LEVEL & " " & refLevel.ToString(System.Globalization.CultureInfo.InvariantCulture), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetYScale
    Public Overridable Sub SetYScale(ByVal dBmPerDiv As Single) Implements ISpectrumAnalyzer.SetYScale
        WriteOPC(CMD_YSCALE & " " & dBmPerDiv.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetDetectionMethod
    Public Overridable Sub SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum) Implements ISpectrumAnalyzer.SetDetectionMethod
        ' The enum name is sent as it stands, so POSitive sends ":SENSe:DET:FUNC POSitive".
        WriteOPC(CMD_DETECTION_METHOD & " " & detectionMethod.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetTraceAveragingType
    Public MustOverride Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum) Implements ISpectrumAnalyzer.SetTraceAveragingType

    ' Implements ISpectrumAnalyzer.SetTraceAveragingCount
    Public Overridable Sub SetTraceAveragingCount(ByVal traceCount As Integer) Implements ISpectrumAnalyzer.SetTraceAveragingCount
        ' Counts from 1 to 65535 pass. Any other count throws before a command is sent: an
        ' InstrumentException whose inner ArgumentException names traceCount.
        If traceCount < 1 Or traceCount > 65535 Then
            Throw New InstrumentException("Trace Count must be between 2 and 65535", _
                                            New System.ArgumentException("Trace Count must be between 2 and 65535", "traceCount"))
        End If
        ' The & operator turns the integer into text, so 10 sends ":SENSe:AVERage:COUNt 10".
        WriteOPC(":SENSe:AVERage:COUNt " & traceCount, 60)

    End Sub
    ' Implements ISpectrumAnalyzer.GetTraceAveragingCount()
    Public Overridable Function GetTraceAveragingCount() As Integer Implements ISpectrumAnalyzer.GetTraceAveragingCount
        Dim retVal As String = String.Empty
        ' The string reply becomes an Integer implicitly on return, so an empty or non-numeric
        ' reply throws InvalidCastException.
        QueryOPC(":SENSe:AVERage:COUNt?", retVal, 20)
        Return retVal
    End Function

    ' Implements ISpectrumAnalyzer.SetPreampState
    Public Overridable Sub SetPreampState(ByVal state As State) Implements ISpectrumAnalyzer.SetPreampState
        ' Only State.ON turns the preamplifier on; every other value sends OFF.
        If state = state.ON Then
            WriteOPC(CMD_PREAMP_STATE & " ON", 60)
        Else
            WriteOPC(CMD_PREAMP_STATE & " OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetMarkerState
    Public Overridable Sub SetMarkerState(ByVal markerNumber As Integer, ByVal markerState As State) Implements ISpectrumAnalyzer.SetMarkerState
        If markerState = State.ON Then
            ' The marker number is inserted with no range check, so marker 2 with ON sends
            ' ":CALCulate:MARKer2:STATe ON".
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":STATe ON", 60)
        Else
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":STATe OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetMarkerCountState
    Public Overridable Sub SetMarkerCountState(ByVal markerNumber As Integer, ByVal markerState As State) Implements ISpectrumAnalyzer.SetMarkerCountState
        If markerState = State.ON Then
            ' Built like SetMarkerState, with FCOunt in place of STATe.
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":FCOunt ON", 60)
        Else
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":FCOunt OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetMarkerToXValue
    Public Overridable Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal) Implements ISpectrumAnalyzer.SetMarkerToXValue
        ' This overload always appends Hz. The three-argument overload below sends the caller's
        ' unit text exactly as given.
        WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":X " + CStr(xValue) + " Hz", 60)
    End Sub

    ''' <summary>
    ''' Both overloads implement the interface member of the same name, one per signature.
    ''' </summary>
    Public Overridable Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal, ByVal xUnit As String) Implements ISpectrumAnalyzer.SetMarkerToXValue
        WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":X " + CStr(xValue) + " " + xUnit, 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetMarkerToPeak
    Public Overridable Sub SetMarkerToPeak(ByVal markerNumber As Integer) Implements ISpectrumAnalyzer.SetMarkerToPeak
        ' MAX is a peak search that places the marker on the highest point of the trace.
        WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":MAX", 60)
    End Sub

    ' Implements ISpectrumAnalyzer.GetMarkerXValue
    Public Overridable Function GetMarkerXValue(ByVal markerNumber As Integer) As Decimal Implements ISpectrumAnalyzer.GetMarkerXValue
        Dim retVal As Decimal
        ' Marker 1 queries ":CALCulate:MARKer1:X?", and the reply comes back as a Decimal.
        QueryOPCDecimal(":CALCulate:MARKer" + markerNumber.ToString() + ":X?", retVal, 10)
        Return retVal
    End Function

    ' Implements ISpectrumAnalyzer.GetMarkerYValue
    Public Overridable Function GetMarkerYValue(ByVal markerNumber As Integer) As Decimal Implements ISpectrumAnalyzer.GetMarkerYValue
        Dim retVal As Decimal
        ' Same pattern as GetMarkerXValue, on the Y path.
        QueryOPCDecimal(":CALCulate:MARKer" + markerNumber.ToString() + ":Y?", retVal, 10)
        Return retVal
    End Function

    '' Implements ISpectrumAnalyzer.SetDeltaMarkerState
    Public Overridable Sub SetDeltaMarkerState(ByVal markerNumber As Integer, ByVal markerState As State) Implements ISpectrumAnalyzer.SetDeltaMarkerState
        If markerState = State.ON Then
            ' Delta markers use the same MARKer path with DELTa inserted before STATe.
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":DELTa:STATe ON", 60)
        Else
            WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":DELTa:STATe OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetDeltaMarkerToXValue
    Public Overridable Sub SetDeltaMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal) Implements ISpectrumAnalyzer.SetDeltaMarkerToXValue
        ' Like the two-argument SetMarkerToXValue, this always appends Hz.
        WriteOPC(":CALCulate:MARKer" + markerNumber.ToString() + ":DELTa:X " + CStr(xValue) + " Hz", 60)
    End Sub

    '' Implements ISpectrumAnalyzer.GetDeltaMarkerXValue
    Public Overridable Function GetDeltaMarkerXValue(ByVal markerNumber As Integer) As Decimal Implements ISpectrumAnalyzer.GetDeltaMarkerXValue
        Dim retVal As Decimal
        ' Marker 3 queries ":CALCulate:MARKer3:DELTa:X?".
        QueryOPCDecimal(":CALCulate:MARKer" + markerNumber.ToString() + ":DELTa:X?", retVal, 10)
        Return retVal
    End Function

    '' Implements ISpectrumAnalyzer.GetDeltaMarkerYValue
    Public Overridable Function GetDeltaMarkerYValue(ByVal markerNumber As Integer) As Decimal Implements ISpectrumAnalyzer.GetDeltaMarkerYValue
        Dim retVal As Decimal
        QueryOPCDecimal(":CALCulate:MARKer" + markerNumber.ToString() + ":DELTa:Y?", retVal, 10)
        Return retVal
    End Function

    '' Implements ISpectrumAnalyzer.GetTraceData
    Public Overridable Function GetTraceData(ByVal traceNumber As Integer) As String Implements ISpectrumAnalyzer.GetTraceData
        Dim traceData As String = String.Empty
        ' The whole reply comes back unparsed; trace 1 queries ":TRACe:DATA? TRACE1", and
        ' splitting the values is left to the caller.
        QueryOPC(":TRACe:DATA? TRACE" & traceNumber.ToString(), traceData, 20)

        Return traceData

    End Function

    '' Implements ISpectrumAnalyzer.GetRefLevel
    Public Overridable Function GetRefLevel() As Single Implements ISpectrumAnalyzer.GetRefLevel
        Dim refLevel As String = String.Empty
        QueryOPC(":DISP:WIND:TRAC:Y:RLEV?", refLevel, 20)
        ' The string reply becomes a Single implicitly on return, so an empty or non-numeric reply
        ' throws InvalidCastException.
        Return refLevel
    End Function

    '' Implements ISpectrumAnalyzer.SetTriggerType
    Public Overridable Sub SetTriggerType(ByVal trigType As TriggerType) Implements ISpectrumAnalyzer.SetTriggerType
        ' The enum name is the source mnemonic, so EXTernal2 sends "TRIGger:SEQuence:SOURce
        ' EXTernal2".
        WriteOPC("TRIGger:SEQuence:SOURce " & trigType.ToString(), 60)
    End Sub

    '' Implements ISpectrumAnalyzer.SetTriggerSource
    Public Overridable Sub SetTriggerSource(ByVal trigSource As TriggerSource) Implements ISpectrumAnalyzer.SetTriggerSource
        WriteOPC("TRIGger:SEQuence:SOURce " & trigSource.ToString(), 60)
        ' SetTriggerSource waits 2 seconds after the write; SetTriggerType sends the same command
        ' without waiting.
        System.Threading.Thread.Sleep(2000)
    End Sub

    '' Implements ISpectrumAnalyzer.SetSweepTime
    Public Overridable Sub SetSweepTime(ByVal sweepTime As Single) Implements ISpectrumAnalyzer.SetSweepTime
        ' Sent with no unit suffix.
        WriteOPC("SENSe:SWEep:TIME " & sweepTime.ToString(), 60)
    End Sub

    '' Implements ISpectrumAnalyzer.SetTriggerVideoDelay
    Public Overridable Sub SetTriggerVideoDelay(ByVal delay As Double, ByVal units As String) Implements ISpectrumAnalyzer.SetTriggerVideoDelay
        ' The caller's unit text follows the value after a space.
        WriteOPC(":TRIGger:SEQuence:DELay " & delay.ToString() & " " & units, 60)
    End Sub

    ' Implements ISpectrumAnalyzer.Preset
    Public Overridable Sub Preset() Implements ISpectrumAnalyzer.Preset
        ' A preset returns the instrument to its default setup, discarding settings made through
        ' this class.
        WriteOPC(":SYSTem:PRESet", 60)
    End Sub

    ' Implements ISpectrumAnalyzer.SetExtRefState
    Public Overridable Sub SetExtRefState(ByVal state As State) Implements ISpectrumAnalyzer.SetExtRefState
        ' Any state other than ON selects the internal reference. IsLockedToExtRef reads the
        ' same source back.
        If state = state.ON Then
            WriteOPC(":SENSe:ROSCillator:SOURce EXT", 60)
        Else
            ' Any state other than ON selects INT.
            WriteOPC(":SENSe:ROSCillator:SOURce INT", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetDataPoints
    Public Overridable Sub SetDataPoints(ByVal numberOfDataPoints As Integer) Implements ISpectrumAnalyzer.SetDataPoints
        ' The point count is sent as a plain integer with no range check.
        WriteOPC(":SENSe:SWEep:POINts " & numberOfDataPoints.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.GetDataPoints
    Public Overridable Function GetDataPoints() As Integer Implements ISpectrumAnalyzer.GetDataPoints
        Dim retVal As Integer
        ' An integer query is used because the instrument reports the point count as a whole
        ' number.
        QueryOPCInteger(":SENSe:SWEep:POINts?", retVal, 10)
        Return retVal
    End Function

    ' Implements ISpectrumAnalyzer.SetTriggerState
    Public Overridable Sub SetTriggerState(ByVal state As State) Implements ISpectrumAnalyzer.SetTriggerState
        ' ON waits for the trigger; any other state lets the sweep run free.
        If state = state.ON Then
            ' Only State.ON enables the trigger; every other value sends OFF.
            WriteOPC(":TRIGger:SEQuence:STATe ON", 60)
        Else
            WriteOPC(":TRIGger:SEQuence:STATe OFF", 60)
        End If
    End Sub

    ' Implements ISpectrumAnalyzer.SetExternalTriggerSlope
    Public Overridable Sub SetExternalTriggerSlope(ByVal slopeType As TriggerSlope, Optional ByVal triggerNum As Integer = 1) Implements ISpectrumAnalyzer.SetExternalTriggerSlope
        ' The slope name is the mnemonic, e.g. trigger 2 with NEG sends
        ' ":TRIGger:SEQuence:EXTernal2:SLOPe NEG".
        WriteOPC(":TRIGger:SEQuence:EXTernal" & triggerNum.ToString() & ":SLOPe " & slopeType.ToString(), 60)
    End Sub

    ' Implements ISpectrumAnalyzer.TriggerSweepAndWaitForSweepToComplete
    Public Overridable Sub TriggerSweepAndWaitForSweepToComplete() Implements ISpectrumAnalyzer.TriggerSweepAndWaitForSweepToComplete
        ' Polls IsSweepComplete every 20 ms, up to 1000 times, so the sweep may take about 20 s
        ' before the time-out exception.
        TriggerSweep()
        ' Counts the polls that found the sweep still running.
        Dim loopCounter As Integer = 0
        While IsSweepComplete() = False
            System.Threading.Thread.Sleep(20)
            loopCounter += 1
            ' The check follows each sleep, so the exception is raised on the 1001st poll that
            ' finds the sweep unfinished.
            If loopCounter > 1000 Then
                Throw New InstrumentException("SPA Sweep time out error...")
            End If
        End While
    End Sub

    ' Implements ISpectrumAnalyzer.TriggerSweepAndWaitForSweepToComplete(averageCount)
    Public Overridable Sub TriggerSweepAndWaitForSweepToComplete(ByVal averageCount As Integer) Implements ISpectrumAnalyzer.TriggerSweepAndWaitForSweepToComplete
        ' The averaging count is set first, then one sweep is triggered and waited for.
        SetTraceAveragingCount(averageCount)
        TriggerSweepAndWaitForSweepToComplete()
    End Sub

    ' Implements ISpectrumAnalyzer.ResetSweep
    Public Overridable Sub ResetSweep() Implements ISpectrumAnalyzer.ResetSweep
        ' ABORt stops the measurement in progress and INITiate starts a fresh one.
        WriteOPC(":ABORt", 60)
        ' Both steps use WriteOPC, so the new sweep is sent only after the ABORt write returns.
        WriteOPC(":INITiate:IMMediate", 60)
    End Sub

    ' Implements ISpectrumAnalyzer.GetDisplayedAverageNoiseLevelSpec
    Public Overridable Function GetDisplayedAverageNoiseLevelSpec(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.Hz) As Decimal Implements ISpectrumAnalyzer.GetDisplayedAverageNoiseLevelSpec
        ' The spec is a table per model, so only a driver that holds one can answer.
        Throw New NotSupportedException("No displayed average noise level spec for model " & ModelNumber)
    End Function
End Class
