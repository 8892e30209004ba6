' Adds debug, self-test, measurement-selection, calibration, bias-tee, CSAC and TCXO commands to a
' hand-held spectrum analyzer driver by building SCPI text and sending it through the inherited
' Write, Read, Query and QueryDouble methods. Many setters write a command and then sleep for
' EMPIRICAL_DELAY, LONG_EMPIRICAL_DELAY or a fixed number of milliseconds so the instrument
' settles before the next command. A few setters confirm the new value through
' ValidateQueryResponse instead. Queries that return comma-separated fields are split and parsed
' by position, so the instrument's field order is part of the contract. Several calibration
' routines block the calling thread for up to a minute, while AdjustTCXO_DAC waits in one-second
' steps and checks CancelRequest between them.
#Region " Imports "

Imports Rendalor.Instrument


#End Region ' Imports

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "Variables"

#End Region

#Region " Public Methods "

#Region " SCPI Defined "


#Region " System/Debug Commands "


    ''' <summary>
    ''' Runs the analyzer self-test and unpacks the reply into selfTestResult. Both arguments are
    ''' ByRef: response returns the raw reply text and the struct returns the parsed values. The
    ''' reply must have at least 26 comma-separated fields, otherwise indexing throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Overridable Sub SPASelfTest(ByRef response As String, ByRef selfTestResult As SPASelfTestStruct)

        ' Cleared first so the caller never sees stale text if Read returns nothing.
        response = ""
        ' Write and Read are separate calls here rather than Query, so the three-second sleep
        ' falls between sending the query and reading its reply, which gives the test time to
        ' finish.
        Write("INITiate:SPA:SELFtest?")
        System.Threading.Thread.Sleep(3000)
        Read(response)

        Dim responses() As String = Split(response, ",")

        ' Field 0 is a code: exactly 2 means pass and any other value, including a non-numeric
        ' field that Val turns into 0, sets the fail flag.
        If Val(responses(0)) = 2 Then
            selfTestResult.OverallFailFlag = False 'pass
        Else
            selfTestResult.OverallFailFlag = True 'fail
        End If

        ' Fields 1 through 24 alternate between a reading and its status for channels V0 to V11.
        ' Each reading is divided by 1000, so a field of "3300" is stored as 3.3. CType from a
        ' string to the ADCStatus enum needs numeric text and throws InvalidCastException
        ' otherwise.
        selfTestResult.ADC_V0 = CSng(Val(responses(1)) / 1000)
        selfTestResult.ADC_V0_Status = CType(responses(2), ADCStatus)
        selfTestResult.ADC_V1 = CSng(Val(responses(3)) / 1000)
        selfTestResult.ADC_V1_Status = CType(responses(4), ADCStatus)
        selfTestResult.ADC_V2 = CSng(Val(responses(5)) / 1000)
        selfTestResult.ADC_V2_Status = CType(responses(6), ADCStatus)
        selfTestResult.ADC_V3 = CSng(Val(responses(7)) / 1000)
        selfTestResult.ADC_V3_Status = CType(responses(8), ADCStatus)
        selfTestResult.ADC_V4 = CSng(Val(responses(9)) / 1000)
        selfTestResult.ADC_V4_Status = CType(responses(10), ADCStatus)
        selfTestResult.ADC_V5 = CSng(Val(responses(11)) / 1000)
        selfTestResult.ADC_V5_Status = CType(responses(12), ADCStatus)
        selfTestResult.ADC_V6 = CSng(Val(responses(13)) / 1000)
        selfTestResult.ADC_V6_Status = CType(responses(14), ADCStatus)
        selfTestResult.ADC_V7 = CSng(Val(responses(15)) / 1000)
        selfTestResult.ADC_V7_Status = CType(responses(16), ADCStatus)
        selfTestResult.ADC_V8 = CSng(Val(responses(17)) / 1000)
        selfTestResult.ADC_V8_Status = CType(responses(18), ADCStatus)
        selfTestResult.ADC_V9 = CSng(Val(responses(19)) / 1000)
        selfTestResult.ADC_V9_Status = CType(responses(20), ADCStatus)
        selfTestResult.ADC_V10 = CSng(Val(responses(21)) / 1000)
        selfTestResult.ADC_V10_Status = CType(responses(22), ADCStatus)
        selfTestResult.ADC_V11 = CSng(Val(responses(23)) / 1000)
        selfTestResult.ADC_V11_Status = CType(responses(24), ADCStatus)
        ' Field 25 holds the overall pass/fail status, kept separately from the fail flag derived
        ' from field 0.
        selfTestResult.Overall_P_F = CType(responses(25), ADCStatus)


    End Sub

    ''' <summary>
    ''' Runs the module self-test in one Query and reports only the final verdict. The raw reply is
    ''' passed back through response.
    ''' </summary>
    Public Overridable Function RFModuleSelfTest(ByRef response As String) As Boolean
        Query("INITiate:TOPaz:MODule:SELFtest?", response)
        ' This sleep comes after Query has already returned the reply, so it only delays the
        ' return to the caller.
        System.Threading.Thread.Sleep(7000)
        Dim result() As String = response.Split(CChar(","))

        ' Exactly 26 fields are expected. Any other count raises an exception rather than reading
        ' a verdict from the wrong position.
        If result.Length <> 26 Then
            Throw New InstrumentException("Module self-test command has changed")
        End If
        ' The comparison is exact text: the last field must be exactly "0", with no surrounding
        ' whitespace, for the result to be True.
        Return result(25) = "0"

    End Function

    ''' <summary>
    ''' Sends the same module self-test query as RFModuleSelfTest but uses Write, a three-second
    ''' wait and Read, then fills a struct. Only fields 1 through 16 are read, as eight
    ''' reading/status pairs for V0 to V7. Field 0 and anything after field 16 are ignored, and a
    ''' reply with fewer than 17 fields throws on indexing.
    ''' </summary>
    Public Overridable Sub SPAModuleSelfTest(ByRef response As String, ByRef selfTestResult As SPAModuleSelfTestStruct)

        response = ""
        Write("INITiate:TOPaz:MODule:SELFtest?")
        System.Threading.Thread.Sleep(3000)
        Read(response)

        Dim responses() As String = Split(response, ",")

        ' Readings are scaled by 1/1000 in the same way as in SPASelfTest, and statuses must be
        ' numeric text to convert to ADCStatus.
        selfTestResult.ADC_V0 = CSng(Val(responses(1)) / 1000)
        selfTestResult.ADC_V0_Status = CType(responses(2), ADCStatus)
        selfTestResult.ADC_V1 = CSng(Val(responses(3)) / 1000)
        selfTestResult.ADC_V1_Status = CType(responses(4), ADCStatus)
        selfTestResult.ADC_V2 = CSng(Val(responses(5)) / 1000)
        selfTestResult.ADC_V2_Status = CType(responses(6), ADCStatus)
        selfTestResult.ADC_V3 = CSng(Val(responses(7)) / 1000)
        selfTestResult.ADC_V3_Status = CType(responses(8), ADCStatus)
        selfTestResult.ADC_V4 = CSng(Val(responses(9)) / 1000)
        selfTestResult.ADC_V4_Status = CType(responses(10), ADCStatus)
        selfTestResult.ADC_V5 = CSng(Val(responses(11)) / 1000)
        selfTestResult.ADC_V5_Status = CType(responses(12), ADCStatus)
        selfTestResult.ADC_V6 = CSng(Val(responses(13)) / 1000)
        selfTestResult.ADC_V6_Status = CType(responses(14), ADCStatus)
        selfTestResult.ADC_V7 = CSng(Val(responses(15)) / 1000)
        selfTestResult.ADC_V7_Status = CType(responses(16), ADCStatus)

    End Sub


    ''' <summary>
    ''' Selects one measurement mode using up to two commands. The first command is always sent; the
    ''' second only when the chosen case sets one. For example, ChannelPower sends
    ''' ":CONFigure:CHPower" and then ":SENSe:CHPower:STATe ON", each followed by EMPIRICAL_DELAY.
    ''' EmissionBandwidth, AMFMDemodulation, PhaseNoise and C2I send a single state command.
    ''' </summary>
    Public Overridable Sub SetActiveMeasurement(ByVal measureMask As MeasureMaskEnum)
        Dim alternateScpiCommand As String = String.Empty
        Dim secondaryScpiCommand As String = String.Empty
        Select Case measureMask
            Case MeasureMaskEnum.FieldStrength
                alternateScpiCommand = ":CONFigure:FSTRength"
                secondaryScpiCommand = ":SENSe:FSTRength:STATe ON"
            Case MeasureMaskEnum.OccupiedBandwidth
                alternateScpiCommand = ":CONFigure:OBWidth"
                secondaryScpiCommand = ":SENSe:OBWidth:STATe ON"
            Case MeasureMaskEnum.AdjustedChannelPowerRatio
                alternateScpiCommand = ":CONFigure:ACPower"
                secondaryScpiCommand = ":SENSe:ACPower:STATe ON"
            Case MeasureMaskEnum.ChannelPower
                alternateScpiCommand = ":CONFigure:CHPower"
                secondaryScpiCommand = ":SENSe:CHPower:STATe ON"
            Case MeasureMaskEnum.EmissionBandwidth
                alternateScpiCommand = ":SENSe:MEASure:EMBW:STATe ON"
                'No alt command for switching config of EMBW on the instrument
            Case MeasureMaskEnum.AMFMDemodulation
                alternateScpiCommand = ":SENSe:MEASure:AMFMdemod:STATe ON"
            Case MeasureMaskEnum.PhaseNoise
                alternateScpiCommand = ":SENSe:MEASure:PHASenoise:STATe ON"
                'No alt command for switching config of Phase Noise on the instrument
            Case MeasureMaskEnum.C2I
                alternateScpiCommand = ":SENSe:MEASure:CTOi:STATe ON"
            ' Every mask not listed above, including any combined or "none" value, sends
            ' ":CONFigure:NONE" followed by one semicolon-joined command that turns off all eight
            ' measurement states.
            Case Else
                alternateScpiCommand = ":CONFigure:NONE"
                secondaryScpiCommand = ":SENSe:FSTRength:STATe OFF; " & _
                                       ":SENSe:OBWidth:STATe OFF; " & _
                                       ":SENSe:ACPower:STATe OFF; " & _
                                       ":SENSe:CHPower:STATe OFF; " & _
                                       ":SENSe:MEASure:EMBW:STATe OFF; " & _
                                       ":SENSe:MEASure:AMFMdemod:STATe OFF; " & _
                                       ":SENSe:MEASure:PHASenoise:STATe OFF; " & _
                                       ":SENSe:MEASure:CTOi:STATe OFF"
        End Select

        Write(alternateScpiCommand)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ' The second write is skipped for the single-command cases, whose secondary string stays
        ' empty.
        If Not String.IsNullOrEmpty(secondaryScpiCommand) Then
            Write(secondaryScpiCommand)
            System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        End If

    End Sub

    ''' <summary>
    ''' The frequency passes through ConvertToHertz with the given unit before it is appended. The
    ''' command text therefore always carries the value ConvertToHertz returns, and the caller may
    ''' pass the number in any FrequencyUnit.
    ''' </summary>
    Public Overridable Sub SetAMFMDemodFrequency(ByVal frequency As [Decimal], Optional ByVal units As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        Write(("SENSe:MEASure:AMFMdemod:FREQuency " & InstrumentObject.ConvertToHertz(frequency, units)))
    End Sub

    Public Overridable Sub SetAMFMDemodType(ByVal type As DemodType)
        ' Sends the enum's underlying integer, so the DemodType numbering must match the
        ' instrument's type codes. The Parse and CStr steps turn that integer back into the same
        ' integer.
        Write(("SENSe:MEASure:AMFMdemod:TYPe " & Integer.Parse(CStr(CInt(type)))))
    End Sub

    ''' <summary>
    ''' Only Percent gets its own keyword. Every other enum value falls through to XDB.
    ''' </summary>
    Public Overridable Sub SetOccupiedBandwidthMethod(ByVal occBWMethod As OccupiedBandwidthMethodEnum)
        Dim scpiCmd As String = ":SENSe:OBWidth:METHod "
        Select Case occBWMethod
            Case OccupiedBandwidthMethodEnum.Percent
                scpiCmd &= "Percent"
            Case Else
                scpiCmd &= "XDB"
        End Select
        Write(scpiCmd)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetOccupiedBandwidthPower(ByVal powerIndBc As Integer)
        ' The integer is appended as-is with no range check, then the usual settle delay follows.
        Write(":SENSe:OBWidth:XDB " & powerIndBc)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Reads the first comma-separated field of the fetch reply as a Decimal. An empty reply, or an
    ''' empty or whitespace first field, raises an InstrumentException that carries the command
    ''' text.
    ''' </summary>
    Public Overridable Function GetOccupiedBandwidth() As [Decimal]
        Write(":FETCh:OBWidth?")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Dim response As String = String.Empty
        Read(response)
        If Not String.IsNullOrEmpty(response) AndAlso Split(response, ",")(0).Trim.Length > 0 Then
            Dim result As [Decimal] = ConvertStringToDecimal(Split(response, ",")(0))
            Return result
        Else
            Throw New InstrumentException("No response received from DUT", ":FETCh:OBWidth?")
        End If
    End Function

    ''' <summary>
    ''' Sets the Sweep Mode to FFT 
    ''' </summary>
    ''' <param name="fftSweepMode"></param>
    Public Overridable Sub SetFFTSweepMode(ByVal fftSweepMode As FFTSweepModeEnum)
        ' Sends the enum member's name, not its number, so renaming a FFTSweepModeEnum member
        ' changes the command text the instrument receives.
        Write("SWEep:MODE " & fftSweepMode.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Returns the second comma-separated field (index 1) of the temperature reply. A missing
    ''' second field or a value Single.Parse cannot read is wrapped in an InstrumentException that
    ''' includes the raw reply.
    ''' </summary>
    Public Overridable Function GetMixerTemperature() As Single
        Dim response As String = String.Empty
        Query(":SENSe:SPATemperature?", response)
        Dim temp As Single
        Try
            temp = Single.Parse(response.Split(CType(",", Char))(1))
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & response, ex)
        End Try
        Return temp
    End Function


