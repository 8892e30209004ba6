' Drives the frequency-modulation settings of this signal generator class, plus a few related AM,
' PM and synthesizer settings, by sending text commands through the class's Write and Query
' members. Each setter builds one command string from its arguments, writes it, and in most cases
' then sleeps for the shared EMPIRICAL_DELAY before returning. Getters send the matching query,
' which fills a response string. They strip whitespace or CR/LF and map keyword replies back to
' enum members, raising InstrumentException with the reply and query text when nothing matches.
' Numeric getters instead return NaN, or 0, on an unparsable reply. Calibration values use
' separate set, read-back and save commands, and a YTOBand argument picks between HIGH-band nodes
' and the default nodes.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Rendalor.Instrument

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base

#Region "Constants"

#End Region

#Region "IRendalorSignalGenerator Methods"

#Region "Methods - Synthesizers & Pulse Modulation"

#Region "Methods - AM Modulation"

    ''' <summary>
    ''' Writes a raw value to one of two AM external sensitivity calibration DACs. Node A is the
    ''' default, so any DAC enum value other than DACB_Calibration goes to SDAC:A. For example,
    ''' DACB_Calibration with 512 sends ':DIAG:DEB:MOD:AM:SDAC:B 512'. The integer is not
    ''' range-checked.
    ''' </summary>
    Public Overridable Sub SetAmplitudeModulationSensitivityCalDAC(ByVal dacToSet As AM_Ext_Sensitivity_Cal_Dac, ByVal dacValue As Integer)

        Dim dacProperty As String = ":DIAG:DEB:MOD:AM:SDAC:A"
        Select Case dacToSet
            Case AM_Ext_Sensitivity_Cal_Dac.DACB_Calibration
                dacProperty = ":DIAG:DEB:MOD:AM:SDAC:B"
        End Select

        Me.Write(dacProperty & " " & dacValue.ToString())
        Thread.Sleep(Rendalor_MG36200x.EMPIRICAL_DELAY)
    End Sub

#End Region

