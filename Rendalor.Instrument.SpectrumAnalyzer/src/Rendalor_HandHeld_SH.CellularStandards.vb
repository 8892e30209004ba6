' Adds measurement control for several cellular standards (EVDO, TD-SCDMA, GSM, W-CDMA, WiMAX) to
' the handheld analyzer class through the inherited Write and Query calls. Setters send one
' command and then block the calling thread for a fixed time before returning. Fetch functions
' send one query, split the comma-separated reply, and read each field at a fixed position. Any
' index or conversion failure while parsing is rethrown as an InstrumentException that carries the
' command text. The *_SetMeasurementConfig methods select which measurement the instrument runs,
' and the fetch functions read fields back from the instrument. System.Windows.Forms is imported
' for the Application.DoEvents call in WCDMA_AdjustRange.
Imports System.Windows.Forms

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "EVDO Functions"

    ''' <summary>
    ''' Returns spurious emission data from Cellular measurements of EVDO BTS signals.
    ''' </summary>
    ''' <returns>EVDO_SpuriousEmission Structure</returns>
    Public Overridable Function EVDO_GetSpuriousEmission() As EVDO_SpuriousEmission

        Dim cmd As String = ":FETCh:RF:EMISsion?"
        Dim respArray As String()
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' The reply is read as 8 records of 4 fields each, so it needs at least 32 comma-separated
        ' fields. A shorter reply raises an index error inside the Try block, which is then
        ' rewrapped.
        respArray = Split(respStr, ",")

        Dim returnData As EVDO_SpuriousEmission

        Try
            ' OverallPass starts True and is cleared by the first record whose status is not PASS,
            ' so it is True only if all 8 records pass.
            returnData.OverallPass = True

            returnData.Status = New List(Of Boolean)
            returnData.Level = New List(Of Decimal)
            returnData.Frequency = New List(Of Decimal)

            Dim i As Integer = 0
            ' Record j starts at field i = 4*j. Field i is the level, i+1 the frequency, i+2 is
            ' skipped, and i+3 the status. For example, j = 2 reads fields 8, 9 and 11.
            For j As Integer = 0 To 7
                returnData.Level.Add(ConvertStringToDecimal(respArray(i)))
                returnData.Frequency.Add(ConvertStringToDecimal(respArray(i + 1)))
                ' Split leaves surrounding spaces, so the status text is trimmed first. Only the
                ' exact text PASS counts as passing; any other text, including an empty field,
                ' counts as a failure.
                returnData.Status.Add(Trim(respArray(i + 3)) = "PASS")

                If Not (returnData.Status(j)) Then
                    returnData.OverallPass = False
                End If
                i += 4
            Next j

        Catch ex As Exception
            Throw New InstrumentException("Invalid EVDO Spurious Emission response", cmd, ex)
        End Try

        Return returnData

    End Function

#End Region

#Region "TD-SCDMA Functions"

    Public Overridable Sub TDSCDMA_SetMeasurementConfig(ByVal measurementMode As TDSCDMA_MeasurementMode)
        Dim cmd As String = String.Empty

        ' Each mode maps to one command string. An unlisted enum value throws before anything is
        ' sent to the instrument.
        Select Case measurementMode
            Case TDSCDMA_MeasurementMode.SUMMARY
                cmd = ":CONF SUMM"
            Case TDSCDMA_MeasurementMode.PASS_FAIL
                cmd = ":CONF PF"
            Case TDSCDMA_MeasurementMode.RF_SUMMARY
                cmd = ":CONF:RF SUMM"
            Case TDSCDMA_MeasurementMode.RF_CHANNELSPECTRUM
                cmd = ":CONF:RF SPEC"
            Case TDSCDMA_MeasurementMode.RF_POWERVSTIME
                cmd = ":CONF:RF PVTSlot"
            Case TDSCDMA_MeasurementMode.DEMOD_CDPDATA
                cmd = ":CONF:DEMod CDPData"
            Case Else
                Throw New InstrumentException("Invalid TD-SCDMA Measurement Mode", New System.ArgumentException("Invalid TD-SCDMA Measurement Mode", "measurementMode"))
        End Select

        Write(cmd)
        ' The caller is blocked for 2 s after the mode command. Shortening this brings the next
        ' command to the instrument sooner after the mode change.
        Threading.Thread.Sleep(2000)

    End Sub

    Public Overridable Function TDSCDMA_GetCDPData() As TDSCDMA_CodeDomainPower

        Dim cmd As String = ":FETCh:DEMod:CDPData?"
        Dim respArray As String()
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' Only fields 2, 3, 5 and 13 are used, so the reply must have at least 14 fields. A field
        ' of "--" leaves the matching member at its default value instead of failing the
        ' conversion.
        respArray = Split(respStr, ",")

        Dim cdp As TDSCDMA_CodeDomainPower
        Try
            If respArray(2) <> "--" Then cdp.ChannelPower = ConvertStringToDecimal(respArray(2))
            If respArray(3) <> "--" Then cdp.FreqError = ConvertStringToDecimal(respArray(3))
            If respArray(5) <> "--" Then cdp.EVM_RMS = ConvertStringToDecimal(respArray(5))
            ' Tau is divided by 1000; a reply of 250 gives 0.25.
            If respArray(13) <> "--" Then cdp.Tau = ConvertStringToDecimal((respArray(13))) / 1000
        Catch ex As Exception
            Throw New InstrumentException("Invalid Demod CD Power response", cmd, ex)
        End Try

        Return cdp

    End Function