#End Region

#Region " Measure Commands "

    ''' <summary>
    ''' Starts one sweep immediately. Callers poll IsSweepComplete afterwards to learn when it has
    ''' finished.
    ''' </summary>
    Public Overrides Sub TriggerSweep()
        Write(":INITiate:IMMediate")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Reports completion only when the trimmed operation status reads exactly "256". Any other
    ''' text, including "0", another number or a combined status value, returns False.
    ''' </summary>
    Public Overrides Function IsSweepComplete() As Boolean
        Dim strBuff As String = String.Empty
        Query(":STATus:OPERation?", strBuff)
        If strBuff.Trim = "256" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Integer.Parse throws if the reply is empty or not an integer, so a malformed reply surfaces
    ''' as an exception rather than as False.
    ''' </summary>
    Public Overridable Function IsOverPower() As Boolean
        Dim opstatus As Integer
        Dim retVal As String = String.Empty
        Query("SENSe:OPSTatus?", retVal)
        opstatus = Integer.Parse(retVal)
        ' A nonzero value means over power detected.
        If opstatus = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

#Region " Calibration Commands "
    ''' <summary>
    ''' Starts the relay repeatability test with sample count and two attenuation values as
    ''' comma-separated integers. There is no wait here; GetRelayRepeatabilityResults reads the
    ''' outcome.
    ''' </summary>
    Public Overridable Sub RunRelayRepeatability(ByVal NoOfSamples As Integer, ByVal Attten1 As Integer, ByVal Atten2 As Integer)
        Write("DEB:SPA:TEST:REL " & NoOfSamples.ToString & "," & Attten1.ToString & "," & Atten2.ToString)

    End Sub
    ''' <summary>
    ''' Reads four comma-separated numbers in the order attenuation 1 min, attenuation 1 max,
    ''' attenuation 2 min, attenuation 2 max into the ByRef arguments, after a one-second wait. Too
    ''' few fields or a non-numeric field is wrapped in an InstrumentException that shows the raw
    ''' reply.
    ''' </summary>
    Public Overridable Sub GetRelayRepeatabilityResults(ByRef Atten1Min As Double, ByRef Atten1Max As Double, ByRef Atten2Min As Double, ByRef Atten2Max As Double)
        Dim ResultString As String = String.Empty
        Dim ResultStringArray() As String
        Write("DEB:SPA:TEST:REL?")
        System.Threading.Thread.Sleep(1000)
        Read(ResultString)
        Try
            ResultStringArray = Split(ResultString, ",")
            Atten1Min = CDbl(ResultStringArray(0))
            Atten1Max = CDbl(ResultStringArray(1))
            Atten2Min = CDbl(ResultStringArray(2))
            Atten2Max = CDbl(ResultStringArray(3))
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & ResultString, ex)
        End Try

    End Sub

    ''' <param name="state"></param>
    ''' <remarks>
    ''' <para> 
    '''  This is a Toggle OFF/ON Switch to handle Selecting Dynamic Attenuation on SPA
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetDynamicAttenuationState(ByVal state As InstrumentObject.State)
        ' ON sends 1 and every other State value sends 0.
        If state = InstrumentObject.State.ON Then
            Write("POWer:ATTenuation:DYNamic 1")
        Else
            Write("POWer:ATTenuation:DYNamic 0")
        End If
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <param name="refLevel"></param>
    Public Overridable Sub SetRelativeRefLevel(ByVal refLevel As Single)
        ' After the write, ValidateQueryResponse receives the command root, the expected value and
        ' a label to confirm the setting took effect.
        Write(":DISPlay:WINDow:TRACe:Y:RRLevel " & refLevel.ToString)
        ValidateQueryResponse(":DISPlay:WINDow:TRACe:Y:RRLevel", refLevel, "Set Relative Ref Level")
    End Sub

    ''' <summary>
    ''' The mapping is inverted: high power sends 0 and low power sends 1. The read-back check then
    ''' expects that same integer.
    ''' </summary>
    Public Overridable Sub SetTransmissionModePower(ByVal isHighPower As Boolean)
        Dim setValue As Integer
        If isHighPower = True Then
            setValue = 0
        Else
            setValue = 1
        End If
        Write("SENSe:CALibration:TMPower " & setValue)
        ValidateQueryResponse("SENSe:CALibration:TMPower", setValue, "Set Transmission Mode Power")
    End Sub

    ''' <summary>
    ''' Starts the transmission-mode calibration without reading any reply.
    ''' IsTransmissionModeCalValid can be queried afterwards.
    ''' </summary>
    Public Overridable Sub PerformTransmissionModeCal()
        Write("SENSe:CALibration:TMCal")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Any nonzero integer counts as valid and 0 as invalid. A non-integer reply makes
    ''' Integer.Parse throw.
    ''' </summary>
    Public Overridable Function IsTransmissionModeCalValid() As Boolean
        Dim strBuff As String = String.Empty
        Query("SENSe:CALibration:TMValid?", strBuff)
        Dim result As Integer = Integer.Parse(strBuff)
        If result = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes the valid flag and immediately reads it back through IsTransmissionModeCalValid, with
    ''' no delay between the two. A mismatch in either direction raises an InstrumentException.
    ''' </summary>
    Public Overridable Sub SetTransmissionModeCalValidFlag(ByVal calState As State)

        If calState = State.ON Then
            Write("SENSe:CALibration:TMValid 1")
        Else
            Write("SENSe:CALibration:TMValid 0")

        End If

        Dim isTrans As Boolean = IsTransmissionModeCalValid()
        ' Non-short-circuit And/Or are used, so both comparisons are always evaluated. The
        ' exception fires when ON reads back invalid or OFF reads back valid.
        If ((calState = State.ON) And (isTrans = False)) Or ((calState = State.OFF) And (isTrans = True)) Then
            Throw New InstrumentException("Failed to Set Transmission Mode Cal Valid Flag!", "SENSe:CALibration:TMValid")
        End If

    End Sub
#End Region

#Region " Input CorrectionsCommands "

    ''' <summary>
    ''' The bias-tee setters use LONG_EMPIRICAL_DELAY rather than the shorter delay.
    ''' </summary>
    Public Overridable Sub SetBiasTeeState(ByVal state As State)
        If state = State.ON Then
            Write("SENSe:BIAStee:STATe On")
        Else
            Write("SENSe:BIAStee:STATe Off")
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetBiasTeeVoltage(ByVal voltage As Double)
        ' The Double is appended using VB's default string conversion, which follows the current
        ' culture's decimal separator.
        Write("SENSe:BIAStee:VOLTage " & voltage)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetBiasTeeCurrentSetting(ByVal currentSetting As BiasTeeCurrentSetting)
        ' Sends the numeric value of BiasTeeCurrentSetting, so the enum values must match the
        ' instrument's current codes.
        Write("SENSe:BIAStee:CURRent " & CInt(currentSetting))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The queried value is divided by 1000 and rounded to one decimal place. For example, a
    ''' reading of 12340 is returned as 12.3.
    ''' </summary>
    Public Overridable Function GetBiasTeeVoltage() As Double
        Dim outVoltage As Double
        QueryDouble("SENSe:BIAStee:VOLTage?", outVoltage)
        Return CDbl((Math.Round((outVoltage / 1000), 1)))
    End Function

    ' Returns in mA
    Public Overridable Function GetBiasTeeCurrent() As Double
        Dim strBuff As String = String.Empty
        Query("SENSe:BIAStee:CURRent?", strBuff)
        ' Val parses any leading number and returns 0 for text that does not start with a number,
        ' so a bad reply reads as 0 instead of throwing.
        Return Val(strBuff)
    End Function

    ''' <summary>
    ''' Each debug switch below writes a fixed on/off command and then waits LONG_EMPIRICAL_DELAY.
    ''' Any State other than ON sends the off form.
    ''' </summary>
    Public Overridable Sub SetNoiseDiodeState(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.ON Then
            Write("SENSe:DEBug:NOISediode On")
        Else
            Write("SENSe:DEBug:NOISediode Off")
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetStepAmp1State(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.ON Then
            Write("DEBug:STepAMP1 1")
        Else
            Write("DEBug:STepAMP1 0")
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetStepAmp2State(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.ON Then
            Write("DEBug:STepAMP2 1")
        Else
            Write("DEBug:STepAMP2 0")
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The integer is sent as-is with no range check.
    ''' </summary>
    Public Overridable Sub SetStepAttenuator(ByVal attenuationValue As Integer)
        Write("DEBug:StepATTen " & attenuationValue.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sends the enum's numeric value, then checks the read-back against that same integer.
    ''' </summary>
    Public Overridable Sub SetSAWFilterBandwidth(ByVal filterBW As SawFilterBandwidth)
        Write("DEBug:ZORA:SAWFilter " & CInt(filterBW))
        ValidateQueryResponse("DEBug:ZORA:SAWFilter", CInt(filterBW), "Set SAW Filter Bandwidth")
    End Sub

#End Region

#Region "CSAC Commands "
    ''' <summary>
    ''' Sends CSAC sub-command 6 with the steer value as the third argument, then waits three
    ''' seconds.
    ''' </summary>
    Public Overridable Sub SetFrequencySteer(ByVal steerValue As Integer)
        Write("SENSe:BASE:DEBug:CSAC 6,1," & steerValue & ",0")
        System.Threading.Thread.Sleep(3000)

    End Sub

    ''' <summary>
    ''' Same as SetFrequencySteer but uses sub-command 7 and passes the value as a delta.
    ''' </summary>
    Public Overridable Sub SetFrequencySteerDelta(ByVal steerValue As Integer)
        Write("SENSe:BASE:DEBug:CSAC 7,1," & steerValue & ",0")
        System.Threading.Thread.Sleep(3000)

    End Sub

    ''' <summary>
    ''' Sub-command 9 takes no value, so all three arguments are zero.
    ''' </summary>
    Public Overridable Sub LatchFrequencySteer()
        Write("SENSe:BASE:DEBug:CSAC 9,0,0,0")
        System.Threading.Thread.Sleep(3000)

    End Sub


    ''' <summary>
    ''' Sub-command 8 returns text containing "=". The part after the first "=" is converted
    ''' implicitly to Integer. A reply without "=" throws on indexing, and a non-numeric value
    ''' throws on conversion.
    ''' </summary>
    Public Overridable Function GetFrequencySteer() As Integer
        Dim ResponseString As String = String.Empty
        Query("SENSe:BASE:DEBug:CSAC 8,0,0,0", ResponseString)
        Dim CSACData() As String = Split(ResponseString, "=")
        Return CSACData(1)
    End Function

    Public Overridable Function GetCsacStatus() As String
        Dim ResponseString As String = String.Empty
        Query("SENSe:BASE:DEBug:CSAC 11,0,0,0", ResponseString)
        ' Returns the sub-command 11 reply trimmed but otherwise unparsed.
        Return ResponseString.Trim
    End Function

#End Region

#Region " Additional Code "
    ''' <summary>
    ''' Set the SPA Trigger Threshold Level
    ''' </summary>
    ''' <param name="trigLevel"></param>
    ''' <remarks>
    ''' <para> 
    ''' Commands:
    ''' TRIGger:VIDeo:LEVel 
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetTriggerLevel(ByVal trigLevel As Single)
        ' Writes the level with no settle delay and no read-back check.
        Write("TRIGger:VIDeo:LEVel " & trigLevel.ToString)
    End Sub

    ''' <summary>
    ''' To Set the frequency divisions values int he Graph for SPA
    ''' </summary>
    ''' <param name="scale"></param>
    ''' <remarks>
    ''' <para>
    '''   Commands:
    '''     :DISPlay:WINDow:TRACe:Y:RPDIvision <numeric_value>
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetRelativeScale(ByVal scale As Single)
        Write(":DISPlay:WINDow:TRACe:Y:RPDIvision " & scale.ToString)
        ' The scale is confirmed through ValidateQueryResponse in the same way as
        ' SetRelativeRefLevel.
        ValidateQueryResponse(":DISPlay:WINDow:TRACe:Y:RPDIvision", scale, "Set Relative scale")
    End Sub

    ''' <summary>
    ''' Request for Data
    ''' </summary>
    ''' <remarks>
    ''' <para>
    '''    Commands:
    '''  DEBug:CALibration:REQuest:DATa
    ''' </para>
    ''' </remarks>
    Public Overridable Function GetCalibrationData() As String
        Dim responseString As String = String.Empty
        ' The command itself returns no data. After a six-second wait the text is read from a
        ' fixed file path on the instrument through IO_ReadTextFile and returned unchanged.
        Write("DEBug:CALibration:REQuest:DATa")
        System.Threading.Thread.Sleep(6000)
        responseString = IO_ReadTextFile("/card0/sys/app/spa/SPA_Calibration_data.txt")
        Return responseString
    End Function


    ''' <summary>
    ''' Toggle the IF Shape Calibration table In SPA
    ''' </summary>
    ''' <param name="_state"></param>
    ''' <remarks>  
    ''' <para> 
    ''' Commands:
    '''   DEBug:CALibration:SHAPe:SETon <ON> | <OFF>
    ''' </para>
    ''' </remarks>
    Public Overridable Sub ToggleIFShapeCalibration(ByVal _state As State)
        ' The text after the command is the State member's name with its first character removed,
        ' so renaming State members changes what the instrument receives.
        Write("DEBug:CALibration:SHAPe:SETon " & _state.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub


    ''' <summary>
    ''' Set the Calibration Ref Level for the SPA
    ''' </summary>
    ''' <param name="calState"></param>
    ''' <remarks>
    ''' <para> 
    '''    Commands:
    ''' DEBug:CALibration:TEMPsetrlcal ON (if calState is set to ON)
    ''' DEBug:CALibration:TEMPsetrlcal OFF (if calState is set to OFF) 
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetRefLevelCalValidFlag(ByVal calState As State)
        ' Unlike SetIFCalValidFlag, no delay follows this write.
        If calState = State.ON Then
            Write(":DEBug:CALibration:TEMPsetrlcal ON")
        Else
            Write(":DEBug:CALibration:TEMPsetrlcal OFF")
        End If
    End Sub


    ''' <summary>
    ''' Set the If Calibration for the SPA
    ''' </summary>
    ''' <param name="calState"></param>
    ''' <remarks>
    ''' <para>
    '''  Commands:
    ''' DEBug:CALibration:IFON ON (if calState is set to ON)
    ''' DEBug:CALibration:IFON OFF (if calState is set to OFF) 
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetIFCalValidFlag(ByVal calState As State)
        If calState = State.ON Then
            Write(":DEBug:CALibration:IFON ON")
        Else
            Write(":DEBug:CALibration:IFON OFF")
        End If
        ' A two-second wait follows the IF calibration switch, longer than the usual settle delay.
        System.Threading.Thread.Sleep(2000)
    End Sub


    ''' <summary>
    ''' Switch to turn ON and OFF IFOutput in SPA
    ''' </summary>
    ''' <param name="switchState"></param>
    ''' <remarks>
    ''' <para> 
    ''' Commands:
    ''' DEBug:IFOUTputSwitch 0 (if switchState is set to OFF))
    ''' DEBug:IFOUTputSwitch 1 (if switchState is set ON))
    ''' </para>
    ''' </remarks>
    Public Overridable Sub ToggleIFOutputSwitch(ByVal switchState As State)
        If switchState = State.ON Then
            Write(":DEBug:IFOUTputSwitch 1")
        Else
            Write(":DEBug:IFOUTputSwitch 0")
        End If
        System.Threading.Thread.Sleep(1000)
    End Sub


    ''' <summary>
    ''' Set the IF BW State for SPA
    ''' </summary>
    ''' <param name="setting"></param>
    ''' <remarks>
    ''' <para> 
    '''  NARR
    '''      Optimizes the IF BW path for narrow sweep span frequencies.
    '''  WIDE
    '''      Optimizes the IF BW path for wide sweep span frequencies.
    '''  AUTO
    '''      Automatically chooses the most appropriate IF BW path. This is the
    '''      same as CZER in the SCPI command.
    ''' Commands:
    ''' SENSe:OPTion:IF:BWSTate NARR
    ''' SENSe:OPTion:IF:BWSTate WIDE
    ''' SENSe:OPTion:IF:BWSTate AUTO 
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetIFBandwidthState(ByVal setting As IFBandwidthState)
        ' Sends the enum's numeric value rather than the NARR, WIDE or AUTO keywords listed above,
        ' so IFBandwidthState's numbering must match what the instrument accepts.
        Write(":SENSe:OPTion:IF:BWSTate " & CInt(setting))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#Region "TCXO- Related Commands"

    ''' <summary>
    ''' This command executes the Tune Up/Down and Save to EEPROM.
    ''' </summary>
    ''' <param name="frequencyInHz"></param>
    Public Overridable Sub AdjustTCXO_DAC(ByVal frequencyInHz As Decimal, Optional ByVal waitTimeInSec As Integer = 25)


        ' Starts the tune to the given frequency. The loop below only waits and sends nothing
        ' more.
        Write(":DEBug:REFerence:TUNe " & frequencyInHz.ToString)

        ' The loop runs from 0 to waitTimeInSec inclusive, so the default of 25 gives up to 26
        ' one-second waits. DoEvents keeps the UI message loop running, so a cancel can set
        ' CancelRequest. Cancelling only ends the wait early and sends no stop command.
        For i As Integer = 0 To waitTimeInSec
            Application.DoEvents()
            If Me.CancelRequest Then
                Exit For
            End If
            System.Threading.Thread.Sleep(1000)
        Next

    End Sub


    ''' <summary>
    ''' This command queries the tune-up value
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    Public Overridable Function GetTCXOValue(ByVal parameter As TCXOParameter) As [Decimal]
        ' Sends the parameter's numeric code, waits EMPIRICAL_DELAY, then reads the reply and
        ' converts it as a whole with ConvertStringToDecimal.
        Write(":DEBug:REFerence:PARameter? " & CInt(parameter))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        Dim response As String = String.Empty

        Read(response)

        Return ConvertStringToDecimal(response)

    End Function


    ''' <summary>
    ''' This command changes the TCXO DAC values
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks>
    ''' <para> 
    '''   DEBug:REFerence:DAC {value<0000-4095, or <d0000-4095, or <x00too0fff}
    ''' </para>
    ''' </remarks>
    Public Overridable Sub SetTCXO_DAC(ByVal value As Integer)

        ' The integer is appended without range checking against the limits listed above.
        Write(":DEBug:REFerence:DAC " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub


    ''' <summary>
    ''' This command performs the IF Gain Calibration
    ''' </summary>
    ''' <param name="status"></param>
    ''' <remarks>
    ''' <para> 
    '''  DEBug:CALibration:IFGain
    ''' </para>
    ''' </remarks>
    Public Overridable Sub PerformIFGainCal(ByRef status As Integer)
        ' status is preset to -1 so that it stays at -1 if the read or the CInt conversion throws
        ' before the final assignment. A successful run replaces it with the integer the
        ' instrument returns. The calibration gets 20 seconds before the reply is read.
        status = -1
        Write("DEBug:CALibration:IFGain")
        System.Threading.Thread.Sleep(20000)
        Dim response As String = String.Empty
        Read(response)

        status = CInt(response.Trim())

    End Sub




    ''' <summary>
    ''' This command performs the IF Shape Calibration
    ''' </summary>
    ''' <param name="status"></param>
    ''' <remarks>
    ''' <para> 
    '''  DEBug:CALibration:SHAPe
    ''' </para>
    ''' </remarks>
    Public Overridable Sub PerformIFShapeCal(ByRef status As Integer)
        ' Follows the same -1 preset and read pattern as PerformIFGainCal but waits 30 seconds.
        status = -1
        Write("DEBug:CALibration:SHAPe")
        System.Threading.Thread.Sleep(30000)
        Dim response As String = String.Empty
        Read(response)

        status = CInt(response.Trim())

    End Sub


    ''' <summary>
    ''' This command performs the EVM Calibration 
    ''' </summary>
    ''' <param name="status"></param>
    Public Overridable Sub PerformEVMCal(ByRef status As Integer)
        ' Follows the same pattern again with a 60-second wait, the longest blocking call here.
        status = -1
        Write("DEBug:EVMCal")
        System.Threading.Thread.Sleep(60000)
        Dim response As String = String.Empty
        Read(response)

        status = CInt(response.Trim())

    End Sub

    ''' <summary>
    ''' Sends the pretune calibration and blocks for 20 seconds. No reply is read, so the caller
    ''' gets no status.
    ''' </summary>
    Public Overridable Sub PerformPretuneCal()

        Write("DEBug:CALibration:PRETune")
        System.Threading.Thread.Sleep(20000)

    End Sub


#End Region
#End Region

#End Region 'Scpi

#End Region ' Public

End Class
