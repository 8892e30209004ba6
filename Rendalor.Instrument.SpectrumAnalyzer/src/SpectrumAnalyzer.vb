' Drivers for several spectrum analyzer variants, each built on SpectrumAnalyzer_Base and turning
' typed arguments into command strings sent through the base Write, WriteOPC and query helpers.
' Rendalor_HandHeld_SH holds WiMAX enums and a result structure, and its handheld subclasses
' override a few setters that pair a plain Write with a fixed Thread.Sleep. Rendalor_MS266xx sends
' short mnemonic commands built from protected constants, while Rendalor_MS2830x sends SCPI paths
' and, in OpenSession, switches the instrument to SCPI and spectrum mode before any other command
' is issued. Many setters map a base enum to instrument tokens and throw for values with no
' mapping, and the trace setters wrap failures in InstrumentException.
Option Explicit On
Option Strict On


Imports System.Text

#Region "Rendalor Spectrum Analyzer"
#Region "Anrtisu Handheld Derived Classes"
''' <remarks>
''' This class implements SCPI calls that are particular to Rendalor Handheld only. 
''' This class has a bunch of legacy code that is not SCPI compliant in an attempt to 
''' support existing customer test specifications. This class will slowly be removed 
''' since it doesn't conform to this software's design.
''' </remarks>
Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "WiMAX"

#Region "WiMAX Types"
    ''' <summary>
    ''' No member has an explicit value, so NOINput through CWF3 take the values 0 through 3 in
    ''' declaration order.
    ''' </summary>
    Public Enum WiMAX_CalibrationType
        NOINput
        CWF1
        CWF2
        CWF3
    End Enum

    ''' <summary>
    ''' BW_5MHz is pinned at 1, so BW_8750kHz is 2 and BW_10MHz is 3; a zero (default) value of this
    ''' enum matches no member.
    ''' </summary>
    Public Enum mWiMAX_Bandwidth
        BW_5MHz = 1
        BW_8750kHz
        BW_10MHz
    End Enum
#End Region
    ''' <summary>
    ''' Demodulation choices with implicit values 0 to 2.
    ''' </summary>
    Public Enum WiMAX_DemodType
        AUTO
        Manual
        FCH
    End Enum

#End Region

#Region "WiMAX Mobile"


    ''' <summary>
    ''' Values run from SUMMARY = 0 up to RF_SPECTRUM = 10 with no gaps, so inserting a member in
    ''' the middle renumbers every member after it.
    ''' </summary>
    Public Enum WiMAX_MeasurementMode
        SUMMARY = 0
        PASS_FAIL
        DEMOD_SUMMARY
        DEMOD_CONSTELLATION
        DEMOD_SPECTRAL_FLATNESS
        DEMOD_EVM_VS_SUB
        DEMOD_EVM_VS_SYMBOL
        RF_SUMMARY
        RF_POWER_VS_TIME
        RF_ACPR
        RF_SPECTRUM
    End Enum

    ''' <summary>
    ''' FL_5 is 0 and FL_10 is 1.
    ''' </summary>
    Public Enum WiMAX_FrameLength
        FL_5 = 0
        FL_10
    End Enum

    ''' <summary>
    ''' Fields declared with Dim in a Structure are public; every field is Decimal and starts at
    ''' zero in a new instance.
    ''' </summary>
    Public Structure WiMAX_Constellation
        Dim EVM_RMS As Decimal
        Dim EVM_Peak As Decimal
        Dim RCE_RMS As Decimal
        Dim RCE_Peak As Decimal
        Dim CarrierFreq As Decimal
        Dim CarrierFreqError As Decimal
        Dim CarrierFreqErrorPPM As Decimal
        Dim BaseStationID As Decimal
    End Structure

#End Region

End Class

''' <summary>
''' Handheld variant whose only change from its parent, besides constructors, is the bias-tee
''' voltage setter.
''' </summary>
<Serializable>
Public Class Rendalor_Handheld_VM_B_Pre1_20
    Inherits Rendalor_HandHeld_SH

#Region "New"
    ''' <summary>
    ''' Both constructors only forward their arguments to the base, which owns session setup; this
    ''' class adds no state.
    ''' </summary>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region


    ''' <summary>
    ''' The argument is scaled by 1000 before it is formatted, so a call with 12.5 sends
    ''' "SENSe:BIAStee:VOLTage 12500".
    ''' </summary>
    Public Overrides Sub SetBiasTeeVoltage(ByVal voltage As Double)
        voltage *= 1000.0

        Write("SENSe:BIAStee:VOLTage " & CStr(voltage))
        ' Thread.Sleep takes milliseconds, so the method returns only after the plain Write plus a
        ' pause of EMPIRICAL_DELAY milliseconds.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
End Class

''' <summary>
''' Handheld variant built on Rendalor_HandHeld_Diet that overrides power-meter limits and bias-tee
''' voltage, each a Write followed by a fixed pause.
''' </summary>
<Serializable>
Public Class Rendalor_Handheld_SM_E_Pre1_53
    Inherits Rendalor_HandHeld_Diet