#End Region

#Region "GSM Functions"

    ''' <summary>
    ''' Sets the measurement to be executed continuously in the measurement interval 
    ''' set by the Trigger Configuration Applet.
    ''' </summary>
    Public Overridable Sub GSM_SetMeasurementConfig(ByVal measurementMode As GSM_MeasurementMode)
        Dim cmd As String = String.Empty

        ' Unlike the other standards in this class, the GSM commands join CONF and the mode
        ' keyword with a colon rather than a space.
        Select Case measurementMode
            Case GSM_MeasurementMode.SUMMARY
                cmd = ":CONF:SUMM"
            Case GSM_MeasurementMode.PASS_FAIL
                cmd = ":CONF:PF"
            Case GSM_MeasurementMode.SPECTRUM
                cmd = ":CONF:SPECtrum:SINGle"
            Case GSM_MeasurementMode.DEMODULATOR
                cmd = ":CONF:DEM"
            Case Else
                Throw New InstrumentException("Invalid GSM Measurement Mode", New System.ArgumentException("Invalid GSM Measurement Mode", "measurementMode"))
        End Select

        Write(cmd)
        Threading.Thread.Sleep(2000)

    End Sub

    ''' <summary>
    ''' Returns a GSM measurement result along with status. (Single Channel Spectrum)
    ''' </summary>
    Public Overridable Function GSM_GetSingleChannelSpectrum() As GSM_SingleChannelSpectrum

        Dim cmd As String = "FETCh:SPECtrum:SINGle?"
        Dim respArray As String()
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' Fields 0 to 8 are read by position, so nine fields are needed. "--" in a field leaves
        ' that member unset.
        respArray = Split(respStr, ",")

        Dim singleChanSpec As GSM_SingleChannelSpectrum
        Try
            If respArray(0) <> "--" Then singleChanSpec.ChannelPower = ConvertStringToDecimal(respArray(0))
            If respArray(1) <> "--" Then singleChanSpec.BurstPower = ConvertStringToDecimal(respArray(1))
            If respArray(2) <> "--" Then singleChanSpec.AvgBurstPower = ConvertStringToDecimal(respArray(2))
            ' Span, occupied bandwidth and frequency error are multiplied by 1,000,000; a reply
            ' field of 0.2 gives 200000.
            If respArray(3) <> "--" Then singleChanSpec.Span = ConvertStringToDecimal(respArray(3)) * 1000000
            If respArray(4) <> "--" Then singleChanSpec.OccBandwidth = ConvertStringToDecimal(respArray(4)) * 1000000
            If respArray(5) <> "--" Then singleChanSpec.FreqError = ConvertStringToDecimal(respArray(5)) * 1000000
            ' The PPM value is divided by 1000; a reply of 15 gives 0.015.
            If respArray(6) <> "--" Then singleChanSpec.FreqErrorPPM = ConvertStringToDecimal(respArray(6)) / 1000

            Dim modulation As String = String.Empty
            ' The modulation text is trimmed before matching. A "--" field leaves it empty, and
            ' empty or unrecognised text maps to UNKNOWN rather than raising an error.
            If respArray(7) <> "--" Then modulation = respArray(7).Trim()
            Select Case modulation
                Case "8-PSK"
                    singleChanSpec.Modulation = GSM_ModulationType.PSK_8
                Case "GMSK"
                    singleChanSpec.Modulation = GSM_ModulationType.GMSK
                Case Else
                    singleChanSpec.Modulation = GSM_ModulationType.UNKNOWN
            End Select

            ' BSIC goes through the same decimal conversion as the measured values.
            If respArray(8) <> "--" Then singleChanSpec.BSIC = ConvertStringToDecimal(respArray(8))

        Catch ex As Exception
            Throw New InstrumentException("Invalid Single Channel Spectrum response", cmd, ex)
        End Try

        Return singleChanSpec

    End Function
    ''' <summary>
    ''' Returns a GSM measurement result along with status. (Demodulator Summary)
    ''' </summary>
    Public Overridable Function GSM_GetDemodSummary() As GSM_DemodSummary

        Dim cmd As String = "FETCh:DEMod?"
        Dim respArray As String()
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        respArray = Split(respStr, ",")

        Dim demodSummary As GSM_DemodSummary
        Try
            ' Both phase error values are divided by 1000; a reply of 1200 gives 1.2. The EVM,
            ' origin offset, C/I and magnitude error fields are stored unscaled.
            If respArray(0) <> "--" Then demodSummary.PhaseErrRMS = ConvertStringToDecimal(respArray(0)) / 1000
            If respArray(1) <> "--" Then demodSummary.PhaseErrPeak = ConvertStringToDecimal(respArray(1)) / 1000
            If respArray(2) <> "--" Then demodSummary.EVM_RMS = ConvertStringToDecimal(respArray(2))
            If respArray(3) <> "--" Then demodSummary.EVM_Peak = ConvertStringToDecimal(respArray(3))
            If respArray(4) <> "--" Then demodSummary.OriginOffset = ConvertStringToDecimal(respArray(4))
            If respArray(5) <> "--" Then demodSummary.C_Over_I = ConvertStringToDecimal(respArray(5))
            If respArray(6) <> "--" Then demodSummary.MagErr = ConvertStringToDecimal(respArray(6))

            Dim modulation As String = String.Empty
            If respArray(7) <> "--" Then modulation = respArray(7).Trim()
            ' This uses the same modulation mapping as GSM_GetSingleChannelSpectrum: a "--" field
            ' or unknown text becomes UNKNOWN.
            Select Case modulation
                Case "8-PSK"
                    demodSummary.Modulation = GSM_ModulationType.PSK_8
                Case "GMSK"
                    demodSummary.Modulation = GSM_ModulationType.GMSK
                Case Else
                    demodSummary.Modulation = GSM_ModulationType.UNKNOWN
            End Select

            ' Field 8 holds TSC here, where the single-channel spectrum reply holds BSIC at the
            ' same position.
            If respArray(8) <> "--" Then demodSummary.TSC = ConvertStringToDecimal(respArray(8))

        Catch ex As Exception
            Throw New InstrumentException("Invalid GSM Demod Summary response", cmd, ex)
        End Try

        Return demodSummary

    End Function

