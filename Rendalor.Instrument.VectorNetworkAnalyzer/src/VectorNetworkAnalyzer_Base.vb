' Drives a vector network analyzer by building text command strings and parsing the text replies,
' using the session and I/O methods inherited from InstrumentObject. Setters turn enum names or
' numbers into command text and send it through WriteOPC, SendWriteCommand, SendWriteOPCCommand or
' Write. Some setters then pause for a fixed Thread.Sleep delay. Getters query the instrument and
' convert the reply; some throw on an unknown reply, while others fall back to a default through
' TryParse or a catch-all branch. The bulk readers first read the sweep point count, force the
' ASCII data format, then split the comma-separated reply and strip a length header from its first
' element. When the inherited SimulationMode is set, IdentityQuery answers from a constant, and
' the constructors set a default simulated numeric range.
Option Explicit On
Option Strict Off
Imports Rendalor.Instrument
Imports System.Threading

''' <summary>
''' Base implementation of IVectorNetworkAnalyzer. Most members are Overridable so that a
''' model-specific subclass can replace single commands. Several members are not Overridable, among
''' them the data-block methods, the bulk trace and frequency readers, DeleteFile and the
''' six-argument SetMeasurementParameter. Their command text is fixed here.
''' </summary>
<Serializable()> _
Public Class VectorNetworkAnalyzer_Base

    Inherits InstrumentObject
    Implements IVectorNetworkAnalyzer

#Region " Miscellaneous "


    ''' <summary>
    ''' Consumed only by VerifyAndSelectMode, which sends nothing in this base class.
    ''' </summary>
    Public Enum ApplicationNumber As Integer
        VNA = 2
    End Enum

    Public Enum MathOperation As Integer
        ADD
        SUBT
        MULT
        DIV
    End Enum

    ''' <summary>
    ''' SetAverageType sends the member name verbatim, so SWE produces ":SENS:AVER:TYP SWE".
    ''' </summary>
    Public Enum AverageType As Integer
        POIN
        SWE
    End Enum

    ''' <summary>
    ''' Each member name is also the instrument mnemonic. SetTraceLayout sends ToString() and
    ''' GetTraceLayout parses the reply back by name with Enum.Parse. Renaming a member therefore
    ''' changes the text sent and breaks the round trip; for example R2C2 must come back as exactly
    ''' "R2C2".
    ''' </summary>
    Public Enum DisplayLayout As Integer
        R1C1
        R1C2
        R2C1
        R1C3
        R3C1
        R2C2C1
        R2C1C2
        C2R2R1
        C2R1R2
        R1C4
        R4C1
        R2C2
        R2C3
        R3C2
        R2C4
        R4C2
        R3C3
        R5C2
        R2C5
        R4C3
        R3C4
        R4C4
    End Enum


    ''' <summary>
    ''' SetMarkerSearch sends the name as the argument, so PEAK on channel 2 becomes
    ''' ":CALC2:MARK:SEA PEAK".
    ''' </summary>
    Public Enum MarkerSearchType As Integer
        MAX
        MIN
        PEAK
        TARG
    End Enum

    ''' <summary>
    ''' The first 28 members are numbered 0 to 27 automatically, and every later member is an
    ''' explicit alias that shares one of those values. Enum comparisons work on values, so an alias
    ''' behaves exactly like its target in DisplayTypeToSCPI; for example SMITH equals
    ''' SmithImpedance and maps to "SMIT". ToString on a shared value may return either name, which
    ''' is why the trace-format methods send the mnemonic from DisplayTypeToSCPI and never the
    ''' member name.
    ''' </summary>
    Public Enum DisplayType As Integer
        GroupDelay
        Imaginary
        LinearMagAndPhase
        LogMagAndPhase
        LinearMag
        LogMag
        Phase
        LinearPolar
        LinearPolarRealAndImaginary
        LogPolar
        LogPolarRealAndImaginary
        PowerIn
        PowerOut
        Real
        RealAndImaginary
        SmithAdmittanceRealAndImaginary
        SmithAdmittanceLinear
        SmithAdmittanceLog
        SmithAdmittance
        SmithRealAndImaginary
        SmithLinear
        SmithLog
        SmithImpedance
        SWR
        ImpedanceRealAndImaginary
        ImpedanceImaginary
        ImpedanceMag
        ImpedanceReal
        LogMagnitude = LogMag
        LogarithmicMagInDb = LogMag
        LOGMAG_5 = LogMag
        Mag = LogMag
        ForwardReflective = LogMag
        PHASE_6 = Phase
        PhaseInDegree = Phase
        Log_Mag = LogMag
        Lin_Mag = LinearMag
        LIN = LinearMag
        Real_Imag = RealAndImaginary
        REALIMAG = RealAndImaginary
        SMITH = SmithImpedance
        MagPhaseLin = LinearMagAndPhase
        [SINGLE] = LogMag

    End Enum

    ''' <summary>
    ''' Most overloads of SetMeasurementParameter send ToString() unchanged, underscore included.
    ''' The six-argument overload removes the first character of the numerator and denominator, so
    ''' those two arguments need underscore members: _B2 becomes "B2" and _1 becomes "1", whereas
    ''' S21 would become "21". The underscore exists because an identifier cannot start with a
    ''' digit, and it keeps _1 and _2 valid.
    ''' </summary>
    Public Enum MeasurementParameter As Integer
        S11
        S12
        S21
        S22
        S13
        S23
        S33
        S31
        S32
        S14
        S24
        S34
        S41
        S42
        S43
        S44
        USR
        MIX
        MEA
        _A1
        _A2
        _A3
        _A4
        _B1
        _B2
        _B3
        _B4
        PORT1
        PORT2
        PORT3
        PORT4
        L1
        L2
        _1
        _2
        EXT1
        EXT2
    End Enum


    ''' <summary>
    ''' The integer value is sent, not the name: A1 is 0, A2 is 1, B1 is 2 and B2 is 3. This applies
    ''' to SetReceiverParamState, GetReceiverParamState and PerformReceiverCal.
    ''' </summary>
    Public Enum TraceUserDefined As Integer
        A1
        A2
        B1
        B2
    End Enum

    Public Enum TraceMemDisplayOp As Integer
        DATA
        MEM
        DTM
        DMM
        OFF
    End Enum

    ''' <summary>
    ''' The member names are complete commands on their own. SetDataBlockHeaderType sends "FDH1" as
    ''' the entire command, and GetDataBlockHeaderType parses the reply back by name.
    ''' </summary>
    Public Enum DataBlockHeaderType As Integer
        FDH0
        FDH1
        FDH2
    End Enum

    ''' <summary>
    ''' SetDataBlockFormat translates these members to the keywords ASC, REAL and REAL32, and
    ''' GetDataBlockFormat translates those keywords back.
    ''' </summary>
    Public Enum DataBlockFormat As Integer
        ASC
        BIN_64Bit
        BIN_32Bit
    End Enum

    ''' <summary>
    ''' The native driver's data transfer codes (Rendalor_MS4640x SetDataBlockFormat / GetDataBlockFormat).
    ''' </summary>
    Public Enum DataFormat As Integer
        ASCii = 0
        Floating_64bit = 1
        Floating_32bit = 2
    End Enum

    ''' <summary>
    ''' Only three distinct values exist: Continuous_Sweep 0, Hold 1 and Single_Sweep 2. Every other
    ''' member is an alias of one of them. [On] equals Hold and [Off] equals Continuous_Sweep, so
    ''' HoldMode.Off sends "CONT". GetHoldFunction can only return one of the three values.
    ''' </summary>
    Public Enum HoldMode As Integer
        Continuous_Sweep
        Hold
        Single_Sweep
        Continuous = Continuous_Sweep
        SingleSweep = Single_Sweep
        CONT = Continuous_Sweep
        Run = Continuous_Sweep
        [On] = Hold
        [Off] = Continuous_Sweep
        HOLDOFF = Continuous_Sweep
        [SINGLE] = Single_Sweep
    End Enum

    ''' <summary>
    ''' SetCorrectionCalibrationType appends the name as the final keyword of the command path;
    ''' FULL2 on channel 1 sends ":SENSe1:CORRection:COLLect:FULL2".
    ''' </summary>
    Public Enum CalibrationType As Integer
        FULL1
        FULL2
        FULL3
        FULL4
        TFRB
    End Enum

    ''' <summary>
    ''' SetCorrectionCalibrationMethod sends the name after METHod, so SOLT on channel 1 sends
    ''' ":SENSe1:CORRection:COLLect:METHod SOLT".
    ''' </summary>
    Public Enum CalibrationMethod As Integer
        AUTO
        ACLI
        LRL
        LRM
        SMAR
        SMAR4
        SOLR
        SOLT
        SSLT
        SSST
    End Enum

    Public Enum CalibrationPortPairs As Integer
        PORT12
        PORT13
        PORT14
        PORT23
        PORT24
        PORT34
    End Enum

    Public Enum CalibrationSelectPort As Integer
        PORT1
        PORT2
        PORT3
        PORT4
        PORT12
        PORT13
        PORT14
        PORT23
        PORT24
        PORT34
        PORT123
        PORT124
        PORT134
        PORT234
        PORT1234
    End Enum


    ''' <summary>
    ''' Each value is the bandwidth in hertz, and SetIFBW(IFBandwidth) sends the number, not the
    ''' name; _3kHz sends "3000". The leading underscore is needed only because names cannot begin
    ''' with a digit.
    ''' </summary>
    Public Enum IFBandwidth As Integer
        _1Hz = 1
        _3Hz = 3
        _10Hz = 10
        _30Hz = 30
        _100Hz = 100
        _300Hz = 300
        _1kHz = 1000
        _3kHz = 3000
        _10kHz = 10000
        _30kHz = 30000
        _100kHz = 100000
        _300kHz = 300000
        _1MHz = 1000000
    End Enum

    ''' <summary>
    ''' These names are never sent directly. SetSweepType and GetSweepType map each member to its
    ''' short mnemonic through explicit Select blocks, for example FSEGMent to "FSEGM" and POWer to
    ''' "POW". Adding a member therefore needs a case in both methods.
    ''' </summary>
    Public Enum SweepType As Integer
        LINear
        LOGarithmic
        FSEGMent
        ISEGMent
        POWer
    End Enum

    ''' <summary>
    ''' SetInternalMultiSourceState sends ACT or INAC for those two members and AUTO for any other
    ''' value. GetInternalMultiSourceState returns AUTO for any reply it does not recognise.
    ''' </summary>
    Public Enum MSourceInternalSourceState As Integer
        AUTO
        ACT
        INAC
    End Enum

    ''' <summary>
    ''' The line, load and connector-type enums below are sent by their member names, unchanged, as
    ''' the last word of the matching CORRection:COLLect command.
    ''' </summary>
    Public Enum CalibrationLineType As Integer
        COAX
        NONDDIS
        WAVEGUIDE
    End Enum

    Public Enum CalibrationLoadType As Integer
        FIXED
        SLIDING
    End Enum

    ''' <summary>
    ''' SetCorrectionPortConnectorType sends the name verbatim; CMK for port 1 on channel 1 gives
    ''' ":SENSe1:CORRection:COLLect:PORT1:CONNector CMK".
    ''' </summary>
    Public Enum CalibrationConnectorType As Integer

        CM2
        CM3
        CMK
        CMN
        CMS
        CMC
        CMV
        CM1
        CM716
        CNG
        CMN75
        CMU1
        CMU2
        CMU3
        CMU4
        CMU5
        CMU6
        CMU7
        CMU8
        CF2
        CF3
        CFK
        CFN
        CFS
        CFC
        CFV
        CF1
        CF716
        CFN75
        CFU1
        CFU2
        CFU3
        CFU4
        CFU5
        CFU6
        CFU7
        CFU8

    End Enum

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Both constructors call the Overridable InitializeForSimulation after the base constructor
    ''' returns. A derived override therefore runs before the derived class's own constructor body
    ''' and must not depend on fields that body sets.
    ''' </summary>
    Public Sub New(ByVal interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType, _
                   ByVal address As String)
        MyBase.New(interfaceType, address)
        InitializeForSimulation()


    End Sub

    ''' <summary>
    ''' Same as the other constructor, but the base is identified by a single resource name instead
    ''' of an interface type plus address.
    ''' </summary>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub
#End Region

#Region " Members "

    ''' <summary>
    ''' Pause lengths in milliseconds, passed to Thread.Sleep after certain commands. SHORT follows
    ''' measurement-parameter, sweep-type and calibration type/method writes. The plain delay
    ''' follows CW, external-source and IF-calibration writes. LONG follows the multi-source start,
    ''' stop, done and internal-source writes.
    ''' </summary>
    Public Const SHORT_EMPIRICAL_DELAY As Integer = 100 ' msec
    Public Const EMPIRICAL_DELAY As Integer = 500 ' msec
    Public Const LONG_EMPIRICAL_DELAY As Integer = 1500 ' msec
    ''' <summary>
    ''' These are Integer constants. 1000000000 fits below the Integer limit of 2147483647, but a
    ''' product such as 3 * GHZ does not. SetDiscreteFrequencyListMHz divides Decimal hertz values
    ''' by MHZ, so 2500000 becomes exactly 2.5.
    ''' </summary>
    Public Const GHZ As Integer = 1000000000
    Public Const MHZ As Integer = 1000000
    Public Const KHZ As Integer = 1000

#End Region

#Region " Private "

    ''' <summary>
    ''' InitializeForSimulation passes these bounds to SetSimulationNumericRange, lower bound (-160)
    ''' first and upper bound (20) second.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20
    Protected Const SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -160
    ''' <summary>
    ''' IdentityQuery returns this text unchanged in simulation mode. It is not parsed there, so
    ''' Manufacturer, ModelNumber and the other identity properties stay as they were.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = _
                    "Rendalor,MS4640A,12345678,V0.00"

#End Region

#Region " SCPI Command Strings "

    ''' <summary>
    ''' GetStartFreq is the only method here that builds its query from these constants. The other
    ''' frequency setters and getters spell the same command paths inline, so editing a constant
    ''' changes only that one query.
    ''' </summary>
    Protected Const CMD_START_FREQ As String = ":SENSe:FREQuency:STARt"
    Protected Const CMD_STOP_FREQ As String = ":SENSe:FREQuency:STOP"
    Protected Const CMD_FREQ_SPAN As String = ":SENSe:FREQuency:SPAN"
    Protected Const CMD_CENTER_FREQ As String = ":SENSe:FREQuency:CENTer"


#End Region


#Region " Public Methods "
    ''' <summary>
    ''' Called from both constructors. An override that still wants the default power range has to
    ''' call this base version or call SetSimulationNumericRange itself.
    ''' </summary>
    Protected Overridable Sub InitializeForSimulation()

        SetSimulationNumericRange(SIMULATION_DEFAULT_POWER_LOWER_BOUND, SIMULATION_DEFAULT_POWER_UPPER_BOUND)

    End Sub

#End Region