#Region "New"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

    ''' <summary>
    ''' Unlike the bias-tee setter, the limit is sent unscaled, so -30 becomes "SENSe:PWRMeter:MIN
    ''' -30".
    ''' </summary>
    Public Overrides Sub PM_SetMinAmplitude(ByVal minValue As Double)
        Write("SENSe:PWRMeter:MIN " & CStr(minValue))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Same pattern as the minimum: unscaled value, a Write, then a pause of EMPIRICAL_DELAY
    ''' milliseconds.
    ''' </summary>
    Public Overrides Sub PM_SetMaxAmplitude(ByVal maxValue As Double)
        Write("SENSe:PWRMeter:MAX " & CStr(maxValue))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Same scaling as the other handheld variant: 5 is sent as 5000.
    ''' </summary>
    Public Overrides Sub SetBiasTeeVoltage(ByVal voltage As Double)
        voltage *= 1000.0

        Write("SENSe:BIAStee:VOLTage " & CStr(voltage))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

End Class
#End Region

#Region "MS266xx SPA"

''' <remarks>
''' [MS2665C] MS2664C MS2663C MS2661C, MS2668C
''' SY14262-66 - GPS Interference Analyzer
''' </remarks>
<Serializable()>
Public Class Rendalor_MS266xx
    Inherits SpectrumAnalyzer_Base

    ''' <summary>
    ''' IdentityQuery hands this string back when SimulationMode is True, so identity checks can
    ''' pass without an instrument.
    ''' </summary>
    Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MS2665C,12345678,V0.00"

#Region "Constants for common MS266xx SPA command/queries"
    ' Set the following strings to reflect the correct MS266xx commands to set the start,
    ' stop, span and center frequencies to the specifed freq
    Protected Const MS266xx_CMD_START_FREQ As String = "FA"
    ''' <summary>
    ''' Each frequency constant is followed by a space, the value and the unit name, as in
    ''' SetStartFreq below.
    ''' </summary>
    Protected Const MS266xx_CMD_STOP_FREQ As String = "FB"
    Protected Const MS266xx_CMD_FREQ_SPAN As String = "SP"
    Protected Const MS266xx_CMD_CENTER_FREQ As String = "CF"

    '--------------------------------------------
    '      Spectrum Analyzer Attenuation 
    '--------------------------------------------
    Protected Const MS266xx_CMD_INPUT_ATTENUATION As String = "AT"
    ''' <summary>
    ''' The auto-couple commands take "1" for on and "0" for off.
    ''' </summary>
    Protected Const MS266xx_CMD_INPUT_ATTENUATION_AUTO As String = "AAT"

    '--------------------------------------------
    '      Spectrum Analyzer RF pre-amp 
    '--------------------------------------------
    Protected Const MS266xx_CMD_PREAMP_STATE As String = "PREAMP"

    '--------------------------------------------
    '      Spectrum Analyzer Reference Level
    '--------------------------------------------
    Protected Const MS266xx_CMD_REF_LEVEL As String = "RL"

    '--------------------------------------------
    '      Spectrum Analyzer Resolution BW
    '--------------------------------------------
    Protected Const MS266xx_CMD_RBW As String = "RB"
    ''' <summary>
    ''' Like the other AUTO constants, RBW and VBW auto-couple commands are followed by " 1" or "
    ''' 0".
    ''' </summary>
    Protected Const MS266xx_CMD_RBW_AUTO As String = "ARB"

    '--------------------------------------------
    '      Spectrum Analyzer Video BW
    '--------------------------------------------
    Protected Const MS266xx_CMD_VBW As String = "VB"
    Protected Const MS266xx_CMD_VBW_AUTO As String = "AVB"

    '--------------------------------------------
    '     Trace Settings
    '--------------------------------------------
    Protected Const MS266xx_CMD_DETECTION_METHOD As String = "DET"
    ''' <summary>
    ''' Prefix used by both SetTraceAveragingType overloads; each one appends a space and a digit.
    ''' </summary>
    Protected Const MS266xx_CMD_TRACE_STORAGE_MODE As String = "AMD"

#End Region

    ''' <summary>
    ''' Constructors only forward to SpectrumAnalyzer_Base.
    ''' </summary>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#Region "Detection Method"


    ''' <summary>
    ''' The member names are the exact tokens the SetDetectionMethod overload below sends through
    ''' ToString, so renaming a member changes the command on the wire.
    ''' </summary>
    Public Enum DetectionMethodEnum
        POS ' Positive
        SMP ' Sample
        NEG ' Negative
        NRM ' Normal
    End Enum

#End Region


#Region "Trigger"
    ''' <summary>
    ''' Names go out verbatim as "TM " &amp; name in the SetTriggerType overload, which is the only
    ''' path here for WIDEVID and TV.
    ''' </summary>
    Public Enum TriggerType
        FREE
        VID
        WIDEVID
        LINE
        EXT
        TV
    End Enum
    ''' <summary>
    ''' Sent verbatim by the SetTriggerSource overload as "TRGSOURCE " &amp; name, e.g. VID gives
    ''' "TRGSOURCE VID".
    ''' </summary>
    Public Enum TriggerSource
        VID
        WIDEVID
        LINE
        EXT
        TV
    End Enum
#End Region