#End Region

#Region "W-CDMA Functions"

    Public Overridable Sub WCDMA_SetMeasurementConfig(ByVal measurementMode As WCDMA_MeasurementMode)

        Dim cmd As String = String.Empty

        ' W-CDMA has the largest mode table in this class. As with the others, an unlisted value
        ' throws before any write.
        Select Case measurementMode
            Case WCDMA_MeasurementMode.SUMMARY
                cmd = ":CONF SUMM"
            Case WCDMA_MeasurementMode.PASS_FAIL
                cmd = ":CONF PF"
            Case WCDMA_MeasurementMode.DEMOD_SUMMARY
                cmd = ":CONF:DEM SUMM"
            Case WCDMA_MeasurementMode.DEMOD_CDP
                cmd = ":CONF:DEM CDP"
            Case WCDMA_MeasurementMode.DEMOD_CODOGRAM
                cmd = ":CONF:DEM COD"
            Case WCDMA_MeasurementMode.DEMOD_HSDPA
                cmd = ":CONF:DEM HSDP"
            Case WCDMA_MeasurementMode.OTA
                cmd = ":CONF:OTA"
            Case WCDMA_MeasurementMode.RF_SUMMARY
                cmd = ":CONF:RF SUMM"
            Case WCDMA_MeasurementMode.RF_CHANNELSPECTRUM
                cmd = ":CONF:RF SPEC"
            Case WCDMA_MeasurementMode.RF_ACLR
                cmd = ":CONF:RF ACLR"
            Case WCDMA_MeasurementMode.RF_EMISSIONMASK
                cmd = ":CONF:RF EMIS"
            Case WCDMA_MeasurementMode.RF_BANDSPECTRUM
                cmd = ":CONF:RF BAND"
            Case Else
                Throw New InstrumentException("Invalid W-CDMA Measurement Mode", New System.ArgumentException("Invalid W-CDMA Measurement Mode", "measurementMode"))
        End Select

        Write(cmd)
        Threading.Thread.Sleep(2000)
    End Sub

    Public Overridable Sub WCDMA_SetAutoRange(ByVal state As State)
        ' The command argument is the State member name with its first character removed.
        Write(":SENSe:POWer:RANGe:AUTO " & state.ToString.Remove(0, 1))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub WCDMA_AdjustRange(Optional ByVal waitTimeInSec As Integer = 15)
        ' This starts an immediate ranging and then waits up to the given time. The loop runs from
        ' 0 to waitTimeInSec inclusive, so the default of 15 waits up to 16 s, a value of 0 still
        ' waits 1 s, and a negative value skips the wait.
        Write(":SENSe:POWer:RF:RANGe:IMMediate")
        For i As Integer = 0 To waitTimeInSec
            ' DoEvents pumps the Windows message queue each second so the UI keeps responding and
            ' CancelRequest can change during the wait. Cancelling only ends the wait early;
            ' nothing further is sent to the instrument.
            Application.DoEvents()
            If CancelRequest Then Exit For
            Threading.Thread.Sleep(1000)
        Next i
    End Sub

    Public Overridable Sub WCDMA_SetCenterFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = 0)
        ' Invariant culture keeps a period as the decimal separator whatever the PC's regional
        ' settings. The unit is sent as the FrequencyUnit member name, and the default argument 0
        ' selects whichever member has value 0.
        Write(":SENSe:FREQuency:CENTer " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & units.ToString)
        Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Sub WCDMA_SetRefLevel(ByVal refLevel As Single)
        ' The reference level is formatted with invariant culture and followed by the longer of
        ' the two shared delays.
        Write("DEBug:RLEVel " & refLevel.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub


    Public Overridable Sub WCDMA_SetAutoScrambling(ByVal state As State)
        Write("SENSe:DEMod:SCODe:AUTO " & state.ToString.Remove(0, 1))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub WCDMA_SetMaxSpreadingFactor(ByVal factor As WCDMA_MaxSpreadingFactor)
        ' The first three characters of the member name are removed, and only the rest of the name
        ' is sent as the spreading factor.
        Write("SENSe:DEMod:SFACtor " & factor.ToString.Remove(0, 3))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub WCDMA_SetThreshold(ByVal threshold As Single)
        Write("SENSe:DEMod:THRShold " & threshold)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub WCDMA_SetACLRMainChannelCount(ByVal channelCount As Integer)
        ' Both ACLR channel-count setters send their value with no following wait, unlike the
        ' other setters in this region.
        Write(":SENS:RF:ACLR:MAIN " & channelCount.ToString)

    End Sub

    Public Overridable Sub WCDMA_SetACLRAdjacentChannelCount(ByVal channelCount As Integer)
        Write(":SENS:RF:ACLR:ADJ " & channelCount.ToString)

    End Sub

    Public Overridable Sub WCDMA_SetVSAFilterOffset(ByVal frequencyInHz As Int64, ByVal powerLevel As Single)
        ' Frequency and power are sent as two comma-separated arguments in one command. The caller
        ' is then blocked for 15 s; WCDMA_GetVSAFilterOffset queries the same command path.
        Write("DEBug:VSAoffsetcal " & frequencyInHz & "," & powerLevel)
        Threading.Thread.Sleep(15000)
    End Sub

    Public Overridable Sub WCDMA_SetInputAttenuation(ByVal attenuationValue As Integer)
        Write("DEMod:INput:ATTENuation " & attenuationValue)
        ' After writing, the same command path and value are passed to ValidateQueryResponse along
        ' with a description for its error text.
        ValidateQueryResponse("DEMod:INput:ATTENuation", attenuationValue, "Set W-CDMA Input Attenuation")
    End Sub

    Public Overridable Sub WCDMA_SetScramblingCode(ByVal codeNumber As Integer)
        Write("DEMod:SCODe " & codeNumber)
        ValidateQueryResponse("DEMod:SCODe", codeNumber, "Set W-CDMA Scrambling Code")
    End Sub

    Public Overridable Function WCDMA_GetACLRReading() As WCDMA_ACLRData
        Dim retData As New WCDMA_ACLRData
        Dim cmd As String
        Dim splitResp As String()

        ' Call Query
        cmd = ":READ:ACLR?"
        ' In simulation mode no query is sent, and a new, unfilled WCDMA_ACLRData is returned.
        If SimulationMode Then
            Return retData
        End If

        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' Split result
        splitResp = Split(respStr, ",")

        ' The reply needs at least 13 fields; field 0 is not used. Unavailable fields are marked
        ' "N/A" here, where the other parsers use "--".
        Try
            'Parse response
            If splitResp(5) <> "N/A" Then retData.MainChannelPower1 = CSng(splitResp(5))
            ' Fields 5 to 8 are the main channel powers. They are parsed before the offset
            ' channels because each offset value below is stored relative to MainChannelPower1.
            If splitResp(6) <> "N/A" Then retData.MainChannelPower2 = CSng(splitResp(6))
            If splitResp(7) <> "N/A" Then retData.MainChannelPower3 = CSng(splitResp(7))
            If splitResp(8) <> "N/A" Then retData.MainChannelPower4 = CSng(splitResp(8))

            ' Fields 1 to 4 are the lower offsets and 9 to 12 the upper offsets. Each is stored
            ' minus MainChannelPower1; for example, field 4 = -40.5 with main power 10.0 gives
            ' -50.5. If field 5 was "N/A", the subtraction uses MainChannelPower1's default value.
            If splitResp(1) <> "N/A" Then retData.ChannelPower_N20MHz = CSng(splitResp(1)) - retData.MainChannelPower1
            If splitResp(2) <> "N/A" Then retData.ChannelPower_N15MHz = CSng(splitResp(2)) - retData.MainChannelPower1
            If splitResp(3) <> "N/A" Then retData.ChannelPower_N10MHz = CSng(splitResp(3)) - retData.MainChannelPower1
            If splitResp(4) <> "N/A" Then retData.ChannelPower_N5MHz = CSng(splitResp(4)) - retData.MainChannelPower1
            If splitResp(9) <> "N/A" Then retData.ChannelPower_5MHz = CSng(splitResp(9)) - retData.MainChannelPower1
            If splitResp(10) <> "N/A" Then retData.ChannelPower_10MHz = CSng(splitResp(10)) - retData.MainChannelPower1
            If splitResp(11) <> "N/A" Then retData.ChannelPower_15MHz = CSng(splitResp(11)) - retData.MainChannelPower1
            If splitResp(12) <> "N/A" Then retData.ChannelPower_20MHz = CSng(splitResp(12)) - retData.MainChannelPower1

        Catch ex As Exception
            Throw New InstrumentException("Failed to parse ACLR response", cmd, ex)
        End Try

        Return retData
    End Function

    ''' <summary>
    ''' Field 0 is the calibration status and field 1 the power. calStatus is written through ByRef
    ''' before the power is parsed, so it can already be changed when the power conversion throws.
    ''' </summary>
    Public Overridable Function WCDMA_GetVSAFilterOffset(Optional ByRef calStatus As Integer = 0, Optional ByRef statusDesc As String = "") As Decimal
        Dim cmd As String = "DEBug:VSAoffsetcal?"
        Dim splitResp As String()

        ' Call Query

        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' Split result
        splitResp = Split(respStr, ",")

        Dim power As Decimal
        Try
            'Parse response
            calStatus = CInt(splitResp(0))
            power = ConvertStringToDecimal(splitResp(1))

        Catch ex As Exception
            Throw New InstrumentException("Invalid VSA Filter Offset response: " & respStr, cmd, ex)
        End Try

        ' The status text is set only after both fields parse. Codes 0 to 9 get named texts and
        ' any other code gets INVALID CAL STATUS.
        Select Case calStatus
            Case 0
                statusDesc = "SUCCESS"
            Case 1
                statusDesc = "LOW_READING"
            Case 2
                statusDesc = "HIGH_READING"
            Case 3
                statusDesc = "CAL_TIMEOUT"
            Case 4
                statusDesc = "FREQUENCY_ERROR"
            Case 5
                statusDesc = "EEPROM_ERROR"
            Case 6
                statusDesc = "ADC_OTR_ERROR"
            Case 7
                statusDesc = "MODULE_FREQUENCY_ERROR"
            Case 8
                statusDesc = "OVERLOAD_ERROR"
            Case 9
                statusDesc = "DAC_CALC_ERROR"
            Case Else
                statusDesc = "INVALID CAL STATUS"
        End Select

        ' The power is returned whatever the status, so callers need calStatus or statusDesc to
        ' tell whether the calibration succeeded.
        Return power
    End Function

    Public Overridable Function WCDMA_GetChannelPower() As Decimal
        Dim cmd As String = "FETCh:CHPower?"
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        Dim chPower As Decimal
        Try
            ' The whole reply is converted as a single number, so a reply with more than one field
            ' fails the conversion and is rewrapped.
            chPower = ConvertStringToDecimal(respStr)
        Catch ex As Exception
            Throw New InstrumentException("Invalid Channel Power response", cmd, ex)
        End Try

        Return chPower
    End Function
    Public Overridable Function WCDMA_GetDemodulationData() As WCDMA_DemodData

        Dim cmd As String = ":FETCh:DEMod:CDPower?"
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        ' The first four fields are trimmed and converted in order as CPICH, PCCPCH, PICH and
        ' SCCPCH. Any further fields are ignored, and fewer than four raise the wrapped exception.
        Dim respArray As String() = Split(respStr, ",")

        Dim demodData As WCDMA_DemodData
        Try
            demodData.CPICH = CSng(respArray(0).Trim)
            demodData.PCCPCH = CSng(respArray(1).Trim)
            demodData.PICH = CSng(respArray(2).Trim)
            demodData.SCCPCH = CSng(respArray(3).Trim)

        Catch ex As Exception
            Throw New InstrumentException("Invalid Demodulation Channel Power response", cmd, ex)
        End Try

        Return demodData
    End Function
    Public Overridable Function WCDMA_GetFrequencyError() As Decimal
        Dim cmd As String = ":FETCh:DEMod:FERRor?"
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        Dim freqError As Decimal
        Try
            freqError = ConvertStringToDecimal(respStr)
        Catch ex As Exception
            Throw New InstrumentException("Invalid Frequency Error response", cmd, ex)
        End Try

        Return freqError
    End Function

    Public Overridable Function WCDMA_GetFrequencyErrorInPPM() As Decimal
        Dim cmd As String = ":FETCh:DEMod:FERRor:PPM?"
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        Dim freqErrorInPPM As Decimal
        Try
            ' The PPM value is returned as the instrument reports it, with no scaling, unlike
            ' FreqErrorPPM in GSM_GetSingleChannelSpectrum.
            freqErrorInPPM = ConvertStringToDecimal(respStr)
        Catch ex As Exception
            Throw New InstrumentException("Invalid Frequency Error response", cmd, ex)
        End Try

        Return freqErrorInPPM
    End Function

    Public Overridable Function WCDMA_GetEVM() As Decimal
        Dim cmd As String = ":FETCh:DEMod:EVM?"
        Dim respStr As String = String.Empty
        Query(cmd, respStr)

        Dim evm As Decimal
        Try
            evm = ConvertStringToDecimal(respStr)
        Catch ex As Exception
            Throw New InstrumentException("Invalid EVM response", cmd, ex)
        End Try

        Return evm
    End Function

#End Region

#Region "WiMAX/mWiMAX Functions"

    Public Overridable Sub WiMAX_PerformCalibration(ByVal calType As WiMAX_CalibrationType)

        ' The calibration type is sent as its enum member name. NOINput blocks for 5 s and every
        ' other type for 40 s.
        Write("CALibration:FLATness:INITiate " & calType.ToString)
        If calType = WiMAX_CalibrationType.NOINput Then
            Threading.Thread.Sleep(5000)
        Else
            Threading.Thread.Sleep(40000)
        End If

    End Sub

    Public Overridable Sub WiMAX_SetMeasurementConfig(ByVal measurementMode As WiMAX_MeasurementMode)
        Dim cmd As String = String.Empty

        Select Case measurementMode
            Case WiMAX_MeasurementMode.SUMMARY
                cmd = ":CONF SUMM"
            Case WiMAX_MeasurementMode.PASS_FAIL
                cmd = ":CONF PF"
            Case WiMAX_MeasurementMode.DEMOD_CONSTELLATION
                cmd = ":CONF:DEM CONS"
            Case WiMAX_MeasurementMode.DEMOD_EVM_VS_SUB
                cmd = ":CONF:DEM EVSCarrier"
            Case WiMAX_MeasurementMode.DEMOD_EVM_VS_SYMBOL
                cmd = ":CONF:DEM EVSYmbol"
            Case WiMAX_MeasurementMode.DEMOD_SPECTRAL_FLATNESS
                cmd = ":CONF:DEM SFLatness"
            Case WiMAX_MeasurementMode.DEMOD_SUMMARY
                cmd = ":CONF:DEM SUMMary"
            Case WiMAX_MeasurementMode.RF_SUMMARY
                cmd = ":CONF:RF SUMMary"
            Case WiMAX_MeasurementMode.RF_ACPR
                cmd = ":CONF:RF ACPR"
            Case WiMAX_MeasurementMode.RF_POWER_VS_TIME
                cmd = ":CONF:RF PVTime"
            Case WiMAX_MeasurementMode.RF_SPECTRUM
                cmd = ":CONF:RF SPECtrum"
            Case Else
                Throw New InstrumentException("Invalid WiMAX Measurement Mode", New System.ArgumentException("Invalid WiMAX Measurement Mode", "measurementMode"))
        End Select

        Write(cmd)
        ' WiMAX mode changes block for 8 s, longer than the 2 s used by the other standards.
        Threading.Thread.Sleep(8000)

    End Sub

    Public Overridable Sub WiMAX_SetCalValidFlag(ByVal flag As State)
        Const cmd As String = "DEBug:CAL"
        Dim calFlag As Short

        ' State.ON sends 1, and any other State value sends 0.
        If flag = State.ON Then
            calFlag = 1
        Else
            calFlag = 0
        End If

        Write(cmd & " " & calFlag)
        Threading.Thread.Sleep(3000)
    End Sub

    Public Overridable Sub WiMAX_SetCPRatio(ByVal ratio As WiMAX_CPRatio)
        ' Joining an enum to a string with & uses the enum's numeric value, so the ratio is sent
        ' as a number rather than a member name.
        Write(":SENSe:CPRatio " & ratio)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub WiMAX_SetBandwidth(ByVal wBW As WiMAX_Bandwidth)
        ' The bandwidth enum is also sent as its numeric value; mWiMAX_SetBandwidth sends the same
        ' command with a different enum type.
        Write(":SENSe:BWIDth:RESolution " & wBW)
        Threading.Thread.Sleep(3000)
    End Sub

    Public Overridable Sub mWiMAX_SetBandwidth(ByVal wBW As mWiMAX_Bandwidth)
        Write(":SENSe:BWIDth:RESolution " & wBW)
        Threading.Thread.Sleep(3000)
    End Sub

    Public Overridable Sub WiMAX_SetDemodType(ByVal demod As WiMAX_DemodType)
        ' The demodulation type is sent as its member name, not its numeric value.
        Write(":SENSe:DEMod " & demod.ToString)
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub WiMAX_SetFrameLength(ByVal frameLength As WiMAX_FrameLength)
        ' The first three characters of the frame-length member name are removed before it is
        ' sent.
        Write(":SENSe:DLFLength " & frameLength.ToString.Remove(0, 3))
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

#End Region

End Class
