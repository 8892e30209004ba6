' Drives a handheld analyzer's tracking generator, its LTE measurements and its EV-DO/CDMA
' measurements by sending text commands through Write and reading replies through Query. Setters
' follow one of two patterns: write then confirm the setting through ValidateQueryResponse, or
' write then pause with a fixed delay so the instrument can settle before the next command. Fetch
' methods query once, split the reply on commas and convert fields by position into a result
' structure. A field of "--" is treated as "no value" and left unassigned. Conversion or indexing
' failures are rethrown as InstrumentException with the fetch command attached.
Imports Rendalor.Instrument
Imports System.Threading
Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region " Tracking Generator Commands "
    'NOTE: The TG commands are sent out to all instruments in the TG option class.
    'The availability of each command is based on the model of the specific instrument

    Public Overridable Sub TG_SendGainFactorCalibrationData(ByVal calData As String)

        ' Calibration payloads are sent as-is after the header, with no read-back; the
        ' EMPIRICAL_DELAY pause after each write spaces out consecutive calibration blocks.
        Write("DEBug:TG:CALibration:GAIN " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub TG_SendALCAttenThruCalibrationData(ByVal calData As String)

        Write("DEBug:TG:CALibration:ATTENThru " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub TG_SendALCAttenAmpCalibrationData(ByVal calData As String)

        Write("DEBug:TG:CALibration:ATTENAmp " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub TG_SendALCTemperatureCalibrationData(ByVal calData As String)

        Write("DEBug:TG:ALC:TEMPerature:CALibration " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    'MS2711D/MS2713E/MS2712E
    Public Overridable Sub TG_SendVNACalibrationData()

        ' Only a header is sent here, with no payload, unlike the other VNA calibration senders.
        Write("SENSe:DEBug:TG:VNA:Calibration")

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub TG_SendFirstVNACalibrationData(ByVal calData As String)

        ' Same payload form as TG_SendNextVNACalibrationData; only the header differs, CALFirst
        ' here and CALNext there.
        Write("SENSe:DEBug:TG:VNA:CALFirst " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub TG_SendNextVNACalibrationData(ByVal calData As String)

        Write("SENSe:DEBug:TG:VNA:CALNext " & calData)

        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub TG_SetSN(ByVal tgSerialNumber As String)

        ' The serial number is sent unquoted, so any text in it is passed straight into the
        ' command line.
        Write("DEBUG:TGSN " & tgSerialNumber)

        ' The header without "?" is given to ValidateQueryResponse together with the value just
        ' written and a label for the step.
        ValidateQueryResponse("DEBUG:TGSN", tgSerialNumber, "Set TG Serial Number")

    End Sub
    Public Overridable Function TG_GetSN() As String

        Dim response As String = String.Empty

        Query("DEBUG:TGSN?", response)

        ' Trimming removes surrounding whitespace and line terminators from the reply before it is
        ' returned.
        Return response.Trim

    End Function

    Public Overridable Sub TG_StartALCCalibrationDownload()

        ' Opens a detector calibration download; TG_StopALCCalibrationDownload sends the matching
        ' end command, and no delay is applied in between.
        Write("DEBug:GARNet:TG:STARtdetcal")

    End Sub
    Public Overridable Sub TG_StopALCCalibrationDownload()

        Write("DEBug:GARNet:TG:ENDDetcal")

    End Sub
    Public Overridable Sub TG_StartAttenuatorCalibrationDownload()

        Write("DEBug:GARNet:TG:STARtattncal")

    End Sub
    Public Overridable Sub TG_StopAttenuatorCalibrationDownload()

        Write("DEBug:GARNet:TG:ENDattncal")

        ' Over a TCP/IP interface, the end of the attenuator download gets the longer pause before
        ' the next command; other interfaces return at once.
        If (Me.InterfaceType = HWInterfaceType.Tcpip) Then
            Thread.Sleep(LONG_EMPIRICAL_DELAY)
        End If

    End Sub

    Public Overridable Sub TG_SetOutputMode(ByVal outputMode As TGOutputMode)

        ' ToString sends the enum member's name here, whereas the setters below join the enum with
        ' &, which converts it to its underlying number.
        Write("SENSe:GENerator:MODe " & outputMode.ToString)

        ValidateQueryResponse("SENSe:GENerator:MODe", outputMode.ToString, "Set TG Output Mode")

    End Sub
    Public Overridable Function TG_GetOutputMode() As String

        Dim response As String = String.Empty

        Query("SENSe:GENerator:MODe?", response)

        Return response.Trim

    End Function

    Public Overridable Sub TG_SetLO1PowerRegister(ByVal registerNumber As Integer)

        ' The register number is written as text, while the Integer itself is passed for
        ' validation.
        Write("DEBug:GARNet:TG:LO1Pwr " & registerNumber.ToString)

        ValidateQueryResponse("DEBug:GARNet:TG:LO1Pwr", registerNumber, "Set TG LO1 Power Register")

    End Sub
    Public Overridable Function TG_GetLO1PowerRegister() As Integer

        Dim response As String = String.Empty

        Query("DEBug:GARNet:TG:LO1Pwr?", response)

        ' Convert.ToInt32 throws FormatException if the trimmed reply is not an integer, for
        ' example an empty reply.
        Return Convert.ToInt32(response.Trim)

    End Function

    Public Overridable Sub TG_SetCalValidState(ByVal calState As TGCalState)

        ' Joining the enum with & sends its numeric value, so the read-back is compared against
        ' that same enum value.
        Write("DEBug:TG:CALibration:VALid " & calState)

        ValidateQueryResponse("DEBug:TG:CALibration:VALid", calState, "Set TG Cal Valid State")

    End Sub
    Public Overridable Sub TG_SetALCLoopMode(ByVal alcLoopMode As TGALCLoopMode)

        Write("DEBug:TG:ALC:LOOP " & alcLoopMode)

        ValidateQueryResponse("DEBug:TG:ALC:LOOP", alcLoopMode, "Set TG ALC Loop Mode")

    End Sub
    Public Overridable Sub TG_SetAmpPath(ByVal ampPath As TGAmpPath)

        Write("DEBug:TG:AMPlifier:PATH " & ampPath)

        ValidateQueryResponse("DEBug:TG:AMPlifier:PATH", ampPath, "Set TG Amp Path")

    End Sub
    Public Overridable Sub TG_SetAmpRange(ByVal ampRange As Integer)

        Write("DEBug:TG:AMPlifier:RANge " & ampRange)

        ValidateQueryResponse("DEBug:TG:AMPlifier:RANge", ampRange, "Set TG Amp Range")

    End Sub
    Public Overridable Sub TG_SetRFAttenuation(ByVal attenuationValue As TGRFAttenuation)

        Write("DEBug:TG:RF:ATTENuation " & attenuationValue)

        ValidateQueryResponse("DEBug:TG:RF:ATTENuation", attenuationValue, "Set TG RF Attenuation")

    End Sub
    Public Overridable Sub TG_SetALCAttenuation(ByVal attenuationValue As Double)

        ' The & operator formats the Double with the current culture, unlike the invariant
        ' formatting used in TG_SetNCOFrequency.
        Write("DEBug:TG:ALC:ATTENuation " & attenuationValue)

        ValidateQueryResponse("DEBug:TG:ALC:ATTENuation", attenuationValue, "Set TG ALC Attenuation")

    End Sub
    Public Overridable Sub TG_SetAutoMode(ByVal state As State)

        ' These state-style setters send a fixed digit chosen from the State argument and then
        ' wait LONG_EMPIRICAL_DELAY instead of reading the setting back.
        If (state = State.ON) Then
            Write("DEBug:TG:MODE 0")
        Else
            Write("DEBug:TG:MODE 1")
        End If

        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub
    'MS2711D/MS2713E/MS2712E
    Public Overridable Sub TG_SetVNASwitchMode(ByVal vnaSwitchMode As TGVNASwitchMode)
        ' The switch mode is sent as the enum's numeric value and then checked through
        ' ValidateQueryResponse, like the other TG setters.
        Write("DEBug:TG:VNA:Switch " & vnaSwitchMode)
        ValidateQueryResponse("DEBug:TG:VNA:Switch", vnaSwitchMode, "Set TG VNA Switch Mode")
    End Sub
    Public Overridable Sub TG_SetCalInProcessFlag(ByVal state As State)

        If (state = State.ON) Then
            Write("DEBug:TG:CALibration:PROcess 1")
        Else
            Write("DEBug:TG:CALibration:PROcess 0")
        End If

        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub
    Public Overridable Sub TG_SetALCTemperatureRange(ByVal tempRange As TGTemperatureRange)

        Write("DEBug:TG:ALC:TEMPerature " & tempRange)

        ValidateQueryResponse("DEBug:TG:ALC:TEMPerature", tempRange, "Set TG ALC Temperature Range")

    End Sub
    Public Overridable Sub TG_SetTemperatureCompensationState(ByVal state As State)

        If (state = State.ON) Then
            Write("DEBug:TG:TEMPerature:COMpensation 1")
        Else
            Write("DEBug:TG:TEMPerature:COMpensation 0")
        End If

        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub
    Public Overridable Sub TG_SetNoisePattern(ByVal noisePattern As TGNoisePattern)

        Write("DEBug:TG:NOISE:PATtern " & noisePattern)

        ValidateQueryResponse("DEBug:TG:NOISE:PATtern", noisePattern, "Set TG Noise Pattern")

    End Sub
    Public Overridable Sub TG_SetModulationPattern(ByVal modPattern As TGModPattern)

        Write("DEBug:TG:MOD:PATtern " & modPattern)

        ValidateQueryResponse("DEBug:TG:MOD:PATtern", modPattern, "Set TG Mod Pattern")

    End Sub
    Public Overridable Sub TG_SetRFSwitch(ByVal rfSwitch As TGRFSwitch)

        Write("DEBug:TG:RF:SWitch " & rfSwitch)

        ValidateQueryResponse("DEBug:TG:RF:SWitch", rfSwitch, "Set TG RF Switch")

    End Sub
    Public Overridable Sub TG_SetNCOFrequency(ByVal freqInHz As Double)

        ' The frequency is formatted with the invariant culture, so a period is always sent
        ' as the decimal separator.
        Write("DEBug:TG:NCO:FREQuency " & freqInHz.ToString(System.Globalization.CultureInfo.InvariantCulture))

        ' The Double is passed unformatted for validation, while the written text uses the
        ' invariant culture.
        ValidateQueryResponse("DEBug:TG:NCO:FREQuency", freqInHz, "Set TG NCO Frequency")

    End Sub
    Public Overridable Sub TG_SetDDSState(ByVal state As State)

        If (state = State.ON) Then
            Write("DEBug:TG:DDS:STate 1")
        Else
            Write("DEBug:TG:DDS:STate 0")
        End If

        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SetDebugFlag(ByVal debugFlag As Integer)

        ' The flag is sent as a plain integer with no range check before validation.
        Write("DEBug:TG:Flag " & debugFlag)

        ValidateQueryResponse("DEBug:TG:Flag", debugFlag, "Set TG Debug Flag")

    End Sub

    Public Overridable Sub TG_LoopBackSelfTest(ByRef response As String, ByRef overallFailFlag As Boolean)

        'sends the comamnd Switch the TG to loop back mode to run its own self test.
        Write("INITiate:TG:LOOPback:SELFtest")
        ' Blocks the calling thread for a fixed 20 seconds (20000 ms) so the self test can finish
        ' before its result is queried.
        Thread.Sleep(20000)

        response = ""
        ' The raw reply is handed back to the caller through the ByRef response parameter, so the
        ' caller can read the fields that follow the overall result.
        Query("INITiate:TG:LOOPback:SELFtest?", response)

        'FORMAT OF SELF TEST DATA
        'Overall Results, LoOpback Test, Communication Bus, All Power STates, Clock Reference State
        'FORMAT OF SELF TEST DATA (Does NOT include REFERENCE)
        'Overall Results, LoOpback Test, Communication Bus, All Power STates
        Dim results() As String = Split(response, ",")
        ' Val reads the leading number of the first field, so "1" gives 1 and clears the fail
        ' flag; "0", any other number or an empty reply (Val("") = 0) sets the flag.
        If (Val(results(0)) = 1) Then
            'results were good
            overallFailFlag = False
        Else
            'failures were found
            overallFailFlag = True
        End If

    End Sub

    Public Overridable Function IsTrackingGeneratorOptionEnabled() As Boolean

        Dim options() As String

        Dim options_versions As String
        Dim options_value As String

        'SPECIAL CASE TO MEET OPTION DESCRIPTIONS BELOW
        options_versions = GetOptions()

        ' A reply of nothing, "NONE" in any letter case or "0" is read as no options fitted, so no
        ' split is attempted.
        If (options_versions = String.Empty OrElse options_versions.ToUpper = "NONE" OrElse options_versions = "0") Then
            'option is not enabled
            Return False
        Else
            ' The delimiter is chosen by first match in the order "/", then ",", then space; for
            ' example "03/4/05" splits into "03", "4" and "05".
            options_value = ""

            'parse the response into an array
            If (InStr(options_versions, "/") > 0) Then
                'for 27XX/PC-Based have options as "03/4/05" 
                options_value = "/"
            ElseIf (InStr(options_versions, ",") > 0) Then
                'for 28XX have optioins as "Cal, 4, 5"
                options_value = ","
            Else
                'GPIBGeneric Rev 5 (all but the 27xx) can only have a single option
                options_value = " "
            End If

            ' Split does not trim entries, and Array.IndexOf matches whole entries exactly, so
            ' each accepted spelling, with and without a leading zero, is listed separately.
            options = Split(options_versions, options_value)

            'per the specifications, different instruments will have different options.
            'these are the new values based on the latest specification
            Select Case ModelNumber

                ' For this model group, option 20 or 020 in the list means the tracking generator
                ' is present.
                Case "MS2721B", "MS2711E"
                    'MS2721B (except for 09XA or 10XA), MS2711E 
                    'Sweep Generator
                    'Options 
                    '20 - Tracking generator

                    If (Array.IndexOf(options, "20") > -1) _
                        Or (Array.IndexOf(options, "020") > -1) Then
                        Return True
                    End If

                ' For this model, any of 809, 813 or 820, each also accepted with a leading zero,
                ' counts as the option.
                Case "MS2720T"
                    'NOTE: PART OF OPTION BY DEFAULT OR ON CHASSIS
                    '(7XXA), 90X or 91X x=A, B, C
                    'Spectral Analyzer
                    'Options
                    '0X9 - 3 kHz to 20 GHz...NOTE: NOT NEEDED ANYMORE
                    '0X9 - 70 kHz to 40 GHz
                    '81X if x=3. 70 kHz to 9 kHz
                    '82X if x=3. Low noise preamp 20 to 40 GHz
                    If (Array.IndexOf(options, "809") > -1) _
                    Or (Array.IndexOf(options, "0809") > -1) _
                    Or (Array.IndexOf(options, "813") > -1) _
                    Or (Array.IndexOf(options, "0813") > -1) _
                    Or (Array.IndexOf(options, "820") > -1) _
                    Or (Array.IndexOf(options, "0820") > -1) Then
                        Return True
                    End If

            End Select

            ' Reached when the model is not one of the listed cases or no matching option string
            ' was found.
            Return False

        End If

    End Function
#End Region

#Region " MA TDD LTE Commands "

    Public Overridable Sub LTE_SetMeasurementConfig(ByVal measurementMode As LTE_MeasurementMode)

        Dim strConfCmd As String = String.Empty

        ' Each measurement mode maps to exactly one configuration command; the command is built
        ' before anything is sent.
        Select Case measurementMode

            Case LTE_MeasurementMode.SUMMARY

                strConfCmd = ":CONF SUMM"

            Case LTE_MeasurementMode.PASS_FAIL

                strConfCmd = ":CONF PF"

            Case LTE_MeasurementMode.MOD_SUMMARY

                strConfCmd = ":CONF:DEM SUMM"

            Case LTE_MeasurementMode.MOD_CONSTELLATION

                strConfCmd = ":CONF:DEM CONStln"

            Case LTE_MeasurementMode.RF_SUMMARY

                strConfCmd = ":CONF:RF SUMM"

            Case LTE_MeasurementMode.RF_CHANNELSPECTRUM

                strConfCmd = ":CONF:RF SPEC"

            Case LTE_MeasurementMode.RF_ACLR

                strConfCmd = ":CONF:RF ACLR"

            Case LTE_MeasurementMode.RF_EMMISSIONMASK

                strConfCmd = ":CONF:RF EMIS"

            Case LTE_MeasurementMode.RF_POWERVSTIME

                strConfCmd = ":CONF:RF PVTime"

            Case Else
                ' An unmapped enum value throws before any write, so the instrument configuration
                ' is left unchanged.
                Throw New InstrumentException("Invalid LTE Measurement Mode", New ArgumentException("Invalid LTE Measurement Mode", "measurementMode"))

        End Select

        Write(strConfCmd)
        ' A fixed 2 second pause follows every configuration change, before any fetch.
        Thread.Sleep(2000)

    End Sub

    Public Overridable Sub LTE_SetBandwidth(ByVal lteBW As LTE_Bandwidth)

        ' The bandwidth enum is joined with &, so its numeric value is sent, and a 1 second pause
        ' follows.
        Write(":SENSe:BWIDth:RESolution " & lteBW)

        Thread.Sleep(1000)

    End Sub
    Public Overridable Function LTE_GetConstellation() As LTE_Constellation

        Const strFetchCmd As String = ":FETCh:DEMod:CONStln?"
        Dim lteConstellation As LTE_Constellation
        Dim response As String
        Dim reads() As String

        response = String.Empty

        ' Polls up to seven times (0 To 6), stopping at the first reply without "--", which the
        ' loop treats as a not-ready marker.
        For repeatCount As Integer = 0 To 6
            response = String.Empty
            Query(strFetchCmd, response)
            If (response.Contains("--") = False) Then
                Exit For
            End If
            ' The pause also runs after the seventh failed attempt; in that case the last reply,
            ' still containing "--", is parsed anyway.
            Thread.Sleep(EMPIRICAL_DELAY)
        Next

        'syntax evm_rms , evm_peak , rs_pwr, ss_pwr, carrier_freq, carrier_freq error, carrier_freq_error_ppm, cellID

        reads = Split(response, ",")

        ' Fields are read strictly by position; a reply with fewer than eight fields fails at
        ' indexing and is rethrown with the raw reply in the message.
        Try
            lteConstellation.EVM_RMS = ConvertStringToDecimal(reads(0))
            lteConstellation.EVM_Peak = ConvertStringToDecimal(reads(1))
            lteConstellation.RefSignalPower = ConvertStringToDecimal(reads(2))
            lteConstellation.SyncSignalPower = ConvertStringToDecimal(reads(3))
            lteConstellation.CarrierFreq = ConvertStringToDecimal(reads(4))
            lteConstellation.CarrierFreqError = ConvertStringToDecimal(reads(5))
            ' The PPM field is divided by 1000 before storing; for example, a reported 2500
            ' becomes 2.5.
            lteConstellation.CarrierFreqErrorPPM = ConvertStringToDecimal(reads(6)) / 1000
            lteConstellation.CellID = ConvertStringToDecimal(reads(7))
        Catch ex As System.Exception
            ' The whole reply text is included so a malformed instrument response can be inspected
            ' from the exception.
            Throw New InstrumentException("Invalid Constellation response string: " & response, strFetchCmd, ex)
        End Try

        Return lteConstellation

    End Function
    Public Overridable Function LTE_GetChannelPower() As Decimal

        Const strFetchCmd As String = ":FETCh:RF:SPECtrum?"
        Dim chanPower As Decimal
        Dim response As String

        response = String.Empty
        Query(strFetchCmd, response)

        Try
            ' Channel power is field 0 of the spectrum fetch; LTE_GetOccupiedBandwidth reads field
            ' 1 of the same command, and each method runs its own query.
            chanPower = ConvertStringToDecimal(Split(response, ",")(0))
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid Channel Power response", strFetchCmd, ex)
        End Try

        Return chanPower

    End Function

    Public Overridable Function LTE_GetOccupiedBandwidth() As Decimal

        Const strFetchCmd As String = ":FETCh:RF:SPECtrum?"
        Dim obw As Decimal
        Dim response As String

        response = String.Empty
        Query(strFetchCmd, response)

        Try
            ' Needs at least two fields; a single-field reply raises IndexOutOfRangeException,
            ' which is wrapped below.
            obw = ConvertStringToDecimal(Split(response, ",")(1))
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid Occupied Bandwidth response", strFetchCmd, ex)
        End Try

        Return obw


    End Function
    Public Overridable Function LTE_GetPowerVsTime() As Decimal

        Const strFetchCmd As String = ":FETCh:RF:PVTime?"
        Dim response As String
        Dim data() As String
        Dim powerVsTime As Decimal

        ' Decimal.MinValue is returned as the result when field 4 is "--", so callers must check
        ' for it rather than treat it as a measurement.
        powerVsTime = Decimal.MinValue

        response = String.Empty
        Query(strFetchCmd, response)
        data = Split(response, ",")

        Try


            ' Only field 4 of the power-versus-time reply is used; the other fields are ignored.
            If (data(4) <> "--") Then
                powerVsTime = ConvertStringToDecimal(data(4))

            End If


        Catch ex As System.Exception
            ' Rethrown with the raw reply, including a reply too short to contain field 4.
            Throw New InstrumentException("Invalid response string: " & response, strFetchCmd, ex)

        End Try

        Return powerVsTime


    End Function
    Public Overridable Function LTE_GetSummary() As String

        ' The summary reply is returned untrimmed and unparsed, so callers must split it
        ' themselves.
        Const strFetchCmd As String = "FETCh:SUMMary?"
        Dim response As String = String.Empty

        Query(strFetchCmd, response)

        Return response

    End Function
    Public Overridable Sub LTE_SetTriggerType(ByVal isExternal As Boolean)

        Dim command As String

        command = ":SENSe:TRIGger "

        ' External triggering sends EXT; otherwise NOTRig is sent, followed by a 1 second pause
        ' either way.
        If (isExternal) Then
            command = command & "EXT"
        Else
            command = command & "NOTRig"

        End If

        Write(command)

        Thread.Sleep(1000)

    End Sub
#End Region

#Region " HSPD_EVDO commands "
    Public Overridable Sub EVDO_SetMeasurementConfig(ByVal measurementMode As EVDO_MeasurementMode)

        Dim configcmd As String = String.Empty

        ' Mirrors LTE_SetMeasurementConfig, but with the EV-DO mode set; DEMOD_CDP uses a command
        ' form with no argument.
        Select Case measurementMode
            Case EVDO_MeasurementMode.SUMMARY
                configcmd = ":CONF SUMM"
            Case EVDO_MeasurementMode.PASS_FAIL
                configcmd = ":CONF PF"

            Case EVDO_MeasurementMode.RF_SUMMARY
                configcmd = ":CONF:RF SUMM"
            Case EVDO_MeasurementMode.RF_CHANNELSPECTRUM
                configcmd = ":CONF:RF SPEC"
            Case EVDO_MeasurementMode.RF_ACPR
                configcmd = ":CONF:RF ACPR"
            Case EVDO_MeasurementMode.RF_SPURIOUSEMISSION
                configcmd = ":CONF:RF EMIS"
            Case EVDO_MeasurementMode.RF_POWERVSTIME
                configcmd = ":CONF:RF PVTime"

            Case EVDO_MeasurementMode.DEMOD_SUMMARY
                configcmd = ":CONF:DEMod SUMMary"
            Case EVDO_MeasurementMode.DEMOD_CDP
                configcmd = ":CONF:DEMod:CDPData"


            Case Else
                ' As with LTE, an unknown mode throws before anything is written.
                Throw New InstrumentException("Invalid EVDO Measurement Mode", New ArgumentException("Invalid EVDO Measurement Mode", "measurementMode"))

        End Select

        Write(configcmd)

        Thread.Sleep(2000)

    End Sub
    Public Overridable Sub SetWalshCode(ByVal code As WalshCode)

        ' The first six characters of the enum member's name are removed with Remove(0, 6), and
        ' only the rest is sent.
        Write(":SENSe:WCODe " & code.ToString.Remove(0, 6)) '(e.g at 32 code:1000000 is sent 32 )
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub
    Public Overridable Sub SetPNTriggerType(ByVal triggerType As PNTriggerType)

        Write(":SENSe:PN:TRIGger " & triggerType.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub SetPNSearchType(ByVal search As State)

        ' Remove(0, 1) drops the first character of the State member's name before sending.
        Write(":SENSe:PN:STYPe:AUTO " & search.ToString.Remove(0, 1)) 'ON OFF
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub SetMeasurementSpeed(ByVal speed As MeasSpeed)

        Write(":SENSe:SWEep:SPEed " & speed.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetRefFrequency(ByVal frequency As Double, ByVal frequencyUnits As FrequencyUnit)

        ' Frequency and unit name are sent separated by a space; the Double uses current-culture
        ' formatting through &.
        Write(":SENSe:FREQuency:EXTernal " & frequency & " " & frequencyUnits.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub EVDO_SetSlotType(ByVal slotType As EVDO_SlotType)

        Write(":SENSe:RF:PVTime:SLTYpe " & slotType.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function CDMA_GetCDP() As CDMA_CodeDomainPower

        Const strFetchCmd As String = ":FETCh:DEMod:CDPower?"
        Dim cdp As CDMA_CodeDomainPower
        Dim response As String
        Dim data() As String

        response = String.Empty
        Query(strFetchCmd, response)
        ' Twelve positional fields (0 to 11) are expected; any missing index throws and is wrapped
        ' as InstrumentException.
        data = Split(response, ",")

        Try

            ' Each "--" field is skipped, so that member keeps the default value of the result
            ' variable instead of failing conversion.
            If (data(0) <> "--") Then
                cdp.PilotPower = ConvertStringToDecimal(data(0))
            End If

            If (data(1) <> "--") Then
                cdp.ChannelPower = ConvertStringToDecimal(data(1))
            End If

            If (data(2) <> "--") Then
                cdp.NoiseFloor = ConvertStringToDecimal(data(2))

            End If

            If (data(3) <> "--") Then
                cdp.Rho = ConvertStringToDecimal(data(3))

            End If

            If (data(4) <> "--") Then
                cdp.CarrierFeedThru = ConvertStringToDecimal(data(4))

            End If

            If (data(5) <> "--") Then
                ' Tau is divided by 1,000,000; for example, a reported 3.5 is stored as 0.0000035.
                cdp.Tau = ConvertStringToDecimal(data(5)) / 1000000

            End If

            If (data(6) <> "--") Then
                cdp.PhaseErrorRMS = ConvertStringToDecimal(data(6))

            End If

            If (data(7) <> "--") Then
                cdp.FreqError = ConvertStringToDecimal(data(7))

            End If

            If (data(8) <> "--") Then
                cdp.FreqErrorPPM = ConvertStringToDecimal(data(8))

            End If

            If (data(9) <> "--") Then
                cdp.Page = ConvertStringToDecimal(data(9))

            End If

            If (data(10) <> "--") Then
                cdp.Sync = ConvertStringToDecimal(data(10))

            End If

            If (data(11) <> "--") Then
                cdp.Q = ConvertStringToDecimal(data(11))

            End If

        Catch ex As System.Exception
            ' The raw reply is not included here, only the fetch command and the inner exception.
            Throw New InstrumentException("Invalid Demod CD Power response", strFetchCmd, ex)
        End Try

        Return cdp

    End Function
    Public Overridable Function EVDO_GetDemodSummary() As EVDO_DemodSummary
        Const strFetchCmd As String = ":FETCh:DEMod:SUMMary?"
        Dim demodSummary As EVDO_DemodSummary
        Dim response As String
        Dim data() As String

        response = String.Empty
        Query(strFetchCmd, response)
        data = Split(response, ",")

        Try
            If (data(0) <> "--") Then
                demodSummary.PilotPower = ConvertStringToDecimal(data(0))
            End If

            If (data(1) <> "--") Then
                demodSummary.ChannelPower = ConvertStringToDecimal(data(1))

            End If

            If (data(2) <> "--") Then
                demodSummary.RhoPilot = ConvertStringToDecimal(data(2))

            End If

            If (data(3) <> "--") Then
                demodSummary.RhoMAC = ConvertStringToDecimal(data(3))

            End If

            If (data(4) <> "--") Then
                demodSummary.RhoData = ConvertStringToDecimal(data(4))

            End If

            If (data(5) <> "--") Then
                demodSummary.RhoOverall1 = ConvertStringToDecimal(data(5))
            End If

            If (data(6) <> "--") Then
                demodSummary.RhoOverall2 = ConvertStringToDecimal(data(6))

            End If

            ' The modulation text is trimmed and matched exactly; any unlisted text, including
            ' "--", maps to UNKNOWN.
            Select Case Trim(data(7))
                Case "QPSK"
                    demodSummary.DataModulation = DataModulationType.QPSK
                Case "8-PSK"
                    demodSummary.DataModulation = DataModulationType.PSK_8
                Case "16-QAM"
                    demodSummary.DataModulation = DataModulationType.QAM_16
                Case "IDLE"
                    demodSummary.DataModulation = DataModulationType.IDLE
                Case Else
                    demodSummary.DataModulation = DataModulationType.UNKNOWN
            End Select

            ' Fields 8 to 11 have no "--" guard, so a "--" here is passed straight to
            ' ConvertStringToDecimal, and any exception it raises is rethrown as
            ' InstrumentException.
            demodSummary.NoiseFloor = ConvertStringToDecimal(data(8))

            demodSummary.RMSPhaseError = ConvertStringToDecimal(data(9))

            demodSummary.FreqError = ConvertStringToDecimal(data(10))

            ' Tau uses the same 1,000,000 divisor as in CDMA_GetCDP.
            demodSummary.Tau = ConvertStringToDecimal(data(11)) / 1000000

        Catch ex As System.Exception
            Throw New InstrumentException("Invalid Demod Summary response", strFetchCmd, ex)
        End Try

        Return demodSummary


    End Function
    Public Overridable Function EVDO_CDPData() As EVDO_CodeDomainPowerData

        Const strFetchCmd As String = ":FETCh:DEMod:CDPData?"
        Dim cdp As EVDO_CodeDomainPowerData
        Dim response As String
        Dim data() As String

        response = String.Empty
        Query(strFetchCmd, response)
        data = Split(response, ",")

        Try
            If (data(0) <> "--") Then
                cdp.DataPower = ConvertStringToDecimal(data(0))
            End If

            'DataModulation
            Dim dataModString As String = String.Empty
            ' A "--" modulation field leaves the string empty, which falls through to UNKNOWN
            ' below.
            If (data(1) <> "--") Then
                dataModString = data(1).Trim
            End If

            Select Case dataModString
                Case "QPSK"
                    cdp.DataModulation = DataModulationType.QPSK
                Case "8-PSK"
                    cdp.DataModulation = DataModulationType.PSK_8
                Case "16-QAM"
                    cdp.DataModulation = DataModulationType.QAM_16
                Case "IDLE"
                    cdp.DataModulation = DataModulationType.IDLE
                Case Else
                    ' Any modulation text other than the four listed names, compared
                    ' case-sensitively, is reported as UNKNOWN.
                    cdp.DataModulation = DataModulationType.UNKNOWN
            End Select

            If (data(2) <> "--") Then
                cdp.RhoPilot = ConvertStringToDecimal(data(2))

            End If

            If (data(3) <> "--") Then
                cdp.RhoOverall1 = ConvertStringToDecimal(data(3))

            End If

            If (data(4) <> "--") Then
                cdp.MaxDataCDP = ConvertStringToDecimal(data(4))

            End If

            If (data(5) <> "--") Then
                cdp.MinDataCDP = ConvertStringToDecimal(data(5))

            End If

        Catch ex As System.Exception
            Throw New InstrumentException("Invalid EVDO Code Domain Power Data response", strFetchCmd, ex)
        End Try

        Return cdp

    End Function
#End Region


End Class
