' Wraps the generator's remote commands for phase modulation, frequency and power sweep, reset and
' preset, debug fail counters, the system clock, options and min/max limits. Setters turn an enum
' or number into command text and send it with Write or WriteOPC, and getters send the matching
' query, clean the reply and map it back to an enum, number or string. Command text often comes
' from an enum member's name: it is used directly, matched in a Select on its upper-cased name, or
' has a leading underscore dropped, so renaming enum members changes what is sent. Many writes are
' followed by a fixed sleep from the two delay constants, and reset, preset and reboot steps wait
' longer. Most unrecognised replies raise InstrumentException carrying the reply and the query
' text, while a few numeric getters return 0 or NaN instead.
Imports Rendalor.Instrument

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator

#Region " USED PRIVATE CONSTANTS "

    'EMPIRICAL DELAY TIME when nothing helps
    Protected Const EMPIRICAL_DELAY As Int32 = 100
    ''' <summary>
    ''' Both values are milliseconds as passed to Thread.Sleep. The 100 ms delay follows most plain
    ''' writes here, and the 1500 ms delay follows reboot, default reset, *RST and preset so the
    ''' instrument can recover before the next command.
    ''' </summary>
    Protected Const LONG_EMPIRICAL_DELAY As Int32 = 1500

#End Region


    '===============================================================
    ' Signal Generator Methods (Alphabetical list)
    '===============================================================

    '===============================================================
    ' Signal Generator properties and methods starting with P
    '===============================================================

    Public Overridable Function GetPhaseModulationState() As InstrumentObject.State
        ' Reads the PM on/off state. The reply may be a word or a digit, so "ON"/"1" and "OFF"/"0"
        ' are both accepted after trimming and upper-casing; for example " 1" plus a line ending
        ' becomes ON. Any other reply throws InstrumentException with the reply and the query
        ' text.
        Dim strTempResponse As String = String.Empty
        Dim eState As InstrumentObject.State

        Query(":SOURce:PM:STATe?", strTempResponse)
        strTempResponse = strTempResponse.Trim

        Select Case strTempResponse.ToUpper
            Case "ON", "1"
                eState = InstrumentObject.State.ON
            Case "OFF", "0"
                eState = InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPhaseModulationState' method (Response = " & strTempResponse & ")", ":SOURce:PM:STATe?")
        End Select

        Return eState

    End Function

    ''' <summary>
    ''' Sends the enum member name unchanged as the source keyword, so EXTernal1 gives
    ''' "SOURce:PM:SOURce EXTernal1", then pauses EMPIRICAL_DELAY before further commands.
    ''' </summary>
    Public Overridable Sub SetPhaseModulationSource(ByVal eSource As PMModulationSource)

        Dim strCmd As String = "SOURce:PM:SOURce " & eSource.ToString
        Me.Write(strCmd)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Maps the source reply back to the enum and accepts both short and long keyword forms. "INT"
    ''' and "INTERNAL1" both give INTernal1, and plain "EXT" gives EXTernal, which is distinct from
    ''' EXT1. Only CR and LF are removed, not spaces, before the match.
    ''' </summary>
    Public Overridable Function GetPhaseModulationSource() As PMModulationSource
        Dim ePMsource As PMModulationSource
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = "SOURce:PM:SOURce?"

        Me.Query(strCmd, strTempResponse)

        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        Select Case strTempResponse.ToUpper
            Case "INT", "INTERNAL1"
                ePMsource = Rendalor_MG36200x.PMModulationSource.INTernal1
            Case "EXT", "EXTERNAL"
                ePMsource = Rendalor_MG36200x.PMModulationSource.EXTernal
            Case "EXT1", "EXTERNAL1"
                ePMsource = Rendalor_MG36200x.PMModulationSource.EXTernal1
            Case "EXT2", "EXTERNAL2"
                ePMsource = Rendalor_MG36200x.PMModulationSource.EXTernal2
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPhaseModulationSource' method (Response = " & strTempResponse & ")", strCmd)
        End Select

        Return ePMsource
    End Function

    ''' <summary>
    ''' Polarity is set through the DEBug command tree, with the enum member name as the argument,
    ''' and the usual short delay follows.
    ''' </summary>
    Public Overridable Sub SetExtPhaseModulationPolarity(ByVal pmPolarity As PMPolarity)
        Me.Write("DEBug:PM:polarity " & pmPolarity.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Accepts the abbreviated or full polarity keyword after trimming and upper-casing, so "neg"
    ''' becomes NEGative. Anything else throws InstrumentException.
    ''' </summary>
    Public Overridable Function GetExtPhaseModulationPolarity() As PMPolarity
        Dim strTempResponse As String = String.Empty

        Me.Query("DEBug:PM:polarity?", strTempResponse)
        strTempResponse = strTempResponse.Trim

        Select Case strTempResponse.ToUpper
            Case "POS", "POSITIVE"
                Return PMPolarity.POSitive
            Case "NEG", "NEGATIVE"
                Return PMPolarity.NEGative
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetExtPhaseModulationPolarity' method (Response = " & strTempResponse & ")", _
                                              "DEBug:PM:polarity?")
        End Select

    End Function

    ''' <summary>
    ''' The mode enum name is sent as-is, so LNOise yields ":SOURce:PM:MODE LNOise".
    ''' </summary>
    Public Overridable Sub SetPhaseModulationMode(ByVal pmMode As PMMode)
        Me.Write(":SOURce:PM:MODE " & pmMode.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' "LNO"/"LNOISE" map to LNOise and "WDEV"/"WDEVIATION" map to WDEViation. Trimming first keeps
    ''' trailing line endings from affecting the match.
    ''' </summary>
    Public Overridable Function GetPhaseModulationMode() As PMMode
        Dim strTempResponse As String = String.Empty
        Me.Query(":SOURce:PM:MODE?", strTempResponse)
        strTempResponse = strTempResponse.Trim
        Select Case strTempResponse.ToUpper
            Case "LNO", "LNOISE"
                Return PMMode.LNOise
            Case "WDEV", "WDEVIATION"
                Return PMMode.WDEViation
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPhaseModulationMode' method (Response = " & strTempResponse & ")", ":SOURce:PM:MODE?")
        End Select

    End Function

    ''' <summary>
    ''' Translates the enum into the instrument's short waveform mnemonic by matching the
    ''' upper-cased member name. For example, NegativeRamp becomes "NEGATIVERAMP" and then "RDOW".
    ''' The match depends on the enum's member names, so renaming a member changes which branch it
    ''' hits.
    ''' </summary>
    Public Overridable Sub SetPhaseModulationWaveForm(ByVal ePMWaveForm As PMModulationWaveForm)
        Dim strCmd As String
        Dim strWvFrm As String = ""

        Select Case ePMWaveForm.ToString.ToUpper
            Case "SINEWAVE"
                strWvFrm = "SINE"
            Case "GAUSSIANNOISE"
                strWvFrm = "GAUS"
            Case "NEGATIVERAMP"
                strWvFrm = "RDOW"
            Case "POSITIVERAMP"
                strWvFrm = "RUP"
            Case "SQUAREWAVE"
                strWvFrm = "SQU"
            Case "TRIANGLEWAVE"
                strWvFrm = "TRI"
            Case "UNIFORMNOISE"
                strWvFrm = "UNIF"
        End Select

        strCmd = "SOURce:PM:INTernal:WAVe " & strWvFrm.ToString
        Me.Write(strCmd)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Reverses SetPhaseModulationWaveForm. Every mnemonic the setter sends is accepted, and most
    ''' also have a longer spelling; "SINE" and "RUP" have only one form. CR and LF are stripped
    ''' before matching.
    ''' </summary>
    Public Overridable Function GetPhaseModulationWaveForm() As PMModulationWaveForm

        Dim ePMWaveForm As PMModulationWaveForm
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = "SOURce:PM:INTernal:WAVe?"

        Me.Query(strCmd, strTempResponse)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        Select Case strTempResponse.ToUpper
            Case "SINE"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.SineWave
            Case "GAUS", "GAUSSIAN"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.GaussianNoise
            Case "RDOW", "RDOWN"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.NegativeRamp
            Case "RUP"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.PositiveRamp
            Case "SQU", "SQUARE"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.SquareWave
            Case "TRI", "TRIANGLE"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.TriangleWave
            Case "UNIF", "UNIFORM"
                ePMWaveForm = Rendalor_MG36200x.PMModulationWaveForm.UniformNoise
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPhaseModulationWaveForm' method (Response = " & strTempResponse & ")", strCmd)
        End Select

        Return ePMWaveForm

    End Function

    ''' <summary>
    ''' Queries the measured PM deviation and parses it with Double.TryParse, which uses the current
    ''' culture. A reply that does not parse raises InstrumentException instead of returning a
    ''' default.
    ''' </summary>
    Public Overridable Function ReadPhaseModulationMeterValue() As Double

        Dim strTempResponse As String = String.Empty
        Dim pmDeviation_rad As Double
        Dim strCmd As String = ":MEASure:PM:DEViation?"

        Query(strCmd, strTempResponse)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        pmDeviation_rad = 0

        If Not Double.TryParse(strTempResponse, pmDeviation_rad) Then
            Throw New InstrumentException("Invalid response received from " & _
                                          "Everest ReadPhaseModulationMeterValue Method (Response = " & strTempResponse & ")", strCmd)
        End If

        Return pmDeviation_rad
    End Function

    ''' <summary>
    ''' Value and unit are joined with spaces, so 2.5 gives ":SOURce:PM:INTernal:FREQuency 2.5"
    ''' followed by the unit enum's member name. Double.ToString uses the current culture for the
    ''' decimal separator.
    ''' </summary>
    Public Overridable Sub SetPhaseModulationInternalFrequency(ByVal intPMFreq As Double, ByVal eFreqUnits As InstrumentObject.FrequencyUnit)
        Me.Write(":SOURce:PM:INTernal:FREQuency " & intPMFreq.ToString & " " & eFreqUnits.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Unlike most getters here, a reply that does not parse returns Double.NaN instead of
    ''' throwing, so callers must test with Double.IsNaN. No line-ending cleanup is done because
    ''' TryParse's default number style already allows leading and trailing whitespace.
    ''' </summary>
    Public Overridable Function GetPhaseModulationInternalFrequency() As Double
        Dim strTempResponse As String = String.Empty
        Dim intTempResponse As Double
        Me.Query(":SOURce:PM:INTernal:FREQuency?", strTempResponse)
        If Double.TryParse(strTempResponse, intTempResponse) Then
            Return intTempResponse
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' The deviation is always sent in radians by appending the literal unit, so 0.5 gives
    ''' ":SOURce:PM:INTernal:DEViation 0.5 rad".
    ''' </summary>
    Public Overridable Sub SetPhaseModulationInternalDeviation(ByVal deviationIntPM As Double)
        Dim strCmd As String = ":SOURce:PM:INTernal:DEViation "
        Me.Write(strCmd & deviationIntPM.ToString & " rad")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The units argument chooses the MINimum, MAXimum or DEFault keyword, or a numeric value.
    ''' pmSensitivity is used only in the Numeric case and is ignored otherwise.
    ''' </summary>
    Public Overridable Sub SetExternalPMInputSensitivity(ByVal pmSensitivity As Double, ByVal units As ExtPMSensitivityParamUnits)
        Dim strCmd As String = ":SOURce:PM:EXTernal:SENSitivity"
        Dim strNewCmd As String = ""

        If units = ExtPMSensitivityParamUnits.Minimum Then
            strNewCmd = strCmd & " MINimum"

        ElseIf units = ExtPMSensitivityParamUnits.Maximum Then
            strNewCmd = strCmd & " MAXimum"

        ElseIf units = ExtPMSensitivityParamUnits.Default_ Then
            strNewCmd = strCmd & " DEFault"

        ElseIf units = ExtPMSensitivityParamUnits.Numeric Then
            strNewCmd = strCmd & " " & pmSensitivity.ToString
        End If

        Me.Write(strNewCmd)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' SweepMode members carry a leading underscore, which Remove(0, 1) drops, so _SWEEP becomes
    ''' "SWEEP" and _FIXed becomes "FIXed".
    ''' </summary>
    Public Overridable Sub SetSweepMode(ByVal sweepMode As SweepMode)
        WriteOPC(":SOURce:FREQuency:MODE " & sweepMode.ToString.Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetSweepState(ByVal state As InstrumentObject.State)
        WriteOPC(":INITiate:CONTinuous " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetSweepRetraceState(ByVal state As InstrumentObject.State)
        WriteOPC(":SWEep:RETRace " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Arm, trigger and abort send bare commands with no argument through WriteOPC, and unlike the
    ''' PM setters they add no sleep afterwards.
    ''' </summary>
    Public Overridable Sub ArmSweep()
        WriteOPC(":INITiate:IMMediate", 60)
    End Sub

    Public Overridable Sub TriggerSweep()
        WriteOPC(":TRIGger:IMMediate", 60)
    End Sub

    Public Overridable Sub AbortSweep()
        'Abort Sweep  -- OR -- 
        'Abort Measurement     
        WriteOPC(":ABORt", 60)
    End Sub

    ''' <summary>
    ''' The reply is upper-cased but not trimmed, so it must read exactly "CW", "FIXED", "LIST" or
    ''' "SWEEP" to map to a SweepMode.
    ''' </summary>
    Public Overridable Function GetSweepMode() As SweepMode
        Dim strTempResponse As String = String.Empty
        QueryOPC(":SOURce:FREQuency:MODE?", strTempResponse, 20)
        Select Case strTempResponse.ToUpper
            Case "CW"
                Return SweepMode._CW
            Case "FIXED"
                Return SweepMode._FIXed
            Case "LIST"
                Return SweepMode._LIST
            Case "SWEEP"
                Return SweepMode._SWEEP
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetSweepMode' method (Response = " & strTempResponse & ")", ":SOURce:FREQuency:MODE?")
        End Select

    End Function

    ''' <summary>
    ''' Only the words ON and OFF are accepted here, unlike GetPhaseModulationState, which also
    ''' takes 1 and 0. A numeric reply throws.
    ''' </summary>
    Public Overridable Function GetSweepState() As InstrumentObject.State
        Dim strTempResponse As String = String.Empty
        QueryOPC(":INITiate:CONTinuous?", strTempResponse, 20)
        Select Case strTempResponse.ToUpper
            Case "ON"
                Return InstrumentObject.State.ON
            Case "OFF"
                Return InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetSweepState' method (Response = " & strTempResponse & ")", ":INITiate:CONTinuous?")
        End Select

    End Function

    ''' <summary>
    ''' Uses the same matching rules as GetSweepState, applied to the retrace setting.
    ''' </summary>
    Public Overridable Function GetSweepRetraceState() As InstrumentObject.State
        Dim strTempResponse As String = String.Empty
        QueryOPC(":SWEep:RETRace?", strTempResponse, 20)
        Select Case strTempResponse.ToUpper
            Case "ON"
                Return InstrumentObject.State.ON
            Case "OFF"
                Return InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetSweepRetraceState' method (Response = " & strTempResponse & ")", ":SWEep:RETRace?")
        End Select

    End Function

    ''' <summary>
    ''' Unlike the other setters, no delay or OPC wait follows this write.
    ''' </summary>
    Public Overridable Sub SetSweepPoints(ByVal numOfPoints As Int32)
        'MG36201A and MG36202A only: do not program 1001 points
        Me.Write(":SOURce:SWEep1:POINts " & numOfPoints.ToString)
    End Sub

    ''' <summary>
    ''' Colons are stripped before parsing. A reply that still fails to parse returns 0, so a caller
    ''' cannot tell 0 points from an unreadable reply.
    ''' </summary>
    Public Overridable Function GetSweepPoints() As Int32
        Dim strTempResponse As String = String.Empty
        Dim intPt As Int32

        Me.Query(":SOURce:SWEep1:POINts?", strTempResponse)
        strTempResponse = strTempResponse.Replace(":", "")

        If Int32.TryParse(strTempResponse, intPt) Then
            Return intPt
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Parses the same way as GetSweepPoints but as a Double, and returns 0.0 when parsing fails.
    ''' </summary>
    Public Overridable Function GetStepSize() As Double
        Dim strTempResponse As String = String.Empty
        Dim dblStepSize As Double

        Me.Query(":SOURce:SWEep1:STEP?", strTempResponse)
        strTempResponse = strTempResponse.Replace(":", "")

        If Double.TryParse(strTempResponse, dblStepSize) Then
            Return dblStepSize
        End If

        Return 0.0

    End Function

    ''' <summary>
    ''' Builds the power mode keyword. SWEEP maps to "SWEep2", and LIST appends num, so num = 3
    ''' gives ":SOURce:POWer:MODE LIST3". num is ignored for the other modes and defaults to 1.
    ''' </summary>
    Public Overridable Sub SetPowerSweepMode(ByVal mode As SweepMode, Optional ByVal num As Integer = 1)

        Dim strMode As String = ""
        Select Case mode
            Case SweepMode._CW
                strMode = "CW"
            Case SweepMode._FIXed
                strMode = "FIXED"
            Case SweepMode._SWEEP
                strMode = "SWEep2"
            Case SweepMode._LIST
                strMode = "LIST" & num
        End Select
        Me.Write(":SOURce:POWer:MODE " & strMode)
    End Sub

    ''' <summary>
    ''' Reverses SetPowerSweepMode. "SWEEP2" maps back to _SWEEP, and any reply beginning with
    ''' "LIST" gives _LIST, so the list number is dropped: "LIST1" and "LIST3" both return _LIST.
    ''' StartsWith runs on the original reply, so that test is case-sensitive even though the Select
    ''' compares upper-cased text.
    ''' </summary>
    Public Overridable Function GetPowerSweepMode() As SweepMode
        Dim strResp As String = ""
        Me.Query("SOURce:POWer:MODE?", strResp)

        Select Case strResp.ToUpper
            Case "CW"
                Return SweepMode._CW
            Case "FIXED"
                Return SweepMode._FIXed
            Case "SWEEP2"
                Return SweepMode._SWEEP
            Case Else
                If strResp.StartsWith("LIST") Then
                    Return SweepMode._LIST
                Else
                    Throw New InstrumentException("Invalid response received from 'GetPowerMode' function call: " & strResp)
                End If
        End Select

    End Function

    '===============================================================
    ' Signal Generator properties and methods starting with S
    '===============================================================

    Public Overridable Sub SystemReboot()
        Dim strCmd As String = ":SYSTem:REBoot"

        WriteOPC(strCmd, 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY) 'MUST PROVIDE SOME LENGTHY DELAY TO ALLOW SYSTEM TO REBOOT BEFORE ISSUING ANY NEW COMMANDS.


    End Sub

    ''' <summary>
    ''' Only the Factory and Master values are mapped. The command goes out with plain Write rather
    ''' than WriteOPC, so the long sleep afterwards is the only wait.
    ''' </summary>
    Public Overridable Sub SystemDefaultReset(ByVal eSystDefRst As SystemDefaultResetType)
        Dim strCmd As String = String.Empty
        Select Case eSystDefRst
            Case SystemDefaultResetType.Factory
                strCmd = ":SYSTem:DEFault:RESet:FACTory"

            Case SystemDefaultResetType.Master
                strCmd = ":SYSTem:DEFault:RESet:MASTer"

        End Select

        Me.Write(strCmd)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY) 'MUST PROVIDE SOME LENGTHY DELAY TO ALLOW SYSTEM TO REBOOT BEFORE ISSUING ANY NEW COMMANDS.

    End Sub