#Region "Methods - FM Modulation"

    ''' <summary>
    ''' The argument sent is the State member's name with its first character removed, so renaming
    ''' members of InstrumentObject.State changes the command text. The mute, phase monitor, extend,
    ''' wide alignment and PM state setters build their argument the same way.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationState(ByVal state As InstrumentObject.State)
        Me.Write(":SOURce:FM:STATe " & state.ToString().Remove(0, 1))
        Thread.Sleep(Rendalor_MG36200x.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Accepts both the keyword and the numeric form of a boolean reply, compared
    ''' case-insensitively after trimming. Anything else, including an empty reply, raises
    ''' InstrumentException carrying the reply and the query.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationState() As InstrumentObject.State
        Dim respStr As String = String.Empty
        Me.Query(":SOURce:FM:STATe?", respStr)
        respStr = respStr.Trim
        Select Case respStr.ToUpper
            Case "ON", "1"
                Return InstrumentObject.State.[ON]
            Case "OFF", "0"
                Return InstrumentObject.State.[OFF]
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFrequencyModulationState' method (Response = " & respStr & ")", _
                                              ":SOURce:FM:STATe?")
        End Select
    End Function

    ''' <summary>
    ''' The enum member name is sent verbatim as the parameter, so FMModulationSource names must
    ''' stay valid instrument keywords in their mixed long/short spelling.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationSource(ByVal eSource As Rendalor_MG36200x.FMModulationSource)
        Dim outStr As String = "SOURce:FM:SOURce " & eSource.ToString()

        Me.Write(outStr)
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' The reply is stripped of CR and LF but not of spaces before matching. Short and long forms
    ''' map to the same member. A bare 'INT' reply reads as INTernal1, while 'EXT' stays distinct
    ''' from 'EXT1' and maps to EXTernal.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationSource() As Rendalor_MG36200x.FMModulationSource
        Dim eSource As FMModulationSource
        Dim respStr As String = String.Empty
        Dim queryStr As String = "SOURce:FM:SOURce?"

        Me.Query(queryStr, respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper()
            Case "INT", "INTERNAL1"
                eSource = FMModulationSource.INTernal1
            Case "EXT", "EXTERNAL"
                eSource = FMModulationSource.EXTernal
            Case "EXT1", "EXTERNAL1"
                eSource = FMModulationSource.EXTernal1
            Case "EXT2", "EXTERNAL2"
                eSource = FMModulationSource.EXTernal2
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFrequencyModulationSource' method (Response = " & respStr & ")", queryStr)
        End Select

        Return eSource
    End Function

    ''' <summary>
    ''' Polarity goes to a debug node rather than the SOURce subsystem, with the enum name sent as
    ''' is, e.g. POSitive.
    ''' </summary>
    Public Overridable Sub SetExtFrequencyModulationPolarity(ByVal fmPolarity As Rendalor_MG36200x.FMPolarity)
        Me.Write("DEBug:FM:polarity " & fmPolarity.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Both the abbreviated and the full polarity keywords are recognised. Any other reply throws,
    ''' and the exception message names GetExtFMPolarity rather than this method's name.
    ''' </summary>
    Public Overridable Function GetExtFrequencyModulationPolarity() As Rendalor_MG36200x.FMPolarity
        Dim respStr As String = String.Empty
        Me.Query("DEBug:FM:polarity?", respStr)
        respStr = respStr.Trim
        Select Case respStr.ToUpper
            Case "POS", "POSITIVE"
                Return FMPolarity.POSitive
            Case "NEG", "NEGATIVE"
                Return FMPolarity.NEGative
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetExtFMPolarity' method (Response = " & respStr & ")", _
                                              "DEBug:FM:polarity?")
        End Select
    End Function

    ''' <summary>
    ''' Translates each FMModulationWaveForm member to the instrument's short keyword by matching
    ''' the upper-cased member name, so NegativeRamp becomes 'RDOW'. A member outside these seven
    ''' cases leaves the keyword empty, and the command is then written with nothing after WAVe.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationWaveForm(ByVal eFMWaveForm As Rendalor_MG36200x.FMModulationWaveForm)
        Dim strWaveFormType As String = ""
        Select Case eFMWaveForm.ToString.ToUpper
            Case "SINEWAVE"
                strWaveFormType = "SINE"
            Case "GAUSSIANNOISE"
                strWaveFormType = "GAUS"
            Case "NEGATIVERAMP"
                strWaveFormType = "RDOW"
            Case "POSITIVERAMP"
                strWaveFormType = "RUP"
            Case "SQUAREWAVE"
                strWaveFormType = "SQU"
            Case "TRIANGLEWAVE"
                strWaveFormType = "TRI"
            Case "UNIFORMNOISE"
                strWaveFormType = "UNIF"
        End Select

        Dim cmdStr As String = "SOURce:FM:INTernal:WAVe " & strWaveFormType.ToString

        Me.Write(cmdStr)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Inverse of the setter's table, also accepting longer reply spellings such as 'GAUSSIAN' or
    ''' 'RDOWN'. The setter sends only the short forms, so a waveform set here reads back through
    ''' the first keyword of its case.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationWaveForm() As Rendalor_MG36200x.FMModulationWaveForm
        Dim eFMWaveForm As FMModulationWaveForm
        Dim respStr As String = String.Empty
        Dim queryStr As String = "SOURce:FM:INTernal:WAVe?"
        Me.Query(queryStr, respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper
            Case "SINE"
                eFMWaveForm = FMModulationWaveForm.SineWave
            Case "GAUS", "GAUSSIAN"
                eFMWaveForm = FMModulationWaveForm.GaussianNoise
            Case "RDOW", "RDOWN"
                eFMWaveForm = FMModulationWaveForm.NegativeRamp
            Case "RUP"
                eFMWaveForm = FMModulationWaveForm.PositiveRamp
            Case "SQU", "SQUARE"
                eFMWaveForm = FMModulationWaveForm.SquareWave
            Case "TRI", "TRIANGLE"
                eFMWaveForm = FMModulationWaveForm.TriangleWave
            Case "UNIF", "UNIFORM"
                eFMWaveForm = FMModulationWaveForm.UniformNoise
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFrequencyModulationWaveForm' method (Response = " & respStr & ")", queryStr)
        End Select

        Return eFMWaveForm
    End Function

    ''' <summary>
    ''' Sends the detection mode's enum name as the query parameter and expects a whole number back.
    ''' Integer.TryParse rejects fractional text, so a reply like '12.5' raises InstrumentException
    ''' rather than being rounded. CR and LF are removed first, and other surrounding whitespace is
    ''' tolerated by the parse.
    ''' </summary>
    Public Overridable Function ReadFrequencyModulationMeterValue(ByVal eFMMeterDetection As FMMeterDetection) As Integer
        Dim respStr As String = String.Empty
        Dim queryStr As String = ":DIAGnostic:DEBug:MODulation:FM:METer?"
        Dim intValue As Integer
        Me.Query(queryStr & " " & eFMMeterDetection.ToString, respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        intValue = 0
        If Integer.TryParse(respStr, intValue) = False Then
            Throw New InstrumentException("Invalid response received from Everest ReadFrequencyModulationMeterValue Method (Response = " & respStr & ")", _
                                          queryStr & " " & eFMMeterDetection.ToString.ToUpper)
        End If
        Return intValue
    End Function

    Public Overridable Function SetFrequencyModulationMeterAverageTime(ByVal fmMeterAveTimeSec As Double) As Double
        Throw New System.NotImplementedException("Not Implemented: Use Updated Method 'SetFrequencyModulationMeterAverageTime'")
    End Function

    ''' <summary>
    ''' The interval is written as a bare number of seconds formatted by Double.ToString, with no
    ''' unit suffix.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationMeterMeasurementInterval(ByVal fmMeterMeasIntervalTimeSec As Double)
        Me.Write(":SOURce:FM:EXTernal:METer:INTerval " & fmMeterMeasIntervalTimeSec.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Value and unit go out as two tokens, the number followed by the FrequencyUnit member name.
    ''' For example, 1.5 with a member named KHZ yields ':SOURce:FM:INTernal:FREQuency 1.5 KHZ'.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationInternalFrequency(ByVal intFMFreq As Double, ByVal eFreqUnits As InstrumentObject.FrequencyUnit)
        Me.Write(":SOURce:FM:INTernal:FREQuency " & _
                 intFMFreq.ToString() & " " & eFreqUnits.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Double.TryParse allows leading and trailing whitespace, including a trailing line feed, so
    ''' the reply is not stripped first. An unparsable or empty reply yields Double.NaN instead of
    ''' an exception, so callers must test with Double.IsNaN. The other Double getters in this class
    ''' follow the same convention.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationInternalFrequency() As Double
        Dim respstr As String = String.Empty
        Me.Query(":SOURce:FM:INTernal:FREQuency?", respstr)
        Dim resultValue As Double
        If Double.TryParse(respstr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' Uses the same number-plus-unit layout as the internal frequency setter, aimed at the
    ''' internal deviation node.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationInternalDeviation(ByVal deviationIntFM As Double, ByVal eFreqUnits As InstrumentObject.FrequencyUnit)
        Me.Write(":SOURce:FM:INTernal:DEVIation  " & deviationIntFM.ToString() _
                 & " " & eFreqUnits.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetFrequencyModulationInternalDeviation() As Double
        Dim respstr As String = String.Empty
        Me.Query(":SOURce:FM:INTernal:DEVIation?", respstr)
        Dim resultValue As Double
        If Double.TryParse(respstr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function
    ''' <summary>
    ''' Queries the MEASure subsystem rather than a SOURce setting, so the result is a measured
    ''' deviation rather than a configured one. Parse failure gives NaN.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationExternalDeviation() As Double
        Dim respstr As String = String.Empty
        Me.Query(":MEASure:FM:DEViation?", respstr)
        Dim resultValue As Double
        If Double.TryParse(respstr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' Phase-modulation counterpart of the external FM deviation read, with the same NaN-on-failure
    ''' rule.
    ''' </summary>
    Public Overridable Function GetPhaseModulationExternalDeviation() As Double
        Dim respstr As String = String.Empty
        Me.Query(":MEASure:PM:DEViation?", respstr)
        Dim resultValue As Double
        If Double.TryParse(respstr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function
    Public Overridable Sub SetFrequencyModulationMute(ByVal state As InstrumentObject.State)
        Me.Write("DEBug:FM:MUTE " & state.ToString().Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Reply handling matches GetFrequencyModulationState, but the exception message names
    ''' GetFMMute.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationMute() As InstrumentObject.State
        Dim respStr As String = String.Empty
        Me.Query("DEBug:FM:MUTE?", respStr)
        respStr = respStr.Trim
        Select Case respStr.ToUpper
            Case "ON", "1"
                Return InstrumentObject.State.[ON]
            Case "OFF", "0"
                Return InstrumentObject.State.[OFF]
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFMMute' method (Response = " & respStr & ")", _
                                              "DEBug:FM:MUTE?")
        End Select
    End Function

    ''' <summary>
    ''' Only the three coupling modes matched here produce a write, each mapped to the instrument's
    ''' short token; HP1KHZ, for example, becomes 'HP1K'. Any other member sends nothing, yet the
    ''' delay still runs.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationHPFFilterCoupling(ByVal eFMFilterCoupling As Rendalor_MG36200x.FMHPFFilterCouplingMode)
        Dim outStr As String = ":SOURce:FM:HFILter "
        Dim fmHPFMode As String = eFMFilterCoupling.ToString.ToUpper
        Select Case fmHPFMode
            Case "DC"
                Write(outStr & "DC")
            Case "HP63HZ"
                Write(outStr & "HP63")
            Case "HP1KHZ"
                Write(outStr & "HP1K")
        End Select
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Recognises only the short tokens that the setter sends, so a long-form reply raises
    ''' InstrumentException.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationHPFFilterCoupling() As Rendalor_MG36200x.FMHPFFilterCouplingMode
        Dim respStr As String = String.Empty
        Dim eFMFilterCoupling As FMHPFFilterCouplingMode

        Me.Query(":SOURce:FM:HFILter?", respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper
            Case "DC"
                eFMFilterCoupling = FMHPFFilterCouplingMode.DC
            Case "HP63"
                eFMFilterCoupling = FMHPFFilterCouplingMode.HP63HZ
            Case "HP1K"
                eFMFilterCoupling = FMHPFFilterCouplingMode.HP1KHZ
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFrequencyModulationHPFFilterCoupling' method (Response = " & respStr & ")", ":SOURce:FM:HFILter?")
        End Select

        Return eFMFilterCoupling
    End Function

    ''' <summary>
    ''' External FM calibration values are changed by a DATA command and stored by a separate
    ''' DATA:SAVE command, issued here by SaveFrequencyModulationExternalADCOffsetValue.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationExternalADCOffsetValue(ByVal fmAdcOffsetValue As Integer)
        Me.Write("DIAGnostic:CALibration:MODulation:FM:EXTernal:ADC:DATA " & fmAdcOffsetValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SaveFrequencyModulationExternalADCOffsetValue()
        Me.Write("DIAGnostic:CALibration:MODulation:FM:EXTernal:ADC:DATA:SAVE")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Gain is a Double formatted by ToString, unlike the integer offset above.
    ''' SaveFrequencyModulationExternalADCGainValue sends its save command.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationExternalADCGainValue(ByVal fmADCGainValue As Double)
        Me.Write("DIAGnostic:CALibration:MODulation:FM:EXTernal:GAIN:DATA " & fmADCGainValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SaveFrequencyModulationExternalADCGainValue()
        Me.Write("DIAGnostic:CALibration:MODulation:FM:EXTernal:GAIN:DATA:SAVE")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Rear-panel waveform amplitude is set and queried on the AMPlitude node, while its save
    ''' method targets AMPlitude:DATA:SAVE.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationRearPanelWaveformAmplitude(ByVal fmRPWaveformValue As Double)
        Me.Write("DIAGnostic:CALibration:MODulation:FM:RPanel:WAVEform:AMPlitude " & fmRPWaveformValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetFrequencyModulationRearPanelWaveformAmplitude() As Double
        Dim respStr As String = String.Empty
        Me.Query("DIAGnostic:CALibration:MODulation:FM:RPanel:WAVEform:AMPlitude?", respStr)
        Dim resultValue As Double
        If Double.TryParse(respStr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function

    Public Overridable Sub SaveFrequencyModulationRearPanelWaveformAmplitudeValue()
        Me.Write("DIAGnostic:CALibration:MODulation:FM:RPanel:WAVEform:AMPlitude:DATA:SAVE")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' YTOBand.HIGH selects the HDELay node, and every other band value falls through to DELay. For
    ''' example, HIGH with 150 writes 'DIAGnostic:CALibration:MODulation:FM:HDELay:DATA 150'. The
    ''' get and save methods use the same band switch, so all three must be given the same band to
    ''' act on one value.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationCalibrationDelayValue(ByVal YTOBand As Rendalor_MG36200x.YTOBand, ByVal fmDelayValue As UInteger)
        Dim outStr As String = "DIAGnostic:CALibration:MODulation:FM:DELay:DATA"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            outStr = "DIAGnostic:CALibration:MODulation:FM:HDELay:DATA"
        End If

        Me.Write(outStr & " " & fmDelayValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub


    ''' <summary>
    ''' The reply is parsed as a Double and converted with CUInt, which rounds to the nearest
    ''' integer with ties to even, so '1234.6' gives 1235 and '2.5' gives 2. A value below -0.5 or
    ''' above UInteger.MaxValue makes CUInt throw OverflowException. An unparsable reply returns 0,
    ''' which cannot be told apart from a stored zero.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationCalibrationDelayValue(ByVal YTOBand As Rendalor_MG36200x.YTOBand) As UInteger
        Dim queryStr As String = "DIAGnostic:CALibration:MODulation:FM:DELay:DATA?"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            queryStr = "DIAGnostic:CALibration:MODulation:FM:HDELay:DATA?"
        End If
        Dim respStr As String = String.Empty
        Dim resultOutputDbl As Double

        Me.Query(queryStr, respStr)
        If Double.TryParse(respStr, resultOutputDbl) Then
            Return CUInt(resultOutputDbl)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Stores the delay for one band, using the same HIGH/other split as the setter.
    ''' </summary>
    Public Overridable Sub SaveFrequencyModulationCalibrationDelayValue(ByVal YTOBand As Rendalor_MG36200x.YTOBand)
        Dim outStr As String = "DIAGnostic:CALibration:MODulation:FM:DELay:DATA:SAVE"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            outStr = "DIAGnostic:CALibration:MODulation:FM:HDELay:DATA:SAVE"
        End If
        Me.Write(outStr)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The position's numeric enum value is spliced into the node name. A position whose value is 2
    ''' with gain 0.75 writes 'DIAGnostic:CALibration:MODulation:FM:TUNE:GAIN2:DATA 0.75'.
    ''' Renumbering FMCalTuneGainPosition therefore changes which node is addressed.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationCalibrationTuneGain(ByVal calPosition As Rendalor_MG36200x.FMCalTuneGainPosition, ByVal fmTuneGainValue As Double)
        Me.Write("DIAGnostic:CALibration:MODulation:FM:TUNE:GAIN" & _
            Convert.ToString(CType(calPosition, Integer)) & _
            ":DATA " & fmTuneGainValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Builds the same GAIN node name as the setter, ending in ':DATA?'. An unparsable reply gives
    ''' NaN.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationCalibrationTuneGain(ByVal calPosition As Rendalor_MG36200x.FMCalTuneGainPosition) As Double
        Dim respStr As String = String.Empty
        Me.Query("DIAGnostic:CALibration:MODulation:FM:TUNE:GAIN" & _
            Convert.ToString(CType(calPosition, Integer)) & _
            ":DATA?", respStr)
        Dim resultValue As Double
        If Double.TryParse(respStr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' The save targets only the node for the given position, so each position is saved by its own
    ''' call.
    ''' </summary>
    Public Overridable Sub SaveFrequencyModulationCalibrationTuneGain(ByVal calPosition As Rendalor_MG36200x.FMCalTuneGainPosition)
        Me.Write("DIAGnostic:CALibration:MODulation:FM:TUNE:GAIN" & _
            Convert.ToString(CType(calPosition, Integer)) & _
            ":DATA:SAVE")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Writes the wide tune gain as a single number, with HIGH selecting the HTUNE node and other
    ''' bands the TUNE node.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationCalibrationWideTuneGain(ByVal YTOBand As Rendalor_MG36200x.YTOBand, ByVal fmDelayValue As Double)
        Dim outStr As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            outStr = ":DIAGnostic:CALibration:MODulation:FM:WIDE:HTUNE:GAIN:DATA"
        End If

        Me.Write(outStr & " " & fmDelayValue.ToString())
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Uses the same nodes as the numeric setter, but the payload is JSON text wrapped in single
    ''' quotes so it is sent as one string argument. The text is inserted as is.
    ''' FrequencyModulationCalibrationWideTuneGainSupportsJSON reports whether the instrument
    ''' answers this node in that form.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationCalibrationWideTuneGainV2(ByVal YTOBand As Rendalor_MG36200x.YTOBand, ByVal fmCalJSONString As String)
        Dim ytoBandStr As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            ytoBandStr = ":DIAGnostic:CALibration:MODulation:FM:WIDE:HTUNE:GAIN:DATA"
        End If
        Me.Write(ytoBandStr & " " & "'" & fmCalJSONString & "'")
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Method used to check whether JSON strings are accepted by 'FrequencyModulationCalibrationWideTuneGain' methods.
    ''' </summary>
    Public Overridable Function FrequencyModulationCalibrationWideTuneGainSupportsJSON() As Boolean
        ' Only the default-band node is queried, whatever band will later be used. The reply is
        ' lower-cased and searched for 'version', so a plain numeric reply yields False and a
        ' reply containing that word in any case yields True.
        Dim queryCmd As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA?"
        Dim response As String = String.Empty
        Me.Query(queryCmd, response)
        response = response.ToLower
        If response.Contains("version") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Numeric read of the wide tune gain. If the instrument answers with JSON text, TryParse fails
    ''' and NaN is returned; the V2 getter returns that text instead.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationCalibrationWideTuneGain(ByVal YTOBand As Rendalor_MG36200x.YTOBand) As Double
        Dim queryStr As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA?"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            queryStr = ":DIAGnostic:CALibration:MODulation:FM:WIDE:HTUNE:GAIN:DATA?"
        End If
        Dim respStr As String = String.Empty
        Dim resultValue As Double

        Me.Query(queryStr, respStr)
        If Double.TryParse(respStr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If

    End Function

    ''' <summary>
    ''' Returns the reply unparsed and untrimmed, so JSON text reaches the caller intact. A null or
    ''' empty reply becomes String.Empty.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationCalibrationWideTuneGainV2(ByVal YTOBand As Rendalor_MG36200x.YTOBand) As String
        Dim queryStr As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA?"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            queryStr = ":DIAGnostic:CALibration:MODulation:FM:WIDE:HTUNE:GAIN:DATA?"
        End If
        Dim respStr As String = String.Empty

        Me.Query(queryStr, respStr)
        If Not String.IsNullOrEmpty(respStr) Then
            Return respStr
        Else
            Return String.Empty
        End If
    End Function


    ''' <summary>
    ''' Save uses the same HIGH/other band split as the set and get methods.
    ''' </summary>
    Public Overridable Sub SaveFrequencyModulationCalibrationWideTuneGain(ByVal YTOBand As Rendalor_MG36200x.YTOBand)
        Dim outStr As String = ":DIAGnostic:CALibration:MODulation:FM:WIDE:TUNE:GAIN:DATA:SAVE"
        If (YTOBand = Rendalor_MG36200x.YTOBand.HIGH) Then
            outStr = ":DIAGnostic:CALibration:MODulation:FM:WIDE:HTUNE:GAIN:DATA:SAVE"
        End If
        Me.Write(outStr)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Maps upper-cased enum names to the instrument's mixed-case keywords, so Locked2 becomes
    ''' 'LOCKed2'. A member not listed leaves the keyword empty, and the command goes out with
    ''' nothing after MODE.
    ''' </summary>
    Public Overridable Sub SetFrequencyModulationPLLMode(ByVal eFMPLLMode As Rendalor_MG36200x.FMPLLMode)
        Dim tmpStr As String = String.Empty
        Select Case eFMPLLMode.ToString.ToUpper
            Case "LOCKED"
                tmpStr = "LOCKed"
            Case "LOCKED1"
                tmpStr = "LOCKed1"
            Case "LOCKED2"
                tmpStr = "LOCKed2"
            Case "UNLOCKED"
                tmpStr = "UNLocked"
        End Select
        Dim outStr As String = ":SOURce:FM:MODE " & tmpStr

        Me.Write(outStr)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' CR and LF are stripped before matching, and an unmatched reply raises InstrumentException
    ''' with the query text.
    ''' </summary>
    Public Overridable Function GetFrequencyModulationPLLMode() As Rendalor_MG36200x.FMPLLMode
        Dim respStr As String = String.Empty
        Dim queryStr As String = ":SOURce:FM:MODE?"
        Dim eFMPLLMode As FMPLLMode

        Me.Query(queryStr, respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper
            ' Each locked mode is accepted in its short or long form and read back as the
            ' mode that was set.
            Case "LOCK", "LOCKED"
                eFMPLLMode = FMPLLMode.Locked
            Case "LOCK1", "LOCKED1"
                eFMPLLMode = FMPLLMode.Locked1
            Case "LOCK2", "LOCKED2"
                eFMPLLMode = FMPLLMode.Locked2
            Case "UNL", "UNLOCKED"
                eFMPLLMode = FMPLLMode.Unlocked
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFrequencyModulationPLLMode' method (Response = " & respStr & ")", queryStr)
        End Select

        Return eFMPLLMode

    End Function

    ''' <summary>
    ''' Phase monitor is a diagnostic debug node, and its argument is built like the other state
    ''' setters'.
    ''' </summary>
    Public Overridable Sub SetSynthPhaseMonitorState(ByVal state As InstrumentObject.State)
        Me.Write(":DIAGnostic:DEBug:SYNThesizer:PHASe:MONitor " & state.ToString().Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Unlike the FM state getter, only '1' and '0' are accepted, so an 'ON' or 'OFF' reply throws.
    ''' </summary>
    Public Overridable Function GetSynthPhaseMonitorState() As InstrumentObject.State
        Dim respStr As String = String.Empty
        Me.Query(":DIAGnostic:DEBug:SYNThesizer:PHASe:MONitor?", respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper
            Case "1"
                Return InstrumentObject.State.[ON]
            Case "0"
                Return InstrumentObject.State.[OFF]
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetSynthPhaseMonitorState' method (Response = " & respStr & ")", _
                                          ":DIAGnostic:DEBug:SYNThesizer:PHASe:MONitor?")
        End Select
    End Function

    ''' <summary>
    ''' Sends the raw integer, unchecked, to the FM reference debug node.
    ''' </summary>
    Public Overridable Sub SetFMReferenceDAC(ByVal fmReferenceDAC As Integer)
        Me.Write(":DIAGnostic:DEBug:MODulation:FM:REFerence " & fmReferenceDAC.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Despite its parameter name, this writes to the WIDE:TUNE:GAIN debug node, again as a raw
    ''' unchecked integer.
    ''' </summary>
    Public Overridable Sub SetFMWideTuneGainDAC(ByVal fmReferenceDAC As Integer)
        Me.Write(":DIAGnostic:DEBug:MODulation:FM:WIDE:TUNE:GAIN " & fmReferenceDAC.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Frequency-per-volt units send the value followed by a unit token. For example, 2.5 with
    ''' KHZ_Volt writes ':SOURce:FM:EXTernal:SENSitivity 2.5 KHZ/V'. Minimum, Maximum and Default_
    ''' clear freqUnitSpecified, so only the keyword is sent and fmSensitivity is ignored.
    ''' </summary>
    Public Overridable Sub SetExternalFMInputSensitivity(ByVal fmSensitivity As Double, ByVal units As Rendalor_MG36200x.ExtFMSensitivityParamUnits)
        Dim outStr As String = ":SOURce:FM:EXTernal:SENSitivity"
        Dim freqUnitSpecified As Boolean = True
        Dim cmndStr As String = ""
        If (units = ExtFMSensitivityParamUnits.HZ_Volt) Then
            cmndStr = "HZ/V"
        ElseIf (units = ExtFMSensitivityParamUnits.KHZ_Volt) Then
            cmndStr = "KHZ/V"
        ElseIf (units = ExtFMSensitivityParamUnits.MHZ_Volt) Then
            cmndStr = "MHZ/V"
        ElseIf (units = ExtFMSensitivityParamUnits.GHZ_Volt) Then
            cmndStr = "GHZ/V"
        ElseIf (units = ExtFMSensitivityParamUnits.Minimum) Then
            cmndStr = "MINimum"
            freqUnitSpecified = False
        ElseIf (units = ExtFMSensitivityParamUnits.Maximum) Then
            cmndStr = "MAXimum"
            freqUnitSpecified = False
        ElseIf (units = ExtFMSensitivityParamUnits.Default_) Then
            cmndStr = "DEFault"
            freqUnitSpecified = False
        End If

        ' A units value outside the listed cases keeps freqUnitSpecified True with an empty unit,
        ' so the number is sent followed by a trailing space.
        If (freqUnitSpecified = True) Then
            Me.Write(outStr & " " & fmSensitivity.ToString() & " " & cmndStr)
        Else
            Me.Write(outStr & " " & cmndStr)
        End If

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Returns the number exactly as the instrument reports it, with no unit conversion, or NaN
    ''' when the reply does not parse.
    ''' </summary>
    Public Overridable Function GetExternalFMInputSensitivity() As Double
        Dim respstr As String = String.Empty
        Me.Query(":SOURce:FM:EXTernal:SENSitivity?", respstr)
        Dim resultValue As Double
        If Double.TryParse(respstr, resultValue) Then
            Return resultValue
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' Unlike most setters here, no delay follows this write, so the caller's next command may
    ''' reach the instrument at once.
    ''' </summary>
    Public Overridable Sub SetFMFrequencyExtendedState(ByVal state As InstrumentObject.State)
        Me.Write(":DEBug:FM:FREQuency:EXTend " & state.ToString().Remove(0, 1))
    End Sub
    ''' <summary>
    ''' Accepts only numeric '1' and '0' replies, as the phase monitor getter does.
    ''' </summary>
    Public Overridable Function GetFMFrequencyExtendedState() As InstrumentObject.State
        Dim respStr As String = String.Empty
        Me.Query(":DEBug:FM:FREQuency:EXTend?", respStr)
        respStr = respStr.Replace(vbCr, "")
        respStr = respStr.Replace(vbLf, "")
        Select Case respStr.ToUpper
            Case "1"
                Return InstrumentObject.State.[ON]
            Case "0"
                Return InstrumentObject.State.[OFF]
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetFMFrequencyExtendedState' method (Response = " & respStr & ")", _
                                          ":DEBug:FM:FREQuency:EXTend?")
        End Select
    End Function
    ''' <summary>
    ''' Also returns without the post-write delay.
    ''' </summary>
    Public Overridable Sub SetFMWideAlignmentState(ByVal state As InstrumentObject.State)
        Me.Write(":DEBug:FM:WIDE:ALIG " & state.ToString().Remove(0, 1))
    End Sub

    ''' <summary>
    ''' Switches phase modulation using the same state argument construction as the FM state setter,
    ''' followed by the usual delay.
    ''' </summary>
    Public Overridable Sub SetPhaseModulationState(ByVal state As InstrumentObject.State)
        Me.Write(":SOURce:PM:STATe " & state.ToString().Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#End Region

#End Region

#End Region

End Class