#Region "Override Properties or Methods"

    ''' <summary>
    ''' In simulation the fixed string is returned and no query is sent; otherwise the base performs
    ''' the real identity query.
    ''' </summary>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        If SimulationMode = True Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub


#Region "Frequency Settings"
    Public Overrides Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' The value is formatted with the invariant culture so the decimal separator is always
        ' '.', and the unit name follows with no space: 1500000 with the default unit sends "FA
        ' 1500000Hz".
        WriteOPC(MS266xx_CMD_START_FREQ + " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString(), 60)
    End Sub
    Public Overrides Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(MS266xx_CMD_STOP_FREQ + " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString(), 60)
    End Sub
    ''' <summary>
    ''' Same format as the start frequency; the span and center setters differ only in the leading
    ''' mnemonic.
    ''' </summary>
    Public Overrides Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(MS266xx_CMD_FREQ_SPAN + " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString(), 60)
    End Sub
    Public Overrides Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(MS266xx_CMD_CENTER_FREQ + " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString(), 60)
    End Sub
#End Region

#Region "Attenuation and Preamp"

    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Set the input attenuation.
    ''' </summary>
    Public Overrides Sub SetInputAttenuation(ByVal attenIndB As Integer)

        ' Integers format without separators, so 10 dB sends "AT 10" with no unit.
        WriteOPC(MS266xx_CMD_INPUT_ATTENUATION + " " + attenIndB.ToString(), 60)

    End Sub

    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Enable or disable auto-couple input attenuation.
    ''' </summary>
    Public Overrides Sub SetInputAttenuationAuto(ByVal state As InstrumentObject.State)
        ' Any state other than On sends 0, so every value that is not On turns auto-couple off.
        If state = InstrumentObject.State.On Then
            ' Turn auto couple attenuation on.
            WriteOPC(MS266xx_CMD_INPUT_ATTENUATION_AUTO + " " + "1", 60)
        Else
            ' Turn auto-couple attenuation off.
            WriteOPC(MS266xx_CMD_INPUT_ATTENUATION_AUTO + " " + "0", 60)
        End If
    End Sub

    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Enable or disable preamp.
    ''' </summary>
    Public Overrides Sub SetPreampState(ByVal state As InstrumentObject.State)
        ' As with attenuation auto-couple, only On sends 1.
        If state = InstrumentObject.State.On Then
            ' Turn preamp on.
            WriteOPC(MS266xx_CMD_PREAMP_STATE + " " + "1", 60)
        Else
            ' Turn preamp off.
            WriteOPC(MS266xx_CMD_PREAMP_STATE + " " + "0", 60)
        End If
    End Sub

#End Region 'Attenuation and Preamp

#Region "Reference Level"
    ''' <summary>
    ''' Set the reference level in dBm.
    ''' </summary>
    Public Overrides Sub SetRefLevel(ByVal refLevel As Single)
        ' The level is formatted with the invariant culture and always suffixed with DBM, e.g.
        ' -10.5 sends "RL -10.5DBM".
        WriteOPC(MS266xx_CMD_REF_LEVEL + " " + refLevel.ToString(System.Globalization.CultureInfo.InvariantCulture) + "DBM", 60)
    End Sub
#End Region

#Region "Bandwidth Settings"
    Public Overrides Sub SetRBW(ByVal RBWValue As Long, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' With the default unit, 30000 sends "RB 30000Hz"; the Long needs no culture handling.
        WriteOPC(MS266xx_CMD_RBW + " " & RBWValue.ToString + units.ToString(), 60)
    End Sub

    Public Overrides Sub SetRBWAuto(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.On Then
            ' Turn resolution bandwidth auto-couple on.
            WriteOPC(MS266xx_CMD_RBW_AUTO + " " + "1", 60)
        Else
            ' Turn resolution bandwidth auto-couple off.
            WriteOPC(MS266xx_CMD_RBW_AUTO + " " + "0", 60)
        End If
    End Sub

    Public Overrides Sub SetVBW(ByVal VBWValue As Long, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(MS266xx_CMD_VBW + " " & VBWValue.ToString + units.ToString(), 60)
    End Sub

    Public Overrides Sub SetVBWAuto(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.On Then
            ' Turn video bandwidth auto-couple on.
            WriteOPC(MS266xx_CMD_VBW_AUTO + " " + "1", 60)
        Else
            ' Turn video bandwidth auto-couple off.
            WriteOPC(MS266xx_CMD_VBW_AUTO + " " + "0", 60)
        End If
    End Sub
#End Region

#Region "Sweep Setup"

    ''' <summary>
    ''' Only Continuous_Sweep maps to S1; every other SweepModeEnum value sends S2.
    ''' </summary>
    Public Overrides Sub SetSweepMode(ByVal sweepMode As SweepModeEnum)
        If sweepMode = SweepModeEnum.Continuous_Sweep Then
            WriteOPC("S1", 60)
        Else
            WriteOPC("S2", 60)
        End If
    End Sub

#End Region

#Region "Detection Method"


    ''' <summary>
    ''' Unsupported values throw before anything is sent. A mapped value is written to the
    ''' instrument first, and the base implementation runs only after that write.
    ''' </summary>
    Public Overrides Sub SetDetectionMethod(ByVal detectionMethod As SpectrumAnalyzer_Base.DetectionMethodEnum)
        Select Case detectionMethod
            Case SpectrumAnalyzer_Base.DetectionMethodEnum.NORMal
                WriteOPC(MS266xx_CMD_DETECTION_METHOD + " NRM", 60)
            Case SpectrumAnalyzer_Base.DetectionMethodEnum.POSitive
                WriteOPC(MS266xx_CMD_DETECTION_METHOD + " POS", 60)
            Case SpectrumAnalyzer_Base.DetectionMethodEnum.SAMPle
                WriteOPC(MS266xx_CMD_DETECTION_METHOD + " SMP", 60)
            Case SpectrumAnalyzer_Base.DetectionMethodEnum.NEGative
                WriteOPC(MS266xx_CMD_DETECTION_METHOD + " NEG", 60)
            Case Else
                Throw New NotSupportedException("Unsupported detection method (" & detectionMethod.ToString & ") in MS266xx SPA.  Please use a different Spectrum Analyzer model to set this detection method.")
        End Select
        MyBase.SetDetectionMethod(detectionMethod)

    End Sub

    ''' <summary>
    ''' Chosen when the caller passes this class's own DetectionMethodEnum; it sends the member name
    ''' directly and, unlike the override above, never calls the base.
    ''' </summary>
    Public Overloads Sub SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum)
        WriteOPC(MS266xx_CMD_DETECTION_METHOD + " " & detectionMethod.ToString(), 60)
    End Sub

#End Region

#Region "Sweep Time"
    Public Overrides Sub SetSweepTime(ByVal sweepTime As Single)
        ' No unit suffix and no invariant culture are used here, so the text is Single.ToString
        ' under the current culture, e.g. 0.5 gives "SWT 0.5" where '.' is the decimal separator.
        WriteOPC("SWT " + sweepTime.ToString(), 60)
    End Sub
#End Region


#Region "Trigger"

    ''' <summary>
    ''' Set the trigger type
    ''' </summary>
    Public Overrides Sub SetTriggerType(ByVal trigType As SpectrumAnalyzer_Base.TriggerType)

        ' IMMediate maps to FREE, and EXTernal and EXTernal2 both map to the single EXT token; any
        ' other value throws NotSupportedException.
        Select Case trigType
            Case SpectrumAnalyzer_Base.TriggerType.IMMediate
                WriteOPC("TM FREE", 60)
            Case SpectrumAnalyzer_Base.TriggerType.VIDeo
                WriteOPC("TM VID", 60)
            Case SpectrumAnalyzer_Base.TriggerType.LINE
                WriteOPC("TM LINE", 60)
            Case SpectrumAnalyzer_Base.TriggerType.EXTernal, SpectrumAnalyzer_Base.TriggerType.EXTernal2
                WriteOPC("TM EXT", 60)
            Case Else
                Throw New NotSupportedException("Unsupported trigger type (" & trigType.ToString & ") in MS266xx SPA.  Please use a different Spectrum Analyzer model to set this trigger type.")
        End Select

    End Sub

    ''' <summary>
    ''' Set the trigger type
    ''' </summary>
    Public Overloads Sub SetTriggerType(ByVal trigType As TriggerType)
        ' The TriggerType here is this class's nested enum, so its name goes out directly, e.g.
        ' WIDEVID sends "TM WIDEVID".
        WriteOPC("TM " & trigType.ToString, 60)
    End Sub

    Public Overrides Sub SetTriggerSource(ByVal trigSource As SpectrumAnalyzer_Base.TriggerSource)
        ' This override sends the mixed-case token "VIDeo", while the overload below sends "VID"
        ' for its VID member; IMMediate has no case and throws.
        Select Case trigSource
            Case SpectrumAnalyzer_Base.TriggerSource.VIDeo
                WriteOPC("TRGSOURCE VIDeo", 60)
            Case SpectrumAnalyzer_Base.TriggerSource.LINE
                WriteOPC("TRGSOURCE LINE", 60)
            Case SpectrumAnalyzer_Base.TriggerSource.EXTernal, SpectrumAnalyzer_Base.TriggerSource.EXTernal2
                WriteOPC("TRGSOURCE EXT", 60)
            Case Else
                Throw New NotSupportedException("Unsupported trigger source (" & trigSource.ToString & ") in MS266xx SPA.  Please use a different Spectrum Analyzer model to set this trigger source.")
        End Select
    End Sub

    Public Overloads Sub SetTriggerSource(ByVal trigSource As TriggerSource)
        WriteOPC("TRGSOURCE " & trigSource.ToString, 60)
    End Sub

#End Region

#End Region

#Region "Other Protected Methods for this class"

    ''' <summary>
    ''' Set the marker to the specified x-axis value using unit. It sets the horizontal axes value of the selected 
    ''' marker to a value in the active function.
    ''' </summary> 
    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)
        ' The Decimal is joined with & and so formats under the current culture; marker 1 at
        ' 1000000 sends "MKN 1 1000000HZ".
        WriteOPC("MKN " & markerNumber & " " & xValue & "HZ", 60)
    End Sub
    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal, ByVal xUnit As String)
        WriteOPC("MKN " & markerNumber & " " & xValue & xUnit, 60)
    End Sub


    ''' <summary>
    ''' The delay goes through CStr and is separated from the caller's unit text by a space.
    ''' </summary>
    Public Overrides Sub SetTriggerVideoDelay(ByVal delay As Double, ByVal units As String)
        WriteOPC("GDL " & CStr(delay) & " " + units, 60)
    End Sub

    Public Overrides Sub SetMarkerToPeak(ByVal markerNumber As Integer)
        WriteOPC("MKPK", 60)
    End Sub


    ''' <summary>
    ''' Set the amplitude per division for the log amplitude scale.
    ''' </summary> 
    Public Overrides Sub SetYScale(ByVal dBmPerDiv As Single)
        ' The value goes through CStr with no unit, e.g. 10 sends "LG 10".
        WriteOPC("LG " & CStr(dBmPerDiv), 60)
    End Sub


    ''' <summary>
    ''' The raw reply to MKF? is parsed by the base ConvertStringToDecimal.
    ''' </summary>
    Public Overrides Function GetMarkerXValue(ByVal markerNumber As Integer) As Decimal
        Dim response As String = String.Empty
        QueryOPC("MKF?", response, 20)
        Return ConvertStringToDecimal(response)
    End Function

    ''' <summary>
    ''' Same as the X query but with MKL?, so the reply is the marker level text parsed into a
    ''' Decimal.
    ''' </summary>
    Public Overrides Function GetMarkerYValue(ByVal markerNumber As Integer) As Decimal
        Dim response As String = String.Empty
        QueryOPC("MKL?", response, 20)
        Return ConvertStringToDecimal(response)
    End Function

#End Region

#Region "Traces"

    ''' <summary>
    ''' These integer values are not what is sent; SetTraceAveragingType maps each member to its own
    ''' digit, so MAXHOLD (2) sends 1 and MINHOLD (1) sends 3.
    ''' </summary>
    Public Enum TraceAvgTypeEnum
        NORMAL = 0
        MINHOLD = 1
        MAXHOLD = 2
        AVERAGE = 3
        CUMULATIVE = 12
        OVERWRITE = 13
    End Enum

    ''' <summary>
    ''' Sets the trace averaging mode.
    ''' </summary>
    ''' <param name="averagingType"></param>        
    Public Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum)
        ' The mapped strings carry a leading space because the write below joins them to the
        ' command with no separator, e.g. AVERAGE sends "AMD 2".
        Dim averagingTypeStrNum As String = String.Empty
        Try
            Select Case averagingType
                Case TraceAvgTypeEnum.NORMAL
                    averagingTypeStrNum = " 0"
                Case TraceAvgTypeEnum.MAXHOLD
                    averagingTypeStrNum = " 1"
                Case TraceAvgTypeEnum.AVERAGE
                    averagingTypeStrNum = " 2"
                Case TraceAvgTypeEnum.MINHOLD
                    averagingTypeStrNum = " 3"
                Case TraceAvgTypeEnum.CUMULATIVE
                    averagingTypeStrNum = " 4"
                Case TraceAvgTypeEnum.OVERWRITE
                    averagingTypeStrNum = " 5"
                Case Else
                    Throw New System.ArgumentException("Unsupported trace averaging type:" + averagingTypeStrNum)
            End Select

            WriteOPC(MS266xx_CMD_TRACE_STORAGE_MODE & averagingTypeStrNum, 60)
        Catch ex As System.Threading.ThreadAbortException
            ' Ignore Abort Exceptions
        Catch ex As Exception
            ' Other failures from WriteOPC are wrapped with the original kept as the inner
            ' exception; a ThreadAbortException is raised again by the runtime after its catch
            ' block ends.
            Throw New InstrumentException("Unexpected error when setting averaging type.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the base enum to the same digits as the overload above (NORMal 0, MAXimum 1, AVERage 2,
    ''' MINimum 3). Any other value throws ArgumentException inside the Try, so callers receive it
    ''' wrapped in InstrumentException.
    ''' </summary>
    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)
        Try
            Dim averagingTypeStrNum As String
            Select Case averagingType
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.NORMal
                    averagingTypeStrNum = "0"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.AVERage
                    averagingTypeStrNum = "2"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MAXimum
                    averagingTypeStrNum = "1"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MINimum
                    averagingTypeStrNum = "3"
                Case Else
                    Throw New System.ArgumentException("Unsupported trace averaging type.")
            End Select

            WriteOPC(MS266xx_CMD_TRACE_STORAGE_MODE & " " & averagingTypeStrNum, 60)
        Catch ex As System.Threading.ThreadAbortException
            ' Ignore Abort Exceptions
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error when setting averaging type.", ex)
        End Try
    End Sub
#End Region
End Class 'Rendalor_MS266xx
#End Region

#Region "MS267xx SPA"
<Serializable()>
Public Class Rendalor_MS2830x
    Inherits SpectrumAnalyzer_Base
    ''' <summary>
    ''' Returned in place of a real identity reply when the base runs in simulation.
    ''' </summary>
    Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "RENDALOR,MS2830A,12345678,0.00.00"
    Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 9.0 * 10 ^ 3
    Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 43 * 10 ^ 9

    ''' <summary>
    ''' Declared in this class, so code in Rendalor_MS2830x and its subclasses that names
    ''' EMPIRICAL_DELAY gets 500 rather than any inherited value.
    ''' </summary>
    Protected Const EMPIRICAL_DELAY As Integer = 500
    Protected Const LONG_EMPIRICAL_DELAY As Integer = 1500

#Region "Constructor"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Public Sub New(resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Override Open Session and Init"

    ''' <summary>
    ''' The base opens the session first. The language switch is sent before the instrument
    ''' selection because ":inst:sel spect" is SCPI syntax. Any exception, including one from the
    ''' base, comes back as InstrumentException.
    ''' </summary>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        Try
            MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)

            ' Switch to SCPI and set mode to spectrum analyzer.
            Write("syst:lang scpi")
            WriteOPC(":inst:sel spect", 60)


        Catch ex As Exception
            Throw New InstrumentException("Error detected when opening a communication session.", ex)
        End Try
    End Sub

#End Region

#Region "Preset and Reset"

    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Restores the instrument back to the factory preset settings.
    ''' </summary>
    Public Overrides Sub Preset()
        ' *RST is the IEEE 488.2 common reset command, sent with completion checking.
        WriteOPC("*RST", 60)
    End Sub

    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Resets the spectrum analyzer.
    ''' </summary>
    Public Overrides Sub Reset()
        ' Reset only calls Preset, so a subclass that overrides Preset changes Reset as well.
        Preset()
    End Sub

#End Region

#Region "Sweep"
    Public Overrides Sub TriggerSweep()
        ' Sent with a plain Write, unlike the WriteOPC calls used by the setters.
        Write(":INITiate:IMMediate")
    End Sub

    ''' <summary>
    ''' Declared Overridable rather than Overrides, so this method is introduced here and is not
    ''' part of the base contract.
    ''' </summary>
    Public Overridable Sub SetSweepTimeAuto(ByVal state As InstrumentObject.State)
        If (state = InstrumentObject.State.On) Then
            ' Turn sweep time auto-couple on.
            WriteOPC("SENSe:SWEep:TIME:AUTO ON", 60)
        Else
            ' Turn sweep time auto-couple off.
            WriteOPC("SENSe:SWEep:TIME:AUTO OFF", 60)
        End If
    End Sub

#End Region

#Region "Frequency Span"

    Public Overrides Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' Invariant-culture value with the unit appended, e.g. 1000000 sends
        ' ":SENSe:FREQuency:SPAN 1000000Hz".
        WriteOPC(":SENSe:FREQuency:SPAN " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString, 60)
    End Sub

#End Region

#Region "Center Freq"
    ''' <summary>
    ''' [Shared (Internal and External)]
    ''' Sets the center frequency
    ''' </summary>
    Public Overrides Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(":SENSe:FREQuency:CENTer " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString(), 60)
    End Sub

#End Region

#Region "RBW, VBW"
    ''' <summary>
    '''  Set the RBW value and unit. Specifies a discrete value for the resolution bandwidth when the resolution bandwidth
    '''  is manually adjusted.
    ''' </summary>
    Public Overrides Sub SetRBW(ByVal RBWValue As Long, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' With the default unit, 3000 sends ":SENSe:BANDwidth:RESolution 3000Hz".
        WriteOPC(":SENSe:BANDwidth:RESolution " & RBWValue.ToString + units.ToString, 60)
    End Sub


    ''' <summary>
    ''' Set the VBW value and unit.
    ''' </summary>
    Public Overrides Sub SetVBW(ByVal VBWValue As Long, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' Same format as RBW, using the VIDeo node.
        WriteOPC(":SENSe:BANDwidth:VIDeo " & VBWValue.ToString + units.ToString, 60)
    End Sub

#End Region 'RBW, VBW

#Region "Start and Stop Freq"

    Public Overrides Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        ' The start and stop setters share the center and span format: invariant-culture digits
        ' followed directly by the unit name.
        WriteOPC(":SENSe:FREQuency:STARt " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString, 60)
    End Sub

    Public Overrides Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        WriteOPC(":SENSe:FREQuency:STOP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & units.ToString, 60)
    End Sub

#End Region

#Region "Trace Averaging"
    ''' <summary>
    ''' The member names are sent as the parameter; SCPI keyword parameters are case-insensitive, so
    ''' MAXHold and maxhold mean the same.
    ''' </summary>
    Public Enum TraceAvgTypeEnum
        OFF
        MINHold
        MAXHold
        AVERage
    End Enum

    ''' <summary>
    ''' Sets the trace averaging mode.
    ''' </summary>
    ''' <param name="averagingType"></param>        
    Public Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum)
        Try
            WriteOPC(":trace:storage:mode " & averagingType.ToString(), 60)
        Catch ex As System.Threading.ThreadAbortException
            ' Ignore Abort Exceptions
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Maps base members to the lowercase SCPI keywords, with NORMal becoming "off"; unmapped
    ''' members throw and are wrapped in InstrumentException.
    ''' </summary>
    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)
        Try
            Dim averagingTypeStrNum As String
            Select Case averagingType
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.NORMal
                    averagingTypeStrNum = "off"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.AVERage
                    averagingTypeStrNum = "average"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MAXimum
                    averagingTypeStrNum = "maxhold"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MINimum
                    averagingTypeStrNum = "minhold"
                Case Else
                    Throw New System.ArgumentException("Unsupported trace averaging type.")
            End Select

            WriteOPC(":trace:storage:mode " & averagingTypeStrNum, 60)
        Catch ex As System.Threading.ThreadAbortException
            ' Ignore Abort Exceptions
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try
    End Sub

#End Region

#Region "Trace Points"
    ''' <summary>
    ''' Convert.ToInt32 allows surrounding whitespace but throws on non-integer text, such as a
    ''' reply with a decimal point.
    ''' </summary>
    Public Overrides Function GetDataPoints() As Integer
        Dim responseString As String = String.Empty
        QueryOPC(":sweep:points?", responseString, 20)
        Return Convert.ToInt32(responseString)
    End Function

    Public Overrides Sub SetDataPoints(ByVal numberOfDataPoints As Integer)
        ' Allowed point counts in ascending order; the search below depends on that ordering.
        Dim traceArray() As Integer = {11, 21, 41, 51, 101, 201, 251, 401, 501, 1001, 2001, 5001, 10001, 30001}
        Dim spanArrayIndex As Integer = 0
        ' Kept if no allowed count at or after the start index reaches the request, so a request
        ' above 30001 sets 30001.
        Dim sweepPointsToSet As Integer = 30001     ' Save Max Value in case it is Needed for Array
        Try
            ' Get the frequency span in hertz.
            Dim freqSpan As Decimal = GetFreqSpan()
            Dim sweepTime As Double = 0 ' in seconds

            ' Read current sweep time in seconds
            QueryDouble(":sweep:time?", sweepTime)

            ' The span and sweep time choose where the search starts: above 30 GHz at index 11
            ' (5001), above 500 MHz at index 9 (1001), span of at least 300 Hz or zero span with
            ' sweep time over 10 s at index 4 (101), and otherwise index 0 (11). Spans between 0
            ' and 300 Hz, or negative spans, throw.
            If Convert.ToDouble(freqSpan) > 30000000000 Then
                spanArrayIndex = 11
            ElseIf Convert.ToDouble(freqSpan) > 500000000 Then
                spanArrayIndex = 9
            ElseIf freqSpan >= 300 And sweepTime > 10 Then
                spanArrayIndex = 4
            ElseIf freqSpan >= 300 Then
                spanArrayIndex = 0
            ElseIf freqSpan = 0 And sweepTime > 10 Then
                spanArrayIndex = 4
            ElseIf freqSpan = 0 Then
                spanArrayIndex = 0
            Else
                ' This throw is inside the Try, so the caller receives it nested inside a second
                ' InstrumentException.
                Throw New InstrumentException("Invalid span " + freqSpan.ToString() + " and/or sweep time " + sweepTime.ToString())
            End If

            ' Find the appropriate number of points to set in the instrument
            For i As Integer = spanArrayIndex To traceArray.Length - 1
                ' Picks the smallest allowed count at or past the start index that covers the
                ' request: span 1 GHz with 300 requested starts at 1001 and sets 1001, and span 1
                ' MHz, sweep 1 s with 20 requested sets 21.
                If traceArray(i) >= numberOfDataPoints Then
                    sweepPointsToSet = traceArray(i)
                    Exit For
                End If
            Next

            ' Set the number of points
            WriteOPC(":sweep:points " & sweepPointsToSet, 60)
        Catch ex As System.Threading.ThreadAbortException
            ' Ignore Abort Exceptions
        Catch ex As Exception
            Throw New InstrumentException("Exception occured when setting trace points.", ex)
        End Try
    End Sub
#End Region

#Region "Sweep Time"
    Public Overridable Function GetSweepTime() As Double
        Dim response As String = String.Empty
        QueryOPC("SENSe:SWEep:TIME?", response, 20)

        Return Convert.ToDouble(response)
    End Function

#End Region

#Region "Trigger"
    Public Overrides Sub SetExternalTriggerSlope(ByVal slopeType As SpectrumAnalyzer_Base.TriggerSlope, Optional ByVal triggerNum As Integer = 1)
        ' The trigger number is embedded in the path, so triggerNum 2 with POS sends
        ' ":TRIG:EXT2:SLOP POS"; any slope other than POS sends NEG.
        Dim cmd As String = ":TRIG:EXT" & triggerNum & ":SLOP "
        If slopeType = SpectrumAnalyzer_Base.TriggerSlope.POS Then
            WriteOPC(cmd + "POS", 60)
        Else
            WriteOPC(cmd + "NEG", 60)
        End If
    End Sub

    Public Overrides Sub SetTriggerState(ByVal state As InstrumentObject.State)

        If state = InstrumentObject.State.On Then
            ' Only On sends ON; every other state sends OFF.
            WriteOPC(":TRIGger:State ON", 60)
        Else
            WriteOPC(":TRIGger:State OFF", 60)
        End If

    End Sub

    ''' <summary>
    ''' Returns the raw reply text for the trace, unparsed, read in chunks until one ends in a line
    ''' terminator.
    ''' </summary>
    Public Overrides Function GetTraceData(ByVal traceNumber As Integer) As String
        Dim sendCmd As String = ":TRACe:DATA? TRACE" & traceNumber

        Dim isEOT As Boolean
        Dim response As String
        Dim responseData As StringBuilder
        Dim byteData As Byte()

        responseData = New StringBuilder
        response = ""
        ' A VB array bound is the upper index, so this buffer holds 4001 bytes.
        byteData = New Byte(4000) {}

        ' Clear runs before the query is sent, so it always comes ahead of any read of this reply.
        Clear()
        SendWriteCommand(sendCmd)

        isEOT = False
        ' Each chunk is decoded as ASCII and appended; the loop stops only when the decoded chunk
        ' ends with vbCrLf, so a reply without that ending keeps the loop reading.
        While Not isEOT
            SendReadByte(4000, byteData)
            response = System.Text.Encoding.ASCII.GetString(byteData)

            responseData.Append(response)

            If response.EndsWith(vbCrLf) = True Then isEOT = True
        End While

        Return responseData.ToString

    End Function

    Public Overrides Sub SetTriggerSource(ByVal trigSource As SpectrumAnalyzer_Base.TriggerSource)
        ' IMMediate is replaced by VIDeo before the base sets the source; every other value passes
        ' through unchanged.
        Dim triggerSourceToSet As SpectrumAnalyzer_Base.TriggerSource = trigSource
        Select Case triggerSourceToSet
            Case SpectrumAnalyzer_Base.TriggerSource.IMMediate
                triggerSourceToSet = SpectrumAnalyzer_Base.TriggerSource.VIDeo
        End Select
        MyBase.SetTriggerSource(triggerSourceToSet)
    End Sub

#End Region

#Region "Markers"

#Region "Marker State"

    ''' <summary>
    ''' Marker 2 with a 1 MHz span sends ":calc:mark2:widt:type spot;:calc:mark:slin
    ''' off;:calc:mark2:mode norm;:calc:mark2:stat on" in one write. With zero span the width clause
    ''' is left out.
    ''' </summary>
    Public Overrides Sub SetMarkerState(ByVal markerNumber As Integer, ByVal markerState As InstrumentObject.State)
        Dim cmd As String
        If (markerState = InstrumentObject.State.On) Then
            Dim freqSpan As Decimal
            ' The span is read from the instrument, not from any cached value, so the choice
            ' follows the current setup.
            QueryDecimal(":SENSe:FREQuency:SPAN?", freqSpan)

            If freqSpan > 0 Then
                cmd = ":calc:mark" & markerNumber.ToString() & ":widt:type spot;"
            Else
                cmd = ""
            End If

            ' Each segment begins with ':' so that SCPI restarts parsing at the root after every
            ' ';' separator.
            cmd = cmd & ":calc:mark:slin off;" & _
                ":calc:mark" & markerNumber.ToString() & ":mode norm;" & _
                ":calc:mark" & markerNumber.ToString() & ":stat on"

            WriteOPC(cmd, 60)
        Else
            ' Turning a marker off sends only the state command, with no span query.
            WriteOPC(":calc:mark" & markerNumber.ToString() & ":stat off", 60)
        End If
    End Sub

#End Region

#Region "Set and Get Marker Values"
    ''' <summary>
    ''' Set the marker to the specified x-axis value.  It sets the horizontal axes value of the selected 
    ''' marker to a value in the active function.
    ''' </summary>
    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)

        ' The Decimal is joined under the current culture with "Hz" appended; marker 1 at
        ' 2400000000 sends ":CALCulate:MARKer1:X 2400000000Hz".
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":X " & xValue & "Hz", 60)

    End Sub

    ''' <summary>
    ''' Set the marker to the specified x-axis value using unit. It sets the horizontal axes value of the selected 
    ''' marker to a value in the active function.
    ''' </summary>
    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal, ByVal xUnit As String)

        ' The caller's unit text is appended directly to the value with no space.
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString() & ":X " & xValue & xUnit, 60)

    End Sub

    Public Overrides Sub SetMarkerToPeak(ByVal markerNumber As Integer)
        ' Moves the numbered marker to the trace maximum through the MAX node.
        WriteOPC(":CALCulate:MARKer" & markerNumber.ToString & ":MAX", 60)
    End Sub


    Public Overrides Function GetMarkerXValue(ByVal markerNumber As Integer) As Decimal

        Dim returnValue As Decimal
        ' QueryOPCDecimal fills returnValue by reference.
        QueryOPCDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":X?", returnValue, 10)

        Return returnValue

    End Function

    Public Overrides Function GetMarkerYValue(ByVal markerNumber As Integer) As Decimal

        Dim returnValue As Decimal
        ' Same pattern as the X query, using the :Y? node for the marker amplitude.
        QueryOPCDecimal(":CALCulate:MARKer" & markerNumber.ToString & ":Y?", returnValue, 10)

        Return returnValue

    End Function

#End Region

#End Region


End Class 'Rendalor_MS2830x
#End Region

#End Region 'Rendalor Spectrum Analyzer