#Region " Instrument Overrides "

    ''' <summary>
    ''' Passes every argument to the base unchanged, with the same defaults; it exists as an
    ''' override point for subclasses.
    ''' </summary>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, _
                                     Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)

        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
    End Sub

    ''' <summary>
    ''' In simulation mode this returns the constant without any I/O. Otherwise it sends *IDN?,
    ''' parses the reply into the four identity properties, and reports parse failures as
    ''' InstrumentException.
    ''' </summary>
    Public Overrides Sub IdentityQuery(ByRef response As String)


        If (SimulationMode) Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else

            ' This query sits outside the Try, so communication failures propagate unwrapped. Only
            ' failures from parsing and from the property assignments are wrapped below.
            Me.Query("*IDN?", response)

            Try
                ' The ByRef buffers start with the current property values, and the properties are
                ' written back only after ParseIDNResponse returns normally.
                Dim manufacturerInBuffer As String = Manufacturer
                Dim modelNumberInBuffer As String = ModelNumber
                Dim serialNumberInBuffer As String = SerialNumber
                Dim versionInBuffer As String = Version

                ParseIDNResponse(response, manufacturerInBuffer, modelNumberInBuffer, serialNumberInBuffer, versionInBuffer)

                ' Set in case helper function throws
                Version = versionInBuffer
                SerialNumber = serialNumberInBuffer
                ModelNumber = modelNumberInBuffer
                Manufacturer = manufacturerInBuffer
            Catch ex As Exception
                ' Any exception from the parse or from the property setters is wrapped together
                ' with the command text "*IDN?", so the caller can see which query failed.
                Throw New InstrumentException("Failed to parse IDN response", "*IDN?", ex)
            End Try

        End If

    End Sub

#End Region

#Region " VNA / Network Analysis Functions "

    Public Overridable Sub VerifyAndSelectMode(appNumber As ApplicationNumber, Optional waitTimeInSec As Integer = 60) Implements IVectorNetworkAnalyzer.VerifyAndSelectMode
        ' Override in derived classes
    End Sub

    Public Overridable Sub SetActiveTrace(traceNumber As Integer) Implements IVectorNetworkAnalyzer.SetActiveTrace
        ' The trace number goes straight into the path; trace 3 sends ":CALC:PAR3:SEL". No range
        ' check is done here.
        Me.WriteOPC(":CALC:PAR" & traceNumber.ToString() & ":SEL", 60)
    End Sub

    Public Overridable Function GetActiveTrace() As Integer Implements IVectorNetworkAnalyzer.GetActiveTrace
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:PAR:SEL?", resp, 20)
        ' Convert.ToInt32 throws a FormatException if the reply is not an integer, and this method
        ' does not wrap it.
        Return Convert.ToInt32(resp)
    End Function

    Public Overridable Sub SetTraceFormat(traceNumber As Integer, displayType As DisplayType) Implements IVectorNetworkAnalyzer.SetTraceFormat
        ' The trace number becomes the CALC index and the format comes from DisplayTypeToSCPI;
        ' trace 2 with Phase sends ":CALC2:FORM PHAS".
        Dim cmd As String = ":CALC" & (traceNumber).ToString() & ":FORM " & DisplayTypeToSCPI(displayType)
        Me.WriteOPC(cmd, 60)
    End Sub

    Public Overridable Function GetTraceFormat(traceNumber As Integer) As DisplayType Implements IVectorNetworkAnalyzer.GetTraceFormat
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC" & (traceNumber).ToString() & ":FORM?", resp, 20)
        ' Each enum value, aliases included, is mapped to its mnemonic and compared with the
        ' trimmed, upper-cased reply; the first match is returned. Aliases share values with the
        ' base members, so which name matches first does not change the result. Every value has a
        ' mapping, so this loop never reaches DisplayTypeToSCPI's throwing branch.
        For Each dt As DisplayType In [Enum].GetValues(GetType(DisplayType))
            If DisplayTypeToSCPI(dt) = resp.Trim().ToUpper() Then
                Return dt
            End If
        Next
        ' Reached only when no mnemonic matched. The untrimmed reply is then parsed as a member
        ' name, so a reply of "LIN" would yield LinearMag and anything else throws from
        ' Enum.Parse.
        Return DirectCast([Enum].Parse(GetType(DisplayType), resp), DisplayType)
    End Function

    Public Overridable Sub SetDisplayFormat(displayType As DisplayType) Implements IVectorNetworkAnalyzer.SetDisplayFormat
        ' Uses the same mnemonic mapping as SetTraceFormat, but the CALC path carries no trace
        ' index.
        Dim cmd As String = ":CALC:FORM " & DisplayTypeToSCPI(displayType)
        Me.WriteOPC(cmd, 60)
    End Sub

    Public Overridable Sub SetMeasurementParameter(traceNumber As Integer, _
                                                   measParam As MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        ' Sends the full member name; trace 1 with S21 sends ":CALC:PAR1:DEF S21".
        Me.WriteOPC(":CALC:PAR" & traceNumber.ToString() & ":DEF " & measParam.ToString(), 60)
    End Sub

    Public Overridable Sub SetMeasurementParameter(measParam As MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        Me.WriteOPC(":CALC:PAR:DEF " & measParam.ToString(), 60)
    End Sub

    Public Overridable Sub SetMeasurementParameter(measParamReceiverInput As MeasurementParameter, measParamDrivePort As MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        ' Both names are sent whole, underscore included, so _B2 with PORT1 sends ":CALC:PAR:DEF
        ' _B2,PORT1". This differs from the six-argument overload, which removes the first
        ' character.
        Me.WriteOPC(":CALC:PAR:DEF " & measParamReceiverInput.ToString() & "," & measParamDrivePort.ToString(), 60)
    End Sub

    Public Sub SetMeasurementParameter(channel As Integer, traceNumber As Integer, _
                                       measParam As MeasurementParameter, _
                                       numerator As MeasurementParameter, _
                                       denominator As MeasurementParameter, _
                                       additionalParam As MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        ' Example: channel 1, trace 2, USR, _B2, _A1 and PORT1 produce
        ' ":CALCulate1:PARameter2:DEFine USR,B2,A1,PORT1". Only the numerator and denominator lose
        ' their first character; measParam and additionalParam are sent whole.
        Me.SendWriteCommand(":CALCulate" + CStr(channel) + ":PARameter" + CStr(traceNumber) + ":DEFine " + measParam.ToString() + "," + _
                            numerator.ToString.Remove(0, 1) + "," + _
                            denominator.ToString.Remove(0, 1) + "," + _
                            additionalParam.ToString)

        ' Unlike the other overloads, which use WriteOPC, this one writes through SendWriteCommand
        ' and then pauses for a fixed 100 ms.
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetMarkerState(markerNumber As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMarkerState
        Me.WriteOPC(":CALC:MARK" & markerNumber.ToString() & " " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetMarkerSearch(channel As Integer, searchType As MarkerSearchType) Implements IVectorNetworkAnalyzer.SetMarkerSearch
        ' The channel becomes the CALC index and the search type is sent by name.
        Me.WriteOPC(":CALC" + CStr(channel) + ":MARK:SEA " & searchType.ToString(), 60)
    End Sub

    Public Overridable Sub SetMarkerX(markerNumber As Integer, xValue As Decimal) Implements IVectorNetworkAnalyzer.SetMarkerX
        ' The Decimal is formatted with the current culture, unlike the frequency setters, which
        ' pass InvariantCulture. Under a culture that uses a decimal comma, 1.5 would be sent as
        ' "1,5".
        Me.WriteOPC(":CALC:MARK" & markerNumber.ToString() & ":X " & xValue.ToString(), 60)
    End Sub

    Public Overridable Function GetMarkerX(markerNumber As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMarkerX
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:MARK" & markerNumber.ToString() & ":X?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function

    Public Overridable Function GetMarkerY(markerNumber As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMarkerY
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:MARK" & markerNumber.ToString() & ":Y?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function

    Public Overridable Sub SetTraceCount(traceCount As Integer) Implements IVectorNetworkAnalyzer.SetTraceCount
        Me.WriteOPC(":CALC:PAR:COUN " & traceCount.ToString(), 60)
    End Sub

    Public Overridable Function GetTraceCount() As Integer
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:PAR:COUN?", resp, 20)
        Return CInt(resp)
    End Function

    Public Overridable Sub SetSmoothingAperture(smoothingPercent As Single) Implements IVectorNetworkAnalyzer.SetSmoothingAperture
        Me.WriteOPC(":CALC:SMO:APER " & smoothingPercent.ToString(), 60)
    End Sub

    Public Overridable Function GetSmoothingAperture() As Single Implements IVectorNetworkAnalyzer.GetSmoothingAperture
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:SMO:APER?", resp, 20)
        Return Convert.ToSingle(resp)
    End Function

    Public Overridable Sub SetSmoothingState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetSmoothingState
        Me.WriteOPC(":CALC:SMO " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Function GetSmoothingState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetSmoothingState
        Dim resp As String = String.Empty
        Me.QueryOPC(":CALC:SMO?", resp, 20)
        ' Accepts either the numeric form or the text form, after trimming and upper-casing. Any
        ' other reply throws an InstrumentException that wraps an ArgumentException carrying the
        ' raw reply.
        Select Case resp.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & resp, "State"))
        End Select
    End Function

    Public Overridable Sub SetTracePerDivScale(yValue As Single) Implements IVectorNetworkAnalyzer.SetTracePerDivScale
        Me.WriteOPC(":DISP:WIND:TRAC:Y:PDIV " & yValue.ToString(), 60)
    End Sub

    Public Overridable Sub SetTracePerDivScale(traceNumber As Integer, yValue As Single) Implements IVectorNetworkAnalyzer.SetTracePerDivScale
        Me.WriteOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:PDIV " & yValue.ToString(), 60)
    End Sub

    Public Overridable Function GetTracePerDivScale(traceNumber As Integer) As Single Implements IVectorNetworkAnalyzer.GetTracePerDivScale
        Dim resp As String = String.Empty
        Me.QueryOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:PDIV?", resp, 20)
        Return Convert.ToSingle(resp)
    End Function

    ''' <summary>
    ''' This overload has no trace index and takes an Integer, so the caller cannot send a
    ''' fractional level. The trace-numbered overload below takes a Single.
    ''' </summary>
    Public Overridable Sub SetTraceReferenceLevel(yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferenceLevel
        Me.WriteOPC(":DISP:WIND:TRAC:Y:RLEV " & yValue.ToString(), 60)
    End Sub

    Public Overridable Sub SetTraceReferenceLevel(traceNumber As Integer, yValue As Single) Implements IVectorNetworkAnalyzer.SetTraceReferenceLevel
        Me.WriteOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:RLEV " & yValue.ToString(), 60)
    End Sub

    Public Overridable Function GetTraceReferenceLevel(traceNumber As Integer) As Single Implements IVectorNetworkAnalyzer.GetTraceReferenceLevel
        Dim resp As String = String.Empty
        Me.QueryOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:RLEV?", resp, 20)
        Return Convert.ToSingle(resp)
    End Function

    Public Overridable Sub SetTraceReferencePosition(yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferencePosition
        Me.WriteOPC(":DISP:WIND:TRAC:Y:RPOS " & yValue.ToString(), 60)
    End Sub

    Public Overridable Sub SetTraceReferencePosition(traceNumber As Integer, yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferencePosition
        Me.WriteOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:RPOS " & yValue.ToString(), 60)
    End Sub

    Public Overridable Function GetTraceReferencePosition(traceNumber As Integer) As Integer Implements IVectorNetworkAnalyzer.GetTraceReferencePosition
        Dim resp As String = String.Empty
        Me.QueryOPC(":DISP:WIND:TRAC" & CStr(traceNumber) & ":Y:RPOS?", resp, 20)
        Return Convert.ToInt32(resp)
    End Function

    Public Overridable Sub SetTraceLayout(dispLayout As DisplayLayout) Implements IVectorNetworkAnalyzer.SetTraceLayout
        Me.WriteOPC(":DISP:SPL " & dispLayout.ToString(), 60)
    End Sub

    Public Overridable Function GetTraceLayout() As DisplayLayout Implements IVectorNetworkAnalyzer.GetTraceLayout
        Dim resp As String = String.Empty
        Me.QueryOPC(":DISP:SPL?", resp, 20)
        ' Enum.Parse uses the raw reply without trimming, so the reply has to match a member name
        ' such as "R2C2" exactly, or the call throws.
        Return DirectCast([Enum].Parse(GetType(DisplayLayout), resp), DisplayLayout)
    End Function

    ''' <summary>
    ''' Switches the command language and reads a comma-separated block of points. The number of
    ''' fields must equal numOfPoints, the length header is stripped from the first field, and each
    ''' field is converted to Decimal. The parsed values are returned through logMagValue, and the
    ''' raw reply is the return value. Callers must pass the point count the instrument will
    ''' actually send, because any mismatch throws.
    ''' </summary>
    Public Overridable Function GetTraceDataLogMag(numOfPoints As Integer, ByRef logMagValue() As Decimal) As String Implements IVectorNetworkAnalyzer.GetTraceDataLogMag

        Dim result As String
        Dim trcData() As String
        Dim strBuffer As String
        Dim respBuffer As String = String.Empty
        Dim dataLengthOffset As Integer
        Dim numData As List(Of Decimal)

        ' The language command is sent before the query and is not switched back afterwards, so
        ' later commands on this session run under whatever language it selected.
        Me.WriteOPC("LANG LIGHT", 60)
        Me.QueryOPC("FMA;OFD", respBuffer, 20)

        trcData = Split(respBuffer, ",")
        ' This count check sits outside the Try, so a mismatch throws its own InstrumentException
        ' instead of the parsing error below.
        If (trcData.Length <> numOfPoints) Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            ' The second character of the first field gives the number of length digits, and that
            ' many digits plus two characters are dropped. For "#3100-12.5", the value 3 gives an
            ' offset of 5, and Right keeps the last 5 characters, "-12.5".
            dataLengthOffset = 2 + CInt(Mid(trcData(0), 2, 1))
            strBuffer = Microsoft.VisualBasic.Right(trcData(0), trcData(0).Length - dataLengthOffset)

            numData = New List(Of Decimal)()
            numData.Add(ConvertStringToDecimal(strBuffer))

            For i As Integer = 1 To (numOfPoints - 1) Step 1
                strBuffer = trcData(i)
                numData.Add(ConvertStringToDecimal(strBuffer))
            Next

            ' logMagValue is assigned only after every field has converted; if any conversion
            ' fails, the caller's array is left untouched.
            logMagValue = numData.ToArray()

        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        result = respBuffer

        Return result

    End Function

    Public Overridable Sub SetActiveChannel(channelNumber As Integer) Implements IVectorNetworkAnalyzer.SetActiveChannel
        ' The channel number becomes the WINDow index, so channel 2 sends
        ' ":DISPlay:WINDow2:ACTivate".
        Me.WriteOPC(":DISPlay:WINDow" & CStr(channelNumber) & ":ACTivate", 60)
    End Sub

    Public Overridable Function GetActiveChannel() As Integer Implements IVectorNetworkAnalyzer.GetActiveChannel
        Dim resp As String = String.Empty
        Me.QueryOPC(":DISPlay:WINDow:ACTivate?", resp, 20)
        Return Convert.ToInt32(resp)
    End Function

    Public Overridable Sub AutoScale() Implements IVectorNetworkAnalyzer.AutoScale
        Me.WriteOPC(":DISP:Y:AUTO", 60)
    End Sub

    Public Overridable Sub RecallCalibrationFile(calFileName As String) Implements IVectorNetworkAnalyzer.RecallCalibrationFile
        ' A name that does not start with "C:\" gets that prefix, so "cal1" is loaded as
        ' 'C:\cal1'. The path is wrapped in single quotes, so a name that contains a quote changes
        ' the command.
        If Microsoft.VisualBasic.Left(calFileName, 3) = "C:\" Then
            Me.WriteOPC(":MMEMory:LOAD " & "'" & calFileName & "'", 60)
        Else
            Me.WriteOPC(":MMEMory:LOAD " & "'" & "C:\" & calFileName & "'", 60)
        End If
    End Sub

    Public Overridable Sub SaveCalibrationFile(calFileName As String) Implements IVectorNetworkAnalyzer.SaveCalibrationFile
        ' Uses the same "C:\" prefix rule as RecallCalibrationFile, but sends the STORe command.
        If Microsoft.VisualBasic.Left(calFileName, 3) = "C:\" Then
            Me.WriteOPC(":MMEMory:STORe " & "'" & calFileName & "'", 60)
        Else
            Me.WriteOPC(":MMEMory:STORe " & "'" & "C:\" & calFileName & "'", 60)
        End If
    End Sub

    Public Sub DeleteFile(fullPathAndFileName As String) Implements IVectorNetworkAnalyzer.DeleteFile
        ' The path is sent unchanged, without the "C:\" prefix, in double quotes, and through
        ' plain Write rather than WriteOPC.
        Me.Write("MMEM:DEL """ & fullPathAndFileName & """")
    End Sub

    Public Overridable Sub RecallDataFileToActiveTraceMemory(dataFileName As String) Implements IVectorNetworkAnalyzer.RecallDataFileToActiveTraceMemory
        ' Uses the same "C:\" prefix rule as the calibration file methods, and loads the file into
        ' the active trace's memory.
        If Microsoft.VisualBasic.Left(dataFileName, 3) = "C:\" Then
            Me.WriteOPC(":MMEM:LOAD:MDATA '" & dataFileName & "'", 60)
        Else
            Me.WriteOPC(":MMEM:LOAD:MDATA '" + "C:\" + dataFileName + "'", 60)
        End If
    End Sub


    Public Overridable Sub SetStartFreq(frequency As Decimal, Optional ByVal unit As Rendalor.Instrument.InstrumentObject.FrequencyUnit = FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetStartFreq
        ' InvariantCulture keeps the decimal point a period whatever the thread culture is. The
        ' unit's member name follows, so 2500000 in Hz sends ":SENSe:FREQuency:STARt 2500000 Hz".
        ' The stop, span and center setters format the same way.
        Me.WriteOPC(":SENSe:FREQuency:STARt " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

    Public Overridable Function GetStartFreq() As Decimal Implements IVectorNetworkAnalyzer.GetStartFreq
        Dim resp As String = String.Empty
        Me.QueryOPC(CMD_START_FREQ & "?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function

    Public Overridable Sub SetStopFreq(frequency As Decimal, _
                                       Optional ByVal unit As Rendalor.Instrument.InstrumentObject.FrequencyUnit = FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetStopFreq
        Me.WriteOPC(":SENSe:FREQuency:STOP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)


    End Sub

    Public Overridable Function GetStopFreq() As Decimal Implements IVectorNetworkAnalyzer.GetStopFreq
        Dim resp As String = String.Empty
        Me.QueryOPC(":SENSe:FREQuency:STOP?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function

    Public Overridable Sub SetFreqSpan(frequency As Decimal, Optional ByVal unit As Rendalor.Instrument.InstrumentObject.FrequencyUnit = FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetFreqSpan
        Me.WriteOPC(":SENSe:FREQuency:SPAN " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

    Public Overridable Function GetFreqSpan() As Decimal Implements IVectorNetworkAnalyzer.GetFreqSpan
        Dim resp As String = String.Empty
        Me.QueryOPC(":SENSe:FREQuency:SPAN?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function


    Public Overridable Sub SetCenterFreq(frequency As Decimal, Optional ByVal unit As Rendalor.Instrument.InstrumentObject.FrequencyUnit = FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetCenterFreq
        Me.WriteOPC(":SENSe:FREQuency:CENTer " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

    Public Overridable Function GetCenterFreq() As Decimal Implements IVectorNetworkAnalyzer.GetCenterFreq
        Dim resp As String = String.Empty
        Me.QueryOPC(":SENSe:FREQuency:CENTer?", resp, 20)
        Return ConvertStringToDecimal(resp)
    End Function

    Public Overridable Sub SetIFBW(iFBWInHz As Long) Implements IVectorNetworkAnalyzer.SetIFBW
        ' The number is sent as given, with no check against the IFBandwidth steps.
        Me.WriteOPC(":SENSe:BWID " & iFBWInHz.ToString(), 60)
    End Sub

    Public Overridable Function GetIFBW() As Long Implements IVectorNetworkAnalyzer.GetIFBW
        Dim respBuffer As String = String.Empty

        Me.QueryOPC(":SENSe:BWID?", respBuffer, 20)

        Return ConvertStringToLong(respBuffer)
    End Function

    Public Overridable Sub SetIFBW(iFBW As IFBandwidth) Implements IVectorNetworkAnalyzer.SetIFBW

        ' Sends the enum's numeric value in hertz, so _100kHz sends ":SENSe:BWID 100000".
        Me.WriteOPC(":SENSe:BWID " & CStr(CInt(iFBW)), 60)

    End Sub


    Public Overridable Sub SetAverageCount(avgCount As Integer) Implements IVectorNetworkAnalyzer.SetAverageCount
        Me.WriteOPC(":SENSe:AVER:COUN " & avgCount.ToString(), 60)
    End Sub

    Public Overridable Function GetAverageCount() As Integer Implements IVectorNetworkAnalyzer.GetAverageCount
        Dim resp As String = String.Empty
        Me.QueryOPC(":SENSe:AVER:COUN?", resp, 20)
        Return Convert.ToInt32(resp)
    End Function

    Public Overridable Function GetAverageFillCount() As Integer Implements IVectorNetworkAnalyzer.GetAverageFillCount
        Dim resp As String = String.Empty
        Try
            ' The catch for ThreadAbortException comes first and rethrows it unchanged, so an
            ' abort is not wrapped into InstrumentException. Any other query failure is wrapped
            ' together with the command text. This query always targets sensor channel 1.
            Me.QueryOPC(":SENS1:AVER:SWE?", resp, 20)
        Catch threadEx As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Error while reading vna 'Sweep Average Fill Count' using command: ':SENS1:AVER:SWE?' ", ex)
        End Try
        ' The integer conversion sits after the Try, so a non-numeric reply throws a
        ' FormatException that is not wrapped.
        Return Convert.ToInt32(resp)
    End Function

    Public Overridable Sub ClearAverageFillCount() Implements IVectorNetworkAnalyzer.ClearAverageFillCount
        Try
            ' Uses the same catch order as GetAverageFillCount: an abort passes through unchanged
            ' and other failures are wrapped. This command also always targets channel 1.
            Me.WriteOPC(":SENS1:AVER:CLE", 60)
        Catch threadEx As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Error while setting vna 'Clear Sweep Average Fill Count' using command: ':SENS1:AVER:CLE' ", ex)
        End Try
    End Sub

    Public Overridable Sub SetAverageState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetAverageState
        Me.WriteOPC(":SENSe:AVER " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Function GetAverageState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetAverageState
        Dim resp As String = String.Empty

        Me.QueryOPC(":SENS:AVER?", resp, 20)

        Select Case resp.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & resp, "State"))
        End Select
    End Function


    Public Overridable Sub SetSweepPoint(numOfDataPoint As Long) Implements IVectorNetworkAnalyzer.SetSweepPoint
        Me.WriteOPC(":SENSe:SWEep:POIN " & numOfDataPoint.ToString(), 60)
    End Sub

    Public Overridable Function GetSweepPoint() As Long Implements IVectorNetworkAnalyzer.GetSweepPoint
        Dim resp As String = String.Empty
        Me.QueryOPC(":SENSe:SWEep:POIN?", resp, 20)
        Return ConvertStringToLong(resp)
    End Function

    Public Overridable Sub SetRFCorrectionState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetRFCorrectionState
        Me.WriteOPC(":SENSe:CORR:STAT " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetHoldFunction(holdMode As HoldMode) Implements IVectorNetworkAnalyzer.SetHoldFunction
        ' The Select works on the numeric value, so every alias falls into one of the three cases.
        ' Case Else is reached only by a value cast from an integer outside 0 to 2.
        Dim cmd As String = ":SENSe:HOLD:FUNC "

        Select Case holdMode
            Case HoldMode.Hold
                cmd = cmd & "HOLD"
            Case HoldMode.Single_Sweep
                cmd = cmd & "SING"
            Case HoldMode.Continuous_Sweep
                cmd = cmd & "CONT"
            Case Else
                Throw New InstrumentException("Hold Mode is invalid", New ArgumentException("Hold Mode: " & holdMode.ToString(), "holdMode"))
        End Select

        Me.WriteOPC(cmd, 60)
    End Sub

    Public Overridable Function GetHoldFunction() As HoldMode Implements IVectorNetworkAnalyzer.GetHoldFunction
        Dim resp As String = String.Empty

        Me.QueryOPC(":SENSe:HOLD:FUNC?", resp, 20)

        ' Accepts either the text code or its numeric form: "0", "1" and "2" correspond to
        ' Continuous_Sweep, Hold and Single_Sweep, matching the enum's own values.
        Select Case resp.Trim().ToUpper()
            Case "CONT", "0"
                Return HoldMode.Continuous_Sweep
            Case "HOLD", "1"
                Return HoldMode.Hold
            Case "SING", "2"
                Return HoldMode.Single_Sweep
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & resp, "HoldMode"))
        End Select

    End Function


    Public Overridable Sub SetAverageType(avgType As AverageType) Implements IVectorNetworkAnalyzer.SetAverageType
        Me.WriteOPC(":SENS:AVER:TYP " & avgType.ToString(), 60)
    End Sub

    Public Overridable Function GetCalibrationCorrectionState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetCalibrationCorrectionState
        Dim resp As String = "0"

        Me.QueryOPC(":CORRection:STATe?", resp, 20)

        ' "1" is compared after trimming, but "ON" is compared after only ToUpper, so " on"
        ' returns Off. Any other reply also returns Off; this getter never throws for an unknown
        ' reply.
        If (resp.Trim() = "1" Or resp.ToUpper() = "ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Overridable Sub SetCalibrationCorrectionState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetCalibrationCorrectionState
        Me.WriteOPC(":CORRection:STATe " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetPowerLevel(powerLevel As Double) Implements IVectorNetworkAnalyzer.SetPowerLevel
        Me.WriteOPC(":SOURce:POWer " & powerLevel.ToString(), 60)
    End Sub

    Public Overridable Sub SetPowerLevel(source As Integer, powerLevel As Double) Implements IVectorNetworkAnalyzer.SetPowerLevel

        ':SOURce1:POWer:Port1 2.5
        Me.Write(":SOUR1:POW:Port" & source.ToString() & " " & powerLevel.ToString())

    End Sub


    Public Overridable Function GetPowerLevel() As Double Implements IVectorNetworkAnalyzer.GetPowerLevel
        Dim resp As String = String.Empty
        Me.QueryOPC(":SOURce:POWer?", resp, 20)
        Return Convert.ToDouble(resp)
    End Function

    Public Overridable Function GetPowerLevel(vnaPort As Integer) As Double Implements IVectorNetworkAnalyzer.GetPowerLevel
        Dim resp As String = String.Empty

        Me.Query(":SOUR1:POW:Port" & vnaPort.ToString() & "?", resp)
        Return Convert.ToDouble(resp)
    End Function

    Public Overridable Sub SetPowerCouplingMode(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetPowerCouplingMode

        Me.Write(":SOUR1:POW:PORT:COUP " & state.ToString().Remove(0, 1))

    End Sub

    Public Overridable Function GetPowerCouplingMode() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetPowerCouplingMode
        Dim resp As String = String.Empty
        Dim result As Integer = 0

        Me.Query(":SOUR1:POW:PORT:COUP?", resp)

        ' If TryParse fails, result stays 0, so a text reply such as "ON" returns Off. Only a
        ' reply that parses to exactly 1 returns On.
        Integer.TryParse(resp, result)

        If result = 1 Then
            Return State.On
        End If
        Return State.Off
    End Function


    Public Overridable Sub TriggerSweep() Implements IVectorNetworkAnalyzer.TriggerSweep
        Me.WriteOPC(":TRIGger", 60)
    End Sub

    Public Overridable Sub TriggerSweepAndWait() Implements IVectorNetworkAnalyzer.TriggerSweepAndWait
        ' Override in the derived class
        Me.TriggerSweep()
    End Sub

    Public Overridable Sub SetReceiverParamState(userDefinedReceiver As TraceUserDefined, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetReceiverParamState

        Me.SendWriteCommand("RCVCALON " & CInt(userDefinedReceiver) & ", " & state.ToString().Remove(0, 1))

    End Sub

    Public Overridable Function GetReceiverParamState(userDefinedReceiver As TraceUserDefined) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetReceiverParamState
        Dim resp As String = String.Empty
        Dim result As Integer = 0

        ' The receiver is sent as its integer value, so B1 queries "RCVCALON? 2". The reply is
        ' read with the same TryParse rule as GetPowerCouplingMode.
        Me.QueryOPC("RCVCALON? " & CInt(userDefinedReceiver), resp, 20)

        Integer.TryParse(resp, result)

        If result = 1 Then
            Return State.On
        End If
        Return State.Off
    End Function

    Public Overridable Sub PerformReceiverCal(userDefinedReceiver As TraceUserDefined, drivePort As Integer) Implements IVectorNetworkAnalyzer.PerformReceiverCal

        ' A1 driven from port 1 sends "RCVCAL 0, PORT1".
        Me.SendWriteCommand("RCVCAL " & CInt(userDefinedReceiver) & ", " & "PORT" + drivePort.ToString())

    End Sub

    Public Overridable Sub SetFlatPowerState(port As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetFlatPowerState

        If state = InstrumentObject.State.On Then
            ' CInt on an Integer port leaves it unchanged, so port 2 gives ":SOUR1:POW:PORT2:CORR
            ' ON".
            SendWriteCommand(":SOUR1:POW:PORT" & CInt(port) & ":CORR ON")
        Else
            SendWriteCommand(":SOUR1:POW:PORT" & CInt(port) & ":CORR OFF")
        End If

    End Sub

    Public Overridable Function GetFlatPowerState(port As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetFlatPowerState
        Dim result As String = ""

        SendQueryCommand(":SOUR1:POW:PORT" & CInt(port) & ":CORR?", result)
        ' Enum.Parse needs the reply to be a State member name, or a numeric string, which it
        ' takes as the underlying value; any other reply throws. Option Strict Off allows the
        ' Object result to convert to State without a cast.
        Return [Enum].Parse(GetType(InstrumentObject.State), result)

    End Function

    Public Overridable Sub SetFlatPowerTarget(port As Integer, calPowerTargetValue As Double) Implements IVectorNetworkAnalyzer.SetFlatPowerTarget

        ' The Double is joined to the text with the current culture's formatting, not
        ' InvariantCulture.
        SendWriteCommand(":SOUR1:POW:PORT" & CInt(port) & ":CORR:TARG " & calPowerTargetValue)

    End Sub

    Public Overridable Function GetFlatPowerTarget(port As Integer) As Double Implements IVectorNetworkAnalyzer.GetFlatPowerTarget
        Dim result As String = ""
        Dim flatPowerTarget As Double = 0.0

        SendQueryCommand(":SOUR1:POW:PORT" & CInt(port) & ":CORR:TARG?", result)
        ' A reply that does not parse leaves flatPowerTarget at 0.0 instead of throwing.
        Double.TryParse(result, flatPowerTarget)
        Return flatPowerTarget

    End Function

    Public Overridable Sub LoadFlatCoeff(FlatPowerCalFile As String) Implements IVectorNetworkAnalyzer.LoadFlatCoeff
        'SCPI: :MMEM:LOAD:FLAT 'FilePath'
        SendWriteCommand(":MMEM:LOAD:FLAT '" + FlatPowerCalFile + "'")
    End Sub

    Public Overridable Sub StoreFlatPowerCal(flatPowerCalFile As String, portNumber As Integer) Implements IVectorNetworkAnalyzer.StoreFlatPowerCal
        ' The port number is appended directly to FLAT, and the "C:\" prefix rule applies; "flat"
        ' for port 2 sends ":MMEM:STOR:FLAT2 'C:\flat'".
        If Microsoft.VisualBasic.Left(flatPowerCalFile, 3) = "C:\" Then
            Write(":MMEM:STOR:FLAT" + portNumber.ToString + " '" + flatPowerCalFile + "'")
        Else
            Write(":MMEM:STOR:FLAT" + portNumber.ToString + " 'C:\" + flatPowerCalFile + "'")
        End If
    End Sub


    Public Overridable Sub LoadMFCGLinCoeff(ByVal powerCoeffCalFile As String) Implements IVectorNetworkAnalyzer.LoadMFCGLinCoeff
        ' The file path is sent verbatim inside single quotes, with no drive prefix.
        SendWriteCommand(":MMEM:LOAD:LIN '" + powerCoeffCalFile + "'")
    End Sub


    Public Overridable Function GetMFCGPowerCorrState(ByVal portNumber As Integer) As State Implements IVectorNetworkAnalyzer.GetMFCGPowerCorrState
        Dim result As String = ""

        SendQueryCommand(":SOUR1:POW:PORT" + portNumber.ToString() + ":LIN:CORR:STAT?", result)
        ' Parses the reply with the same Enum.Parse rule as GetFlatPowerState, so an unrecognised
        ' reply throws.
        Return [Enum].Parse(GetType(InstrumentObject.State), result)
    End Function


    Public Overridable Sub ClearAllMultiSource(channel As Integer) Implements IVectorNetworkAnalyzer.ClearAllMultiSource
        ' The multi-source setters below all address :SENS<channel>:OFFS. Each one writes through
        ' SendWriteCommand, and most follow the write with a fixed pause.
        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:CLE")

    End Sub

    Public Overridable Sub SetMultiSourceState(channel As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceState

        If state = InstrumentObject.State.On Then
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS ON")
        Else
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS OFF")
        End If

    End Sub

    Public Overridable Function GetMultiSourceState(channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceState
        Dim result As String = String.Empty

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS?", result)
        ' Either "1" or "ON" anywhere in the reply gives On; anything else gives Off.
        If result.Contains("1") Or result.Contains("ON") Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    Public Overridable Sub SetMultiSourceLastDefinedReceiverMultiplier(channel As Integer, rcvrMultiplier As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedReceiverMultiplier

        ' The multiplier is sent as a bare integer. The matching getter returns 0 when the reply
        ' does not parse.
        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RECE:MULT " & CInt(rcvrMultiplier))

    End Sub

    Public Overridable Function GetMultiSourceLastDefinedReceiverMultiplier(channel As Integer) As Integer Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedReceiverMultiplier
        Dim result As String = String.Empty
        Dim rcvrNum As Integer = 0

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:RECE:MULT?", result)
        Integer.TryParse(result, rcvrNum)
        Return rcvrNum

    End Function

    Public Overridable Sub SetMultiSourceLastDefinedReceiverSourceMultiplier(channel As Integer, rcvrSrcRcvrMultiplier As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedReceiverSourceMultiplier

        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RCVS:MULT " & CInt(rcvrSrcRcvrMultiplier))

    End Sub

    Public Overridable Function GetMultiSourceLastDefinedReceiverSourceMultiplier(channel As Integer) As Integer Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedReceiverSourceMultiplier
        Dim result As String = String.Empty
        Dim rcvrNum As Integer = 0

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:RCVS:MULT?", result)
        Integer.TryParse(result, rcvrNum)
        Return rcvrNum

    End Function

    Public Overridable Sub SetMultiSourceLastDefinedStartFrequency(channel As Integer, frequency As Decimal) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedStartFrequency

        ' Unlike SetStartFreq, the Decimal is joined to the text without InvariantCulture, and the
        ' unit is always Hz. The 1500 ms pause follows every call.
        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:STAR " & CDec(frequency) & " Hz")
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetMultiSourceLastDefinedStartFrequency(channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedStartFrequency

        Dim result As String = String.Empty
        Dim startFreq As Decimal = 0.0

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:STAR?", result)

        ' The reply is trimmed before parsing, and a reply that fails to parse returns 0. The
        ' stop-frequency getter parses without trimming.
        Decimal.TryParse(Trim(result), startFreq)
        Return startFreq

    End Function


    Public Sub SetMultiSourceLastDefinedStopFrequency(channel As Integer, frequency As Decimal) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedStopFrequency
        ' Builds the same command as the start setter but with STOP. It is not Overridable, unlike
        ' its getter.
        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:STOP " & CDec(frequency) & " Hz")
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetMultiSourceLastDefinedStopFrequency(channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedStopFrequency
        Dim result As String = String.Empty
        Dim stopFreq As Decimal = 0.0

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:STOP?", result)
        Decimal.TryParse(result, stopFreq)

        Return stopFreq

    End Function

    Public Overridable Sub SetMultiSourceDone(channel As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceDone
        ' Sends the DON keyword and then waits the long 1500 ms pause, like the other multi-source
        ' definition steps.
        SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:DON")
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetInternalMultiSourceState(channel As Integer, source As Integer, state As MSourceInternalSourceState) Implements IVectorNetworkAnalyzer.SetInternalMultiSourceState
        Dim command As String = String.Empty
        ' ACT and INAC each have their own branch; every other value, including AUTO and any
        ' out-of-range cast, sends AUTO.
        If state = MSourceInternalSourceState.ACT Then
            command = ":SENS" & channel.ToString() & ":OFFS:INT" & source.ToString() & ":STAT ACT"
        ElseIf state = MSourceInternalSourceState.INAC Then
            command = ":SENS" & channel.ToString() & ":OFFS:INT" & source.ToString() & ":STAT INAC"
        Else
            command = ":SENS" & channel.ToString() & ":OFFS:INT" & source.ToString() & ":STAT AUTO"
        End If
        SendWriteCommand(command)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetInternalMultiSourceState(channel As Integer, source As Integer) As MSourceInternalSourceState Implements IVectorNetworkAnalyzer.GetInternalMultiSourceState
        Dim result As String = String.Empty

        SendQueryCommand(":SENS" & channel.ToString() & ":OFFS:INT" & source.ToString() & ":STAT?", result)
        ' Both the short and the long spellings are accepted, compared after trimming and
        ' upper-casing. Anything else, including an empty reply, returns AUTO.
        If (result.Trim().ToUpper() = "ACT" Or result.Trim().ToUpper() = "ACTIVE") Then
            Return MSourceInternalSourceState.ACT
        ElseIf (result.Trim().ToUpper() = "INAC" Or result.Trim().ToUpper() = "INACTIVE") Then
            Return MSourceInternalSourceState.INAC
        Else
            Return MSourceInternalSourceState.AUTO
        End If
    End Function

    Public Overridable Sub SetMultiSourceReceiverCWState(channel As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceReceiverCWState
        If state = InstrumentObject.State.On Then
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RECE:CW ON")
        Else
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RECE:CW OFF")
        End If
        ' Each CW state write is followed by the 500 ms pause, whether state is On or Off.
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetMultiSourceReceiverCWState(channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceReceiverCWState
        Dim result As String = String.Empty

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:RECE:CW?", result)
        ' Uses the substring test from GetMultiSourceState, so any reply containing "1" or "ON"
        ' counts as On.
        If result.Contains("1") Or result.Contains("ON") Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    Public Overridable Sub SetMultiSourceReceiverSourceCWState(channel As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceReceiverSourceCWState
        If state = InstrumentObject.State.On Then
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RCVS:CW ON")
        Else
            SendWriteCommand(":SENS" & CInt(channel) & ":OFFS:RCVS:CW OFF")
        End If
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetMultiSourceReceiverSourceCWState(channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceReceiverSourceCWState
        Dim result As String = String.Empty

        SendQueryCommand(":SENS" & CInt(channel) & ":OFFS:RCVS:CW?", result)
        If result.Contains("1") Or result.Contains("ON") Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    Public Overridable Sub SetExternalSourceState(channel As Integer, source As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetExternalSourceState

        Dim commandStr As String = String.Empty

        If state = InstrumentObject.State.On Then
            ' The channel selects SENS and the source number selects SOUR; channel 1, source 2 and
            ' On send ":SENS1:SOUR2:EXT:STAT ON".
            commandStr = ":SENS" & channel.ToString() & ":SOUR" & source.ToString() & ":EXT:STAT ON"
        Else
            commandStr = ":SENS" & channel.ToString() & ":SOUR" & source.ToString() & ":EXT:STAT OFF"
        End If

        WriteOPC(commandStr, 60)
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetExternalSourceState(channel As Integer, source As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetExternalSourceState
        Dim resp As String = "0"

        QueryOPC(":SENS" & channel.ToString() & ":SOUR" & source.ToString() & ":EXT:STAT?", resp, 20)

        ' Uses the same rule as GetCalibrationCorrectionState: "1" is compared after trimming,
        ' "ON" only after upper-casing, and anything else returns Off.
        If (resp.Trim() = "1" Or resp.ToUpper() = "ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Overridable Sub SetExternalSourcePower(source As Integer, powerLevel As Double) Implements IVectorNetworkAnalyzer.SetExternalSourcePower

        Dim commandStr As String = String.Empty

        ' Sent through WriteOPC and followed by the 500 ms pause. The power is formatted with the
        ' current culture.
        commandStr = ":SOUR" & source.ToString() & ":EXT:POW " & powerLevel.ToString()

        WriteOPC(commandStr, 60)
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetExternalSourcePower(source As Integer) As Double Implements IVectorNetworkAnalyzer.GetExternalSourcePower
        Dim resp As String = "0"
        Dim result As Double = 0

        QueryOPC(":SOUR" & source.ToString() & ":EXT:POW?", resp, 20)

        ' A reply that does not parse returns 0 instead of throwing.
        Double.TryParse(resp, result)
        Return result

    End Function

    Public Overridable Sub ClearErrorQueue() Implements IVectorNetworkAnalyzer.ClearErrorQueue
        Dim resp As String = String.Empty
        SendWriteCommand(":SYST:ERR:CLE")
    End Sub

    Public Overridable Function GetErrorQueue() As String Implements IVectorNetworkAnalyzer.GetErrorQueue
        Dim resp As String = String.Empty
        ' Returns the raw reply of the queue query. GetSystemError below sends a different query,
        ' :SYSTem:ERRor:NEXt?.
        Query(":SYST:ERR:QUE?", resp)
        Return resp
    End Function

    Public Overridable Sub SetAutoIfCalState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetAutoIfCalState

        If state = State.On Then
            ' Sends ON only when state equals On; every other value sends OFF. The 500 ms pause
            ' follows either branch.
            SendWriteCommand(":SYST:IFC:AUT ON")
        Else
            SendWriteCommand(":SYST:IFC:AUT OFF")
        End If
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetSystemError() As String Implements IVectorNetworkAnalyzer.GetSystemError
        Dim result As String = String.Empty

        Query(":SYSTem:ERRor:NEXt?", result)
        Return result
    End Function

#Region "DataBlock"
    Public Sub SetDataBlockHeaderType(headerType As DataBlockHeaderType) Implements IVectorNetworkAnalyzer.SetDataBlockHeaderType
        ' The member name is the entire command, so FDH1 sends "FDH1".
        SendWriteCommand(headerType.ToString())
    End Sub

    Public Function GetDataBlockHeaderType() As DataBlockHeaderType Implements IVectorNetworkAnalyzer.GetDataBlockHeaderType
        Dim resp As String = String.Empty
        SendQueryCommand("FDHX?", resp)
        ' The reply has to be a member name such as "FDH1", or a numeric string; any other reply
        ' makes Enum.Parse throw.
        Return [Enum].Parse(GetType(DataBlockHeaderType), resp)
    End Function

    Public Sub SetDataBlockFormat(blockFormat As DataBlockFormat) Implements IVectorNetworkAnalyzer.SetDataBlockFormat
        ' ASC and BIN_64Bit have explicit branches, and every other value, including an
        ' out-of-range cast, selects REAL32.
        If blockFormat = DataBlockFormat.ASC Then
            SendWriteCommand(":FORMat:DATA ASC")
        ElseIf blockFormat = DataBlockFormat.BIN_64Bit Then
            SendWriteCommand(":FORMat:DATA REAL")
        Else
            SendWriteCommand(":FORMat:DATA REAL32")
        End If
    End Sub

    Public Function GetDataBlockFormat() As DataBlockFormat Implements IVectorNetworkAnalyzer.GetDataBlockFormat
        Dim resp As String = String.Empty
        SendQueryCommand(":FORMat:DATA?", resp)
        ' The reply is compared exactly, without trimming or case folding, so "ASC" followed by a
        ' line feed would throw.
        If resp = "ASC" Then
            Return DataBlockFormat.ASC
        ElseIf resp = "REAL" Then
            Return DataBlockFormat.BIN_64Bit
        ElseIf resp = "REAL32" Then
            Return DataBlockFormat.BIN_32Bit
        Else
            Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & resp, "DataBlockFormat"))
        End If
    End Function

    Public Sub SetDataBlockAsciiEnhancementState(state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetDataBlockAsciiEnhancementState
        If state = State.On Then
            ' On sends FMT1 and anything else sends FMT0. The getter expects the reply to be one
            ' of these two tokens.
            SendWriteCommand("FMT1")
        Else
            SendWriteCommand("FMT0")
        End If
    End Sub

    Public Function GetDataBlockAsciiEnhancementState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetDataBlockAsciiEnhancementState
        Dim resp As String = String.Empty
        SendQueryCommand("FMTX?", resp)
        Select Case resp.Trim().ToUpper()
            Case "FMT0"
                Return State.Off
            Case "FMT1"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & resp, "State"))
        End Select
    End Function

#End Region

    Public Sub GetFrequencyPointsValuesOnActiveTrace(channel As Integer, ByRef frequencyListResult As Double()) Implements IVectorNetworkAnalyzer.GetFrequencyPointsValuesOnActiveTrace
        ' The sweep point count is read first, and then the format is forced to ASCII, with
        ' enhancement off and header type FDH1, so the reply is comma-separated text with a length
        ' header on its first field. These format settings stay in effect after the call. The
        ' count query carries no channel index, while the data query uses the given channel.
        Dim totalFreqPoints As Integer = Convert.ToInt32(GetSweepPoint())

        SetDataBlockFormat(DataBlockFormat.ASC)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)


        Dim respBuffer As String = String.Empty
        SendQueryCommand(":SENS" & CInt(channel) & ":FREQ:DATA?", respBuffer)

        Dim frequencyListData As String() = Split(respBuffer, ",")

        ' The field count must equal the sweep point count exactly, otherwise an
        ' InstrumentException is thrown before any parsing.
        If (frequencyListData.Length <> totalFreqPoints) Then
            Throw New InstrumentException("Trace point count not equal to " & totalFreqPoints)
        End If

        ' The header is stripped before the Try, so a malformed first field throws a conversion
        ' exception that is not wrapped. For "#2151000000", the digit count 2 gives an offset of
        ' 4, and Right keeps "1000000".
        Dim dataLengthOffset As Integer = 2 + CInt(Mid(frequencyListData(0), 2, 1))
        Dim numData As New List(Of Double)
        numData.Add(Convert.ToDouble(Microsoft.VisualBasic.Right(frequencyListData(0), frequencyListData(0).Length - dataLengthOffset)))

        Try
            For index As Integer = 1 To (totalFreqPoints - 1) Step 1
                Dim num As String = frequencyListData(index)
                ' Text from the first line feed onward is cut from fields after the first one,
                ' which removes a terminator on the last field. A line feed at position 0 is left
                ' in place.
                Dim pos As Integer = num.IndexOf(vbLf)
                If pos > 0 Then
                    frequencyListData(index) = num.Substring(0, pos)
                End If
                numData.Add(Convert.ToDouble(frequencyListData(index)))
            Next
            frequencyListResult = numData.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing frequency point list", ex)
        End Try

    End Sub

    Public Sub GetTraceDataOnActiveTrace(channel As Integer, ByRef traceResult As Double()) Implements IVectorNetworkAnalyzer.GetTraceDataOnActiveTrace
        ' Follows the same sequence as GetFrequencyPointsValuesOnActiveTrace: read the point
        ' count, force ASCII without enhancement and with header FDH1, query, check the count,
        ' strip the header, then convert each field to Double.
        Dim totalDataPoints As Integer = Convert.ToInt32(GetSweepPoint())
        SetDataBlockFormat(DataBlockFormat.ASC)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)


        Dim commandResp As String = ""
        SendQueryCommand(":CALCulate" & CInt(channel) & ":DATA:FDATa?", commandResp)

        Dim trcData() As String = Split(commandResp, ",")

        If (trcData.Length <> totalDataPoints) Then
            Throw New InstrumentException("Trace point count not equal to " & totalDataPoints)
        End If

        Dim numData As New List(Of Double)
        ' The header strip and first conversion sit outside the Try, as in the frequency reader,
        ' so a bad first field is not wrapped in InstrumentException.
        Dim dataLengthOffset As Integer = 2 + CInt(Mid(trcData(0), 2, 1))
        numData.Add(Convert.ToDouble(Microsoft.VisualBasic.Right(trcData(0), trcData(0).Length - dataLengthOffset)))

        Try
            For index As Integer = 1 To (totalDataPoints - 1) Step 1
                Dim num As String = trcData(index)
                Dim pos As Integer = num.IndexOf(vbLf)
                If pos > 0 Then
                    trcData(index) = num.Substring(0, pos)
                End If
                numData.Add(Convert.ToDouble(trcData(index)))
            Next
            traceResult = numData.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data pairs", ex)
        End Try
    End Sub

    Public Overridable Sub SetSweepType(channel As Integer, sweepType As SweepType) Implements IVectorNetworkAnalyzer.SetSweepType
        Dim modeStr As String = String.Empty

        ' Each member maps to the mnemonic that GetSweepType recognises, so a value set here reads
        ' back as the same member.
        Select Case sweepType
            Case SweepType.LINear
                modeStr = "LIN"
            Case SweepType.LOGarithmic
                modeStr = "LOG"
            Case SweepType.FSEGMent
                modeStr = "FSEGM"
            Case SweepType.ISEGMent
                modeStr = "ISEGM"
            Case SweepType.POWer
                modeStr = "POW"
        End Select


        SendWriteCommand(":SENSe" & channel.ToString() + ":SWEep:TYP " + modeStr)
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetSweepType(channel As Integer) As SweepType Implements IVectorNetworkAnalyzer.GetSweepType

        Dim result As String = String.Empty
        Dim retVal As SweepType = SweepType.LINear

        SendQueryCommand(":SENSe" & channel.ToString() & ":SWEep:TYP?", result)
        ' The reply is compared exactly, without trimming, and anything other than the five
        ' mnemonics throws an InstrumentException that quotes the reply.
        Select Case result
            Case "LIN"
                retVal = SweepType.LINear
            Case "LOG"
                retVal = SweepType.LOGarithmic
            Case "FSEGM"
                retVal = SweepType.FSEGMent
            Case "ISEGM"
                retVal = SweepType.ISEGMent
            Case "POW"
                retVal = SweepType.POWer
            Case Else
                Throw New InstrumentException("Invalid sweep type was returned. Valid types are LIN, LOG, FSEGM, ISEGM, and POW. The VNA returned: " + result)
        End Select

        Return retVal
    End Function

    Public Overridable Sub SetCwSweepModeState(channel As Integer, state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetCwSweepModeState
        SendWriteOPCCommand(":SENSe" & channel.ToString() + ":SWEep:CW " + state.ToString().Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetCwSweepModeState(channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetCwSweepModeState

        Dim result As String = String.Empty
        SendQueryCommand(":SENSe" & channel.ToString() + ":SWEep:CW?", result)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    Public Overridable Sub SetCwFreq(channel As Integer, frequency As Decimal, Optional ByVal unit As Rendalor.Instrument.InstrumentObject.FrequencyUnit = FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetCwFreq
        Dim partialCmd As String = ":SENSe" & channel.ToString() & ":FREQuency:CW"

        ' Frequency formatting matches SetStartFreq: invariant decimal point, then the unit name.
        ' The 500 ms pause follows the write.
        SendWriteOPCCommand(partialCmd & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetCwFreq(channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetCwFreq
        Dim result As String = String.Empty
        SendQueryCommand(":SENSe" & channel.ToString() + ":FREQuency:CW?", result)

        Dim frequencyReturned As Decimal = 0
        ' The reply is parsed with TryParse, and failure returns 0.
        Decimal.TryParse(result, frequencyReturned)
        Return frequencyReturned
    End Function


#Region "Discrete Frequency List Mode"
    Public Overridable Sub SetCwSweepPoint(channel As Integer, cwPoints As Long) Implements IVectorNetworkAnalyzer.SetCwSweepPoint
        SendWriteOPCCommand(":SENSe" + channel.ToString() + ":SWEep:CW:POINt " + cwPoints.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetCwSweepPoint(channel As Integer) As Long Implements IVectorNetworkAnalyzer.GetCwSweepPoint
        Dim result As String = String.Empty
        SendQueryCommand(":SENSe" & channel.ToString() + ":SWEep:CW:POINt?", result)

        ' The reply is parsed as an Integer, with 0 on failure, and then widened to Long, so a
        ' count above the Integer range reads back as 0.
        Dim cwPtsReturned As Integer = 0
        Integer.TryParse(result, cwPtsReturned)
        Return Convert.ToInt64(cwPtsReturned)
    End Function

    ''' <summary>
    ''' Defines a list of discrete frequency points in MHz. It sends FRC, then one DFQ per point,
    ''' then DFD, and finally checks that channel 1 reports the FSEGM sweep type. Points are
    ''' validated one at a time as they are sent, so a failure partway through leaves the earlier
    ''' DFQ commands sent and DFD unsent. Passing 0 or less as the expected count skips the final
    ''' point-count check.
    ''' </summary>
    Public Overridable Sub SetDiscreteFrequencyListMHz(freqListInMHz As List(Of Decimal), expetedSweepPointsCount As Integer) Implements IVectorNetworkAnalyzer.SetDiscreteFrequencyListMHz

        Dim masterLowerFreq As Decimal = 0
        Dim masterHigherFreq As Decimal = 0
        Dim nextUpperFreq As Decimal = 0
        Dim nextLowerFreq As Decimal = 0

        Dim numOfSweepPoints As Long
        Dim index As Integer
        Dim vnasweepType As SweepType

        ' The current start and stop frequencies in Hz are divided by MHZ to give the allowed
        ' range in MHz; 10000000 Hz becomes 10. The list must therefore fit inside the sweep as it
        ' is already set.
        masterLowerFreq = GetStartFreq() / MHZ
        masterHigherFreq = GetStopFreq() / MHZ

        SendWriteCommand("FRC")
        Thread.Sleep(EMPIRICAL_DELAY)

        Dim prevFreqPoint As Decimal = 0

        index = 0

        For Each frequencyPoint As Decimal In freqListInMHz
            If (index > 0) Then
                ' Points must rise strictly, so equal neighbours throw. The first point is exempt
                ' because index is still 0.
                If prevFreqPoint >= frequencyPoint Then
                    Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency point is not greater than previous.")
                End If
            End If
            ' The range check includes both ends. With a 10 to 6000 MHz sweep, 6000 is accepted
            ' and 6000.1 throws. The value is joined with the current culture, so "DFQ 250.5 MHZ"
            ' depends on the decimal separator.
            If ((masterLowerFreq <= frequencyPoint) And (masterHigherFreq >= frequencyPoint)) Then
                SendWriteCommand("DFQ " & frequencyPoint & " MHZ")
                Thread.Sleep(10)
            Else
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency is not within range of VNA start or stop frequency")
            End If
            prevFreqPoint = frequencyPoint
            index += 1
        Next

        SendWriteOPCCommand("DFD")
        ' The wait grows with the list: 1000 ms plus 2 ms per point, so 3 points give 1006 ms and
        ' an empty list gives 1000 ms.
        Thread.Sleep((KHZ + (2 * index)))

        ' Always checks channel 1, whatever channel the caller uses. GetSweepType throws on its
        ' own if the reply is not one of its five mnemonics.
        vnasweepType = GetSweepType(1)

        If (vnasweepType) <> SweepType.FSEGMent Then
            Throw New InstrumentException("Error setting discrete frequency list mode. VNA did not enter discrete frequency list mode sweep expected 'FSEGM' mode VNA reported: " & CInt(vnasweepType))
        End If

        numOfSweepPoints = GetSweepPoint()

        ' GetSweepPoint reads the count with no channel index, and the comparison runs only when
        ' the caller passed a positive expected count.
        If ((expetedSweepPointsCount > 0) AndAlso (expetedSweepPointsCount <> numOfSweepPoints)) Then
            Throw New InstrumentException("Error setting discrete frequency list mode. Incorrect number of sweep points reported, expected: " & expetedSweepPointsCount & " DUT returned  " & numOfSweepPoints)
        End If
    End Sub

#End Region

    Public Sub SetCorrectionCalibrationType(channel As Integer, calType As CalibrationType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationType
        ' Sends the calibration type as a bare COLLect keyword through SendWriteOPCCommand,
        ' followed by a 100 ms pause.
        SendWriteOPCCommand(":SENSe" & channel.ToString() + ":CORRection:COLLect:" + calType.ToString())
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetCalibrationType(channel As Integer, calType As CalibrationType) Implements IVectorNetworkAnalyzer.SetCalibrationType
        ' Not implemented in this base class; SetCorrectionCalibrationType is the variant here
        ' that sends a command. A subclass must override this before calling it.
        Throw New NotSupportedException
    End Sub

    Public Overridable Sub SetCorrectionCalibrationMethod(channel As Integer, method As CalibrationMethod) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationMethod
        SendWriteOPCCommand(":SENSe" & channel.ToString() + ":CORRection:COLLect:METHod " + method.ToString())
        Thread.Sleep(SHORT_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetCalibrationMethod(channel As Integer, method As CalibrationMethod) Implements IVectorNetworkAnalyzer.SetCalibrationMethod
        ' Always throws in this base class; SetCorrectionCalibrationMethod is the variant that
        ' sends a command.
        Throw New NotSupportedException
    End Sub

    Public Overridable Sub SetCorrectionCalibrationLineType(channel As Integer, line As CalibrationLineType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationLineType
        SendWriteOPCCommand(":SENSe" & channel.ToString() + ":CORRection:COLLect:LINE " + line.ToString())
    End Sub

    Public Overridable Sub SetCorrectionCalibrationLoadType(channel As Integer, load As CalibrationLoadType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationLoadType
        Me.WriteOPC(":SENSe" & channel.ToString() + ":CORRection:COLLect:LOAD " + load.ToString(), 60)
    End Sub

    Public Overridable Sub SetCorrectionPortConnectorType(channel As Integer, port As Integer, connectorType As CalibrationConnectorType) Implements IVectorNetworkAnalyzer.SetCorrectionPortConnectorType
        SendWriteOPCCommand(":SENSe" & channel.ToString() & ":CORRection:COLLect:PORT" & port.ToString() & ":CONNector " & connectorType.ToString())
    End Sub

    Public Overridable Sub PerformMeasureOPENCalibrationStandard(channel As Integer, port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureOPENCalibrationStandard
        Me.WriteOPC(":SENSe" & channel.ToString() & ":CORRection:COLLect:PORT" & port.ToString() & ":OPEN", 60)
    End Sub
    Public Overridable Sub PerformMeasureSHORTCalibrationStandard(channel As Integer, port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureSHORTCalibrationStandard
        Me.WriteOPC(":SENSe" & channel.ToString() & ":CORRection:COLLect:PORT" & port.ToString() & ":SHORT", 60)
    End Sub

    Public Overridable Sub PerformMeasureSHORTCalibrationStandard(channel As Integer, port As Integer, shortNumber As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureSHORTCalibrationStandard
        ' The short standard number is appended to SHORT, so 2 on port 1, channel 1 sends
        ' ":SENSe1:CORRection:COLLect:PORT1:SHORT2". The two-argument overload sends plain SHORT.
        Me.WriteOPC(":SENSe" & channel.ToString() & ":CORRection:COLLect:PORT" & port.ToString() & ":SHORT" & shortNumber.ToString(), 60)
    End Sub

    Public Overridable Sub PerformMeasureLOADCalibrationStandard(channel As Integer, port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureLOADCalibrationStandard
        Me.WriteOPC(":SENSe" & channel.ToString() + ":CORRection:COLLect:PORT" & port.ToString & ":LOAD", 60)
    End Sub

    Public Overridable Sub CalculateAndSaveCalibrationCoefficients(channel As Integer) Implements IVectorNetworkAnalyzer.CalculateAndSaveCalibrationCoefficients
        ' Sends the SAVE keyword through SendWriteOPCCommand, with no pause afterwards.
        SendWriteOPCCommand(":SENSe" & channel.ToString() + ":CORRection:COLLect:SAVE")
    End Sub


#End Region

#Region "Protected"

    ''' <summary>
    ''' Maps each display type to its command mnemonic. Each of the 28 distinct values (0 to 27) has
    ''' a case, and aliases share those values, so every named member resolves; for example
    ''' ForwardReflective is LogMag and yields "MLOG". Both SetTraceFormat and GetTraceFormat depend
    ''' on this mapping, so a changed mnemonic has to stay distinct from all the others for the
    ''' reverse lookup to work.
    ''' </summary>
    Protected Overridable Function DisplayTypeToSCPI(displayType As DisplayType) As String
        Select Case displayType
            Case DisplayType.LogMag
                Return "MLOG"
            Case DisplayType.LinearMag
                Return "MLIN"
            Case DisplayType.Phase
                Return "PHAS"
            Case DisplayType.Imaginary
                Return "IMAG"
            Case DisplayType.Real
                Return "REAL"
            Case DisplayType.SWR
                Return "SWR"
            Case DisplayType.ImpedanceReal
                Return "ZREAL"
            Case DisplayType.ImpedanceImaginary
                Return "ZIMAG"
            Case DisplayType.ImpedanceMag
                Return "ZMAGN"
            Case DisplayType.ImpedanceRealAndImaginary
                Return "ZCOMP"
            Case DisplayType.LinearPolar
                Return "PLIN"
            Case DisplayType.LinearPolarRealAndImaginary
                Return "PLINCOMP"
            Case DisplayType.LogPolar
                Return "PLOG"
            Case DisplayType.LogPolarRealAndImaginary
                Return "PLOGCOMP"
            Case DisplayType.SmithLinear
                Return "SLIN"
            Case DisplayType.SmithLog
                Return "SLOG"
            Case DisplayType.SmithRealAndImaginary
                Return "SCOMP"
            Case DisplayType.SmithImpedance
                Return "SMIT"
            Case DisplayType.SmithAdmittanceLinear
                Return "SADLIN"
            Case DisplayType.SmithAdmittanceLog
                Return "SADLOG"
            Case DisplayType.SmithAdmittanceRealAndImaginary
                Return "SADCOMP"
            Case DisplayType.SmithAdmittance
                Return "SADM"
            Case DisplayType.LogMagAndPhase
                Return "LOGPH"
            Case DisplayType.LinearMagAndPhase
                Return "LINPH"
            Case DisplayType.RealAndImaginary
                Return "REIM"
            Case DisplayType.GroupDelay
                Return "GDEL"
            Case DisplayType.PowerIn
                Return "PWRI"
            Case DisplayType.PowerOut
                Return "PWRO"
            Case Else
                ' Reached only by a DisplayType value cast from an integer outside 0 to 27, since
                ' every named member has a case above.
                Throw New InstrumentException("Graph Type is invalid", New ArgumentException("Graph Type: " & displayType.ToString(), "graphType"))
        End Select
    End Function
#End Region

End Class