#Region "Reset/Preset Methods"
    ''' <summary>
    ''' The order matters. The reference oscillator preset state is read first and switched OFF if
    ''' it was ON, with a 500 ms pause, and only then is *RST sent. The previous state is not
    ''' restored, so it stays OFF after this call.
    ''' </summary>
    Public Overloads Overrides Sub Reset()
        'CHECK PRESET REFERENCE OSC STATE BEFORE ISSUING A RESET.. COMMAND.  THIS IS TO MAKE SURE YOU HAVE CONTROL OF 
        'REFERENCE OSC STATE.  IN PARTICULAR NOT ALLOW SIGGENMG502XB TO RESET THE REFERENCE OSC
        'State when the reset command is executed.

        Dim eREFStat As InstrumentObject.State = GetRefOscillatorPresetState()

        'If eREFStat is ON, this is a precaution to turn it OFF when "*RST" command is issued.
        If eREFStat = Rendalor.Instrument.InstrumentObject.State.ON Then
            Write(":SYSTem:PRESet:REFerence:STATe OFF") 'SET PRESET REF.OSC STATE TO OFF
            System.Threading.Thread.Sleep(500)
        End If

        WriteOPC("*RST", 60) '*RST Reset the instrument
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Follows the same sequence as Reset but ends with :SYSTem:PRESet instead of *RST. The
    ''' reference oscillator preset state is left OFF if it was ON.
    ''' </summary>
    Public Overridable Sub Preset()

        'CHECK PRESET REFERENCE OSC STATE BEFORE ISSUING A PRESET.. COMMAND.  THIS IS TO MAKE SURE YOU HAVE CONTROL OF 
        'REFERENCE OSC STATE.  IN PARTICULAR NOT ALLOW SIGGENMG502XB TO RESET THE REFERENCE OSC
        'State when the reset command is executed.

        Dim eREFStat As InstrumentObject.State = GetRefOscillatorPresetState()

        'If eREFStat is ON, this is a precaution to turn it OFF when :SYSTem:PRESet command is issued.
        If eREFStat = Rendalor.Instrument.InstrumentObject.State.ON Then
            Write(":SYSTem:PRESet:REFerence:STATe OFF") 'SET PRESET REF.OSC STATE TO OFF
            System.Threading.Thread.Sleep(500)
        End If

        WriteOPC(":SYSTem:PRESet", 60) 'Same as *RST.  Reset the instrument

        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sets the reference oscillator preset state directly from presetRefOsc instead of reading it
    ''' first: ON for YES and OFF for any other value. It then presets with the same 500 ms and long
    ''' delays.
    ''' </summary>
    Public Overridable Sub Preset(ByVal presetRefOsc As IncludeRefOSCPreSet)

        'THIS IMPLEMENTATION GUARANTEES THE STATE OF THE REFERENCE OSCILLATOR STATE.  BEFORE CALLING THE GENERATOR'S
        'PRESET CMD, SIGGENMG52XB WILL SET THE REFERENCE OSC PRESET STATE TO SPECIFIED PRESET SELECTION; THEN CALL THE
        'GENERATOR'S PRESET COMMAND
        If presetRefOsc = IncludeRefOSCPreSet.YES Then
            WriteOPC(":SYSTem:PRESet:REFerence:STATe ON", 60)
        Else
            WriteOPC(":SYSTem:PRESet:REFerence:STATe OFF", 60)
        End If

        System.Threading.Thread.Sleep(500)
        WriteOPC(":SYSTem:PRESet", 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Reset and Preset use this to decide whether to switch the reference preset off. It accepts
    ''' word or digit replies and throws on anything else, which also stops those callers before any
    ''' reset is sent.
    ''' </summary>
    Public Overridable Function GetRefOscillatorPresetState() As InstrumentObject.State
        Dim strTempResponse As String = String.Empty
        Dim state As InstrumentObject.State
        Me.Query(":SYSTem:PRESet:REFerence:STATe?", strTempResponse)
        strTempResponse = strTempResponse.Trim

        Select Case strTempResponse.ToUpper
            Case "ON", "1"
                state = Rendalor.Instrument.InstrumentObject.State.ON
            Case "OFF", "0"
                state = Rendalor.Instrument.InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetRefOscillatorPresetState' " & _
                                              "method (Response = " & strTempResponse & ")", _
                                              ":SYSTem:PRESet:REFerence:STATe?")
        End Select

        Return state
    End Function
#End Region

    Public Overridable Sub ClearFailCounters()
        Write("DEBug:CLRCounters")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    'Register Query to return a Group of Registers.
    Public Overridable Function GetFailCounters() As String
        ' Returns the counter reply as raw text with CR and LF removed. The overload below parses
        ' single counters out of the same reply.
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":DEBug:COUNters?"

        QueryOPC(strCmd, strTempResponse, 20)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        Return strTempResponse

    End Function

    'This particular method returns the unlocked and unleveled fail counters as result.
    'Note:  the returned counters are represented as a pass-by-reference arguments.
    Public Overridable Function GetFailCounters(ByRef unlockedFailCounter As Int32, ByRef unleveledFailCounter As Int32) As String

        ' Parses named counters from the comma-separated reply. Each item is split on whitespace,
        ' and the item whose first token is the label supplies its second token as the value. For
        ' "Unleveled 3,Unlocked 5" the items become {"Unleveled","3"} and {"Unlocked","5"}, giving
        ' 3 and 5.
        Dim strResp As String = String.Empty
        Dim matches
        Dim strCmd As String = ":DEBug:COUNters?"

        QueryOPC(strCmd, strResp, 20)
        strResp = strResp.Replace(vbCr, "")
        strResp = strResp.Replace(vbLf, "")

        unleveledFailCounter = -1
        ' Like with no wildcard characters compares the whole token, so the first token must be
        ' exactly "Unleveled". An item with a leading space splits into an empty first token and
        ' does not match. If no item matches, matches(0) throws while the counter still holds -1.
        matches = (From dataitem In strResp.Split(",") Select dataitem.Split()).Where(Function(x) x(0) Like "Unleveled").ToList()
        unleveledFailCounter = Convert.ToInt32(matches(0)(1).ToString())

        unlockedFailCounter = -1
        ' The same lookup is repeated on the same reply for the unlocked counter. Both labels must
        ' be present, or an exception follows after the unleveled counter has already been set.
        matches = (From dataitem In strResp.Split(",") Select dataitem.Split()).Where(Function(x) x(0) Like "Unlocked").ToList()
        unlockedFailCounter = Convert.ToInt32(matches(0)(1).ToString())

        ' The caller gets the cleaned raw reply as well as the two parsed counters.
        Return strResp
    End Function

    'THIS FUNCTION IS USED TO ENABLE OR DISABLE SWEEP FAILURE CAPTURE BY THE SIGNAL GENERATOR.
    Public Overridable Sub SetSweepFailureCaptureState(ByVal state As InstrumentObject.State)
        ' The instrument takes 0 or 1 here, not the ON/OFF words, so the enum is mapped
        ' explicitly.
        Dim cmd As String = "DEBug:SWEep:STATus:OUTput:STATe "

        Select Case state
            Case InstrumentObject.State.OFF
                cmd &= "0"
            Case InstrumentObject.State.ON
                cmd &= "1"
        End Select

        Write(cmd)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetSweepFailureInfo(ByVal swpFailInfoType As SweepFailureInfoType) As Dictionary(Of String, List(Of Double))
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":DEBug:SWEep:FAIL:INFO? " & CInt(swpFailInfoType).ToString
        Dim arrayStr() As String
        Dim arraySize As Int32

        QueryOPC(strCmd, strTempResponse, 20)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")
        arrayStr = Split(strTempResponse, ",")
        arraySize = arrayStr.Length() - 1
        Dim str As String = String.Empty
        Dim item As String()
        Dim otuList As New List(Of Double)
        Dim intList As New List(Of Double)
        Dim dict As New Dictionary(Of String, List(Of Double))

        For i As Integer = 0 To arraySize

            str = String.Empty
            str = arrayStr(i).ToString.Trim()

            If String.IsNullOrEmpty(str) Then
                Continue For
            End If

            item = str.Split(" "c)

            If item(0).Contains("Unleveled") Then
                otuList.Add(Convert.ToDouble(item(1).Replace("Hz", "")))
            ElseIf item(0).Contains("Unlocked") Then
                intList.Add(Convert.ToDouble(item(1).Replace("Hz", "")))
            End If
        Next
        ' Both keys are always added, even when their lists are empty. The unlocked values are
        ' stored under "Unlock", not "Unlocked".
        dict.Add("Unleveled", otuList)
        dict.Add("Unlock", intList)

        Return dict
    End Function

    Public Overridable Function GetSystemErrorNext() As String
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":SYSTem:ERRor:NEXT?"

        ' The reply is returned with CR and LF removed.
        Query(strCmd, strTempResponse)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        Return strTempResponse
    End Function

    Public Overridable Function GetSystemError() As String
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":SYSTem:ERRor?"

        ' Unlike GetSystemErrorNext, the reply comes through QueryOPC and is returned without
        ' stripping line endings.
        QueryOPC(strCmd, strTempResponse, 20)

        Return strTempResponse

    End Function

    Public Overridable Sub ClearAllRegistersAndErrorQueue()
        ' *CLS is the standard IEEE 488.2 clear-status command. It is sent through WriteOPC with
        ' no further delay.
        Dim strCmd As String = "*CLS"
        WriteOPC(strCmd, 60)
    End Sub

    Public Overridable Sub SetSystemTime(ByVal hour As String, ByVal minutes As String, ByVal seconds As String)

        ' The three strings are inserted verbatim and separated by commas, so "14","05","30" gives
        ' ":SYSTem:TIME 14,05,30". No range or format check is made here.
        Dim strCmd As String = ":SYSTem:TIME " & hour & "," & minutes & "," & seconds
        WriteOPC(strCmd, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetSystemTime() As String

        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":SYSTem:TIME?"

        QueryOPC(strCmd, strTempResponse, 20)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")
        ' The comma-separated reply is reformatted with colons, so "14,05,30" returns "14:05:30".
        strTempResponse = strTempResponse.Replace(",", ":")

        Return strTempResponse
    End Function

    Public Overridable Sub SetSystemDate(ByVal FourDigitYear As String, ByVal Month As String, _
                                             ByVal Day As String)

        ' Year, month and day are sent verbatim as a comma-separated list in that order.
        ' Formatting, such as four digits for the year, is left to the caller.
        Dim strCmd As String = ":SYSTem:DATE " & FourDigitYear & "," & Month & "," & Day
        WriteOPC(strCmd, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetSystemDate() As String

        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":SYSTem:DATE?"

        QueryOPC(strCmd, strTempResponse, 20)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")
        ' Commas in the reply become slashes, so the parts come back in the instrument's order
        ' joined by "/".
        strTempResponse = strTempResponse.Replace(",", "/")

        Return strTempResponse

    End Function


    '===============================================================
    ' Signal Generator properties and methods starting with O
    '===============================================================

    Public Overrides Function GetOptions() As String
        Dim strTempResponse As String = String.Empty
        Dim strCmd As String = ":SYSTem:OPTions?"
        Dim hasVal As String()
        Me.QueryOPC(strCmd, strTempResponse, 20)
        strTempResponse = strTempResponse.Replace(vbCr, "")
        strTempResponse = strTempResponse.Replace(vbLf, "")

        ' The options reply is split on "/" with empty entries dropped and then rejoined with
        ' commas, so "A/B//C" returns "A,B,C". An empty reply yields an empty string.
        hasVal = (From item As String In strTempResponse.Split(New String() {"/"}, StringSplitOptions.RemoveEmptyEntries) Where item <> "").ToArray()
        Return String.Join(",", hasVal)
    End Function

    '===============================================================
    ' Signal Generator properties and methods starting with M
    '===============================================================

    Public Overridable Sub SetMinMaxFrequency(ByVal MinMaxFreq As MinMax, ByVal FreqValue As Decimal, ByVal freqUnits As InstrumentObject.FrequencyUnit)

        Dim strCmd As String
        Dim decFrequencySetting As Decimal = 0D
        ' Builds "FREQ", then the MIN, MAX or DEFAULT keyword, then the value and unit name, so
        ' MIN_ with 2 gives "FREQ MIN 2" followed by the unit enum's name. A MinMax value outside
        ' these three leaves only "FREQ " before the value.
        strCmd = "FREQ "

        Select Case MinMaxFreq
            Case MinMax.MIN_
                strCmd = strCmd & "MIN "
            Case MinMax.MAX_
                strCmd = strCmd & "MAX "
            Case MinMax.DEFAULT_
                strCmd = strCmd & "DEFAULT "
        End Select

        WriteOPC(strCmd & FreqValue.ToString & " " & freqUnits.ToString, 60)
    End Sub

    ''' <summary>
    ''' Queries the limit for the chosen keyword, so MAX_ sends "FREQ? MAX". The value returned is
    ''' whatever QueryDecimal leaves in decFrequencySetting, which starts at 0.
    ''' </summary>
    Public Overridable Function GetMinMaxFrequency(ByVal MinMaxFreq As MinMax) As Decimal

        Dim strCmd As String
        Dim decFrequencySetting As Decimal = 0D
        strCmd = "FREQ? "

        Select Case MinMaxFreq
            Case MinMax.MIN_
                strCmd = strCmd & "MIN"
            Case MinMax.MAX_
                strCmd = strCmd & "MAX"
            Case MinMax.DEFAULT_
                strCmd = strCmd & "DEFAULT"
        End Select

        QueryDecimal(strCmd, decFrequencySetting)

        Return decFrequencySetting
    End Function

    ''' <summary>
    ''' Uses the same layout as SetMinMaxFrequency, but the unit is always DBM, so MAX_ with 10
    ''' gives "POW MAX 10 DBM".
    ''' </summary>
    Public Overridable Sub SetMinMaxPower(ByVal MinMaxPwr As MinMax, ByVal PwrValue As Double)

        Dim strCmd As String
        Dim decPowerSetting As Decimal = 0D
        strCmd = "POW "

        Select Case MinMaxPwr
            Case MinMax.MIN_
                strCmd = strCmd & "MIN "
            Case MinMax.MAX_
                strCmd = strCmd & "MAX "
            Case MinMax.DEFAULT_
                strCmd = strCmd & "DEFAULT "
        End Select

        WriteOPC(strCmd & PwrValue.ToString & " DBM", 60)
    End Sub

    ''' <summary>
    ''' Mirrors GetMinMaxFrequency for power and reads a Double through QueryDouble, so MIN_ sends
    ''' "POW? MIN".
    ''' </summary>
    Public Overridable Function GetMinMaxPower(ByVal MinMaxPwr As MinMax) As Double

        Dim strCmd As String
        Dim decPowerSetting As Double = 0.0

        strCmd = "POW? "
        Select Case MinMaxPwr
            Case MinMax.MIN_
                strCmd = strCmd & "MIN"
            Case MinMax.MAX_
                strCmd = strCmd & "MAX"
            Case MinMax.DEFAULT_
                strCmd = strCmd & "DEFAULT"
        End Select

        QueryDouble(strCmd, decPowerSetting)

        Return decPowerSetting

    End Function

    Public Overridable Sub SetRFOutputState(ByVal state As InstrumentObject.State)
        WriteOPC(":OUTPut:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Accepts ON/1 and OFF/0 after trimming, like GetPhaseModulationState, and throws on anything
    ''' else.
    ''' </summary>
    Public Overridable Function GetRFOutputState() As InstrumentObject.State
        Dim strTempResponse As String = String.Empty
        Dim rfOutputState As InstrumentObject.State

        QueryOPC(":OUTPut:STATe?", strTempResponse, 20)
        strTempResponse = strTempResponse.Trim()
        Select Case strTempResponse.ToUpper
            Case "ON", "1"
                rfOutputState = InstrumentObject.State.ON
            Case "OFF", "0"
                rfOutputState = InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetRFOutputState' method (Response = " & strTempResponse & ")", _
                                              ":OUTPut:STATe?")
        End Select

        Return rfOutputState
    End Function

    ''' <summary>
    ''' Sends the hardware component's enum name and the caller's hex text as a comma-separated
    ''' pair. HexValueString is passed unchecked, so its format must already be what the instrument
    ''' expects.
    ''' </summary>
    Public Overloads Overridable Sub SetDebugRegister(ByVal eHWComp As HWComp, ByVal HexValueString As String)

        Dim strCmd As String = ":DIAGnostic:DEBug:REGister "

        strCmd &= eHWComp.ToString & "," & HexValueString.ToString

        WriteOPC(strCmd, 60)
    End Sub

End Class
