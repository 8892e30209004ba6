Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "Constants"    '*****************************************************************************

#End Region
#Region "Interface: Rendalor_Handheld.SpectrumAnalyzer_Base"

    ''' <summary>
    ''' Returns the burst power and passes preamble power, data burst power and crest factor back
    ''' through the ByRef arguments, in reply order. A field reported as "--" is skipped: the return
    ''' value stays 0, and a ByRef argument keeps whatever value the caller passed in.
    ''' </summary>
    Public Overridable Function WiMAX_GetPowerVsTime( _
            Optional ByRef preamblePower As Decimal = 0, _
            Optional ByRef dataBurstPower As Decimal = 0, _
            Optional ByRef crestFactor As Decimal = 0 _
            ) As Decimal
        Dim idn As String = ":FETCh:RF:PVTime?"
        Dim buffer As String = String.Empty
        ' Any exception from Query is raised outside the Try, so it is not wrapped with the reply
        ' text.
        Query(idn, buffer)
        ' An empty reply splits into one empty field, so a short reply always fails inside the
        ' Try, at the latest when the first missing index is read.
        Dim data() As String = Split(buffer, ",")
        Dim burstPower As Decimal

        ' An exception partway through leaves ByRef arguments already set for the fields read so
        ' far. The query text and the raw reply go into the InstrumentException.
        Try
            If (data(0) <> "--") Then
                burstPower = ConvertStringToDecimal(data(0))
            End If
            If (data(1) <> "--") Then
                preamblePower = ConvertStringToDecimal(data(1))
            End If
            If (data(2) <> "--") Then
                dataBurstPower = ConvertStringToDecimal(data(2))
            End If
            If (data(3) <> "--") Then
                crestFactor = ConvertStringToDecimal(data(3))
            End If
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid response string: " & _
                buffer, idn, ex)
        End Try
        Return burstPower
    End Function

    ''' <summary>Retrieves the constellation diagram and summary data from the Measurement Results</summary>
    ''' <remarks>
    '''This command retrieves the constellation diagram and summary data from the Measurement Results.
    ''' 
    '''Only retrieves data, does not initiate a measurement.
    ''' 
    '''</remarks>
    ''' <returns>A WiMAX_Constellation structure with the data retrieved from the instrument</returns>
    Public Overridable Function WiMAX_GetConstellation() As WiMAX_Constellation
        Dim idn As String = ":FETCh:DEMod:CONStln?"
        Dim buffer As String = String.Empty
        Query(idn, buffer)
        ' Eight fields are read in fixed order. A reply with fewer than eight raises an
        ' InstrumentException carrying the whole reply.
        Dim data() As String = Split(buffer, ",")
        Dim constResult As WiMAX_Constellation

        ' Members whose field is "--" keep the structure's default of zero, so zero also stands
        ' for no result.
        Try
            If (data(0) <> "--") Then
                constResult.EVM_RMS = ConvertStringToDecimal(data(0))
            End If
            If (data(1) <> "--") Then
                constResult.EVM_Peak = ConvertStringToDecimal(data(1))
            End If
            If (data(2) <> "--") Then
                constResult.RCE_RMS = ConvertStringToDecimal(data(2))
            End If
            If (data(3) <> "--") Then
                constResult.RCE_Peak = ConvertStringToDecimal(data(3))
            End If
            If (data(4) <> "--") Then
                constResult.CarrierFreq = ConvertStringToDecimal(data(4))
            End If
            If (data(5) <> "--") Then
                constResult.CarrierFreqError = ConvertStringToDecimal(data(5))
            End If
            If (data(6) <> "--") Then
                ' The value is divided by 1000 before storing: a reply of 2500 is kept as 2.5.
                constResult.CarrierFreqErrorPPM = ConvertStringToDecimal(data(6)) / 1000
            End If
            If (data(7) <> "--") Then
                constResult.BaseStationID = ConvertStringToDecimal(data(7))
            End If
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid Constellation response string: " & _
                buffer, idn, ex)
        End Try
        Return constResult
    End Function
    ''' <summary>Sets the DVB-T/H channel map.</summary>
    ''' <param name="channelMap">DVBTH_NONE, DVBTH_UHF_JAPAN, DVBTH_UHF_EUROPE, DVBTH_UHF_AUSTRALIA </param>
    ''' <remarks>
    ''' :SENSe:CHANnel:MAP 0 | 1 | 2 | 3
    ''' Selects the type of channel map to be used when inputting the channel in the Measurement screens. The 
    ''' setting remains in effect until the power is cycled or the preset operation is executed.
    ''' Preset condition: UHF /JAPAN
    ''' </remarks>
    Public Overridable Sub DVBTH_SetChannelMap(ByVal channelMap As DVBTH_ChannelMap)
        Dim idn As String = String.Empty

        ' Each map is sent as its code 0 to 3. An unknown value throws before the Write, so the
        ' instrument is left unchanged.
        Select Case channelMap
            Case DVBTH_ChannelMap.DVBTH_NONE
                idn = ":SENSe:CHANnel:MAP " & CStr(0)
            Case DVBTH_ChannelMap.DVBTH_UHF_JAPAN
                idn = ":SENSe:CHANnel:MAP " & CStr(1)
            Case DVBTH_ChannelMap.DVBTH_UHF_EUROPE
                idn = ":SENSe:CHANnel:MAP " & CStr(2)
            Case DVBTH_ChannelMap.DVBTH_UHF_AUSTRALIA
                idn = ":SENSe:CHANnel:MAP " & CStr(3)
            Case Else
                Throw New InstrumentException("Invalid DVBTH Channel Map", idn, _
                    New System.ArgumentException("Invalid DVBTH Channel Map", "ChannelMap"))
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub
    ''' <summary>Sets the reference level for DVB-T/H measurement.</summary>
    ''' <param name="referenceLevel">Reference Level in dBm</param>
    ''' <remarks>
    ''' 
    ''':SENSe:RLEVel <reflevel>[dBm]
    '''Specifies the reference level.
    '''<reflevel>
    '''If you input numeric values without units
    ''' To enter a unit, assign numeric value, followed by a space, followed by unit: 
    ''' (i.e. "-10.0 dBm")
    ''' Default reference level (dBm)
    ''' At that time, the unit (the unit input last time) is used
    '''-130.0 to 30.0 dBm (0.1 dBm step)
    ''' </remarks>

    Public Overridable Sub DVBTH_SetReferenceLevel(ByVal referenceLevel As Double)

        ' Sent without a unit, so the instrument applies the unit entered last. The value is not
        ' checked against -130.0 to 30.0.
        Dim idn As String = ":SENSe:RLEVel " & referenceLevel.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)


    End Sub

    ''' <summary>Sets the DVB/T/H Bandwidth in MHz.</summary>
    ''' <param name="DVBTHBW">DVBTH Bandwidth: 5,6,7,8</param>
    ''' <remarks>
    ''' :SENSe:BANDwidth <bandwidth>
    ''' With :SENSe:STANdard:FLT preselect, specifies the bandwidth of the DVB-T measurement. Setting can be selected from 
    ''' [BW8 MHz] [BW7 MHz] [BW6 MHz]. 
    ''' Initialization condition: BW8 MHz
    '''</remarks>

    Public Overridable Sub DVBTH_SetBandwidth(ByVal DVBTHBW As Integer)
        ' The width is sent as given, in MHz, without checking it against 5 to 8.
        Dim idn As String = ":SENSe:BANDwidth " & DVBTHBW
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>Sets the Frequency.</summary>
    ''' <param name="frequencyInHz">Center Frequency in Hz.</param>
    ''' <remarks>
    '''
    '''Remarks                       Command               Query 
    ''':SENSe:FREQuency <frequency >  :SENSe:FREQuency ?     
    '''Control Center Frequency Value Condition
    '''Parameters <frequency> 
    ''' Default : 530.000000 MHz
    '''Range  100.000000 Hz to 
    '''3.000050000000 GHz.
    '''If values less than or greater than the minimum and maximum values are input,
    ''' an error will result and the closest maximum or minimum value will be automatically set.
    ''' If a value is input between setting resolutions, it will be automatically rounded at the 
    ''' resolution. Specifies the center frequency. The minimum value that can be set 
    ''' for the center frequency is 100 Hz and the maximum value is 1 GHz. 
    ''' If input is less than 100 Hz, the center frequency is automatically set to 100 Hz, 
    ''' and if input is greater than 1 GHz, the center frequency is automatically set to 1 GHz. 
    ''' Setting resolution: 100 Hz
    '''Setting values which are not multiples of 100 Hz are rounded down to the nearest multiple 
    '''of 100 Hz. 
    ''' </remarks>
    Public Overridable Sub DVBTH_SetFrequency(ByVal frequencyInHz As Double)

        ' Frequency is in Hz. The instrument rounds down to 100 Hz steps, so 530000050 is set as
        ' 530000000.
        Dim idn As String = ":SENSe:FREQuency " & CStr(frequencyInHz)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)


    End Sub
    ''' <summary>Sets the DVB/T/H Average Count.</summary>
    ''' <param name="averageCount">Average Count: 1 to 50000</param>
    ''' <remarks>
    ''' :SENSe:AVERage:COUNt <average count>
    ''' Specifies the average count of measurements. 
    ''' <Average count> : 1 to 50000
    '''</remarks>

    Public Overridable Sub DVBTH_SetAverageCount(ByVal averageCount As Integer)
        ' The count is sent unchecked; the remark gives 1 to 50000.
        Dim idn As String = ":SENSe:AVERage:COUNt " & averageCount
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Sets the Detect Parameter for spectrum monitor.</summary>
    ''' <remarks>
    ''' 
    ''':CALCulate:DETParameter
    ''' Automatically sets the detection parameter for the displayed trace (RBW, VBW, sweep time). 
    ''' The trace is automatically selected according to the detection parameter information.
    '''</remarks>

    Public Overridable Sub DVBTH_SetDetectParameter()

        Dim idn As String = ":CALCulate:DETParameter"
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)


    End Sub

    ''' <summary>Used to verify if DVBTH measurement results data is complete and available for retrieval</summary>
    ''' <returns>TRUE if complete, FALSE if timeout occurred before measurement completes.</returns>
    ''' <remarks>
    ''' INITiate:DVBTH BER
    ''' 
    ''' :INITiate<dvb-h>
    ''' Executes single measurement. Even when executing other measurements, the current 
    ''' measurement is terminated and the specified measurement is newly executed.
    ''' <dvb-h>
    ''' SBER|SMER|SSPM|SFIeld|SCAMer|SPECtrum
    ''' S : A prefix for "single."
    ''' BER  : Executes BER measurement.
    ''' MER  : Executes MER measurement. 
    ''' SPM : Executes Spectrum Monitor measurement 
    ''' FIEl : Executes Carrier MER measurement. 
    ''' CAMer : Executes Power measurement.
    ''' SPECtrum : Executes the spectrum analysis.
    ''' Initialization condition: Bit count manual
    '''</remarks>

    Public Overridable Function DVBTH_IsMeasurementComplete() As Boolean

        Dim buffer As String = String.Empty

        Dim cntr As Integer = 0

        ' Only the first character of the status reply is tested. "0" ends the wait; an empty
        ' reply never matches, so polling runs on to the limit.
        Do

            Query(":DISPlay:MEASure:STATus?", buffer)

            ' The limit is tested before the status reply, so a timeout takes 61 queries and about
            ' 60 s. Even a first reply of "0" still waits 1 s before the loop ends.
            If cntr >= 60 Then
                Return False
            Else
                Threading.Thread.Sleep(1000)
                cntr += 1
            End If
        Loop Until (Microsoft.VisualBasic.Left(buffer, 1)) = "0"

        ' The settling pause is added after completion, so even a first-poll success takes about
        ' 1.5 s.
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Return True
    End Function
    ''' <summary>Sets the measurement mode for Power, MER, BER and spectrum monitor measurement.
    ''' </summary>
    '''  <param name="measurementMode">DVBTH_SINGLE_MODE, DVBTH_CONTINUOUS_MODE, DVBTH_AVG_MODE, DVBTH_MOVING_AVG_MODE, DVBTH_REPEAT</param>
    ''' <remarks>
    '''
    ''' :SENSe:MEASure:MODE "SINGLE" | "CONT" | "AVERAGE" | "MOVEAVERAGE" 
    ''' Sets the measurement mode. The setting remains in effect until the power supply is turned off or a reset is executed 
    ''' using the preset command. 
    ''' Preset condition: SINGLE 
    ''' SINGLE: Single sweep mode 
    ''' CONT: Continuous sweep mode 
    ''' AVERage: Average mode 
    ''' MOVEAVERage: Moving Average mode 
    '''
    ''' When only Spectrum Monitor is selected,  :SENS:MEAS:MODE "REPEAT"
    ''' </remarks>
    Public Overridable Sub DVBTH_SetMeasurementMode(ByVal measurementMode As DVBTH_MeasurementMode)
        Dim idn As String = String.Empty
        Select Case measurementMode
            Case DVBTH_MeasurementMode.DVBTH_SINGLE_MODE
                ' The mode keyword is sent inside double quotes, as in :SENSe:MEASure:MODE
                ' "SINGLE".
                idn = ":SENSe:MEASure:MODE " & """" & "SINGLE" & """"
            Case DVBTH_MeasurementMode.DVBTH_CONTINUOUS_MODE
                idn = ":SENSe:MEASure:MODE " & """" & "CONT" & """"
            Case DVBTH_MeasurementMode.DVBTH_AVG_MODE
                idn = ":SENSe:MEASure:MODE " & """" & "AVERAGE" & """"
            Case DVBTH_MeasurementMode.DVBTH_MOVING_AVG_MODE
                idn = ":SENSe:MEASure:MODE " & """" & "MOVEAVERAGE" & """"
            Case DVBTH_MeasurementMode.DVBTH_REPEAT
                idn = ":SENSe:MEASure:MODE " & """" & "REPEAT" & """"
            Case Else
                Throw New InstrumentException("Invalid DVBTH Measurement Mode", idn, _
                    New System.ArgumentException("Invalid DVBTH Measurement Mode", "Measurement Mode"))
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Used to monitor for BER Test completion</summary>
    ''' <returns>TRUE for successful completion, FALSE for aborted or incomplete testing</returns>
    ''' <remarks>Will return a false after a preset timeout period, even if the measurement is still running.</remarks>
    Public Overridable Function DVBTH_IsBERProgressPercent() As Boolean

        Dim buffer As String = String.Empty

        Dim cntr As Integer = 0

        Do

            ' The reply must equal "100" exactly. Any other form, such as "100.0" or one with
            ' padding, is not matched, and polling goes on to the limit.
            Query(":FETCh:BER:PROGresspercent?", buffer)

            ' Same 60-poll limit as the status wait, about 60 s in all before False is returned.
            If cntr >= 60 Then
                Return False
            Else
                Threading.Thread.Sleep(1000)
                cntr += 1
            End If
        Loop Until buffer = "100"

        Return True
    End Function
    ''' <summary>
    ''' Sets the bit count setting.
    ''' </summary>
    ''' <param name="mantissa">Bit Count Mantissa: 10000.0,100000.0,250000.0,500000.0,1000000.0 </param>
    ''' <param name="exponent">Bit Count Exponent: 3 to 8</param>
    ''' <remarks>
    ''':SENSe:BER:[BITCountsetting] <bcsetting> Specifies the bit count setting.
    '''<bcsetting>Specifies the bit count setting. "1.0E+4 to 1.0E+8" "Default : 1.0E+4"
    ''' :SENSe:BER:BITCount:SETTing "1e+3"
    ''' </remarks>
    Public Overridable Sub DVBTH_SetBitCountSetting(ByVal mantissa As Double, ByVal exponent As Integer)
        Dim m As String
        Dim idn As String = String.Empty
        ' Builds scientific notation text from the two parts: mantissa 1 and exponent 4 give
        ' "1E+4", sent as SENSe:BER:BITCountsetting '1E+4'. Neither part is range checked.
        m = CStr(mantissa) & "E+" & CStr(exponent)
        idn = "SENSe:BER:BITCountsetting" & " '" & (m) & "'"
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub


    ''' <summary>Adjusts the instrument power level offset in dB.</summary>
    ''' <param name="offsetValue">Offset value in dB</param>
    ''' <remarks>:DEBug:LEVel:OFFSet <value> 
    ''' Sets the offset level. The setting remains in effect until the power supply is turned off.
    ''' <value><integer><resolution>100 mdB</resolution>
    ''' <min>-30000</min>
    ''' <max>30000</max>
    ''' The value is substituted for <integer>, and then converted to mdB. 
    ''' Preset condition: 0 dB  
    ''' </value>
    ''' </remarks>
    Public Overridable Sub DVBTH_SetOffsetLevel(ByVal offsetValue As Single)
        Dim offset As Single
        Dim idn As String
        ' Converts dB to the instrument's millidecibel units: 1.5 dB is sent as 1500 and -30 dB as
        ' -30000. The instrument range of -30000 to 30000 means -30 to 30 dB; values outside it
        ' are sent unchanged.
        offset = offsetValue * 1000
        idn = ":DEBug:LEVel:OFFSet " & offset
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub


    ''' <summary>Retrieves the frequency error value</summary>
    '''<returns>Frequency error value</returns>
    ''' <remarks>:FETCh:MER:FREQuency:ERROR?
    ''' Retrieves the frequency error value for DVBT/DVBH MER measurement result.
    ''' :FETCh:MER:FREQuency:ERROR? >30,00<CR LF>  
    ''' When measurement result is invalid, returns "***". 
    ''' </remarks>
    Public Overridable Function DVBTH_GetMERFreqError() As Double
        Dim buffer As String = String.Empty
        Query(":FETCh:MER:FREQuency:ERROR?", buffer)
        Dim frequencyerror As Double
        Try
            ' Val never throws on a string. It stops at the first character it cannot read, so
            ' "30,00" gives 30 and "***" gives 0, which means an invalid result comes back as 0.
            frequencyerror = Val(buffer.Trim())
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid Frequency Error", ":FETCh:MER:FREQuency:ERROR?", ex)
        End Try
        Return frequencyerror
    End Function

    ''' <summary>Retrieves DVB/T/H MER measurement result.</summary>
    '''<returns>MER measurement result.</returns>
    ''' <remarks>:FETCh:MER? "ALL"
    '''OUTPUT Format
    ''':FETCh:MER? "ALL" 
    '''>28.99,39.22,37.54<CR LF> 
    '''When measurement result is invalid, returns "***". 
    ''' </remarks>
    Public Overridable Function DVBTH_GetMERAll() As DVBTH_MER
        Dim cmd As String
        Dim buffer As String = String.Empty
        cmd = ":FETCh:MER? " & """" & "ALL" & """"
        Query(cmd, buffer)
        Dim data() As String = Split(buffer, ",")
        Dim measurementResult As DVBTH_MER

        ' Fields reading "***" leave their member at zero. The reply order is total, data, TPS; a
        ' reply with fewer than three fields is reported as an invalid MER response.
        Try
            If data(0) <> "***" Then
                measurementResult.totalMER = CDbl(data(0))
            End If

            If data(1) <> "***" Then
                measurementResult.MER_DATA = CDbl(data(1))
            End If

            If data(2) <> "***" Then
                measurementResult.MER_TPS = CDbl(data(2))
            End If

        Catch ex As System.Exception
            Throw New InstrumentException("Invalid MER response", _
                ":FETCh:MER? " & """" & "ALL" & """", ex)
        End Try

        Return measurementResult

    End Function

    ''' <summary>Retrieves DVB-T/H power measurement result.</summary>
    ''' <returns>Power measurement result.</returns>
    ''' <remarks>
    ''':FETCh:FIELd/CAMer? <parameter>
    ''' OUTPUT format
    ''' :FETCh:FIELd? "ALL"
    '''CH PWR, VOLTage, OPEN Voltage, FLDStr
    '''+5.3,1.0,2.1,1.0<CR LF> 
    '''When measurement result is invalid, returns "***". 
    ''' </remarks>

    Public Overridable Function DVBTH_GetPowerAll() As DVBTH_Power_All
        Dim cmd As String
        Dim buffer As String = String.Empty
        cmd = ":FETCh:FIELd? " & """" & "ALL" & """"
        Query(cmd, buffer)
        Dim data() As String = Split(buffer, ",")
        Dim measurementResult As DVBTH_Power_All

        ' The order is channel power, voltage, open voltage, field strength. A reply with fewer
        ' than four fields raises an InstrumentException.
        Try
            If data(0) <> "***" Then
                measurementResult.channelPower_dBm = CDbl(data(0))
            End If

            If data(1) <> "***" Then
                measurementResult.voltage_dBuV = CDbl(data(1))
            End If

            If data(2) <> "***" Then
                measurementResult.openVoltage_dBuVemf = CDbl(data(2))
            End If
            If data(3) <> "***" Then
                measurementResult.fieldStrength = CDbl(data(3))
            End If

        Catch ex As System.Exception
            Throw New InstrumentException("Invalid power response", _
                ":FETCh:FIELd? " & """" & "ALL" & """", ex)
        End Try

        Return measurementResult

    End Function
    ''' <summary>Retrieves DVB/T/H BER measurement result</summary>
    ''' <returns>DVBT/DVBH BER measurement result.</returns>
    ''' <remarks> To retrieve the ‘ Before Viterbi Correct’ error rate only, use the :FETCh:BER:VBErate? command. To retrieve the other values, use the commands listed after the :FETCh:BER:BERResult? 'ALL' command.
    ''' :FETCh:BER:BERResult? ‘ALL'
    '''Retrieves all measurement results. The following string format is used as the output result. 
    '''(Before Viterbi Error Rate),(Before R-S Error Rate),(Before R-S Error Count),(After R-S Error Rate),(After R-S Error Count),(PER Error Rate),(PER Error Count) CR LF 
    '''If the measurement result is invalid, “***” is returned. 
    ''' </remarks>
    Public Overridable Function DVBTH_GetBERAll() As DVBTH_BER
        Dim cmd As String
        Dim buffer As String = String.Empty
        ' This query passes ALL in single quotes, while the MER and power queries use double
        ' quotes.
        cmd = "FETCh:BER:BERResult?" & " '" & "ALL" & "'"
        Query(cmd, buffer)
        Dim data() As String = Split(buffer, ",")
        Dim measurementResult As DVBTH_BER

        ' Seven fields in reply order, with the error counts kept as Double like the rates. A
        ' reply with fewer than seven fields raises an InstrumentException.
        Try
            If data(0) <> "***" Then
                measurementResult.beforeViterbiErrorRate = CDbl(data(0))
            End If

            If data(1) <> "***" Then
                measurementResult.beforeRSErrorRate = CDbl(data(1))
            End If

            If data(2) <> "***" Then
                measurementResult.beforeRSErrorCount = CDbl(data(2))
            End If
            If data(3) <> "***" Then
                measurementResult.afterRSErrorRate = CDbl(data(3))
            End If
            If data(4) <> "***" Then
                measurementResult.afterRSErrorCount = CDbl(data(4))
            End If
            If data(5) <> "***" Then
                measurementResult.PERErrorRate = CDbl(data(5))
            End If
            If data(6) <> "***" Then
                measurementResult.PERErrorCount = CDbl(data(6))
            End If
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid BER response", _
                "FETCh:BER:BERResult?" & " '" & "ALL" & "'", ex)
        End Try

        Return measurementResult

    End Function

    ''' <summary>Selects measurement type</summary>
    ''' <param name="measurementType">DVBTH_SIGNAL_POWER,DVBTH_MODULATION_ANALYSIS,DVBTH_SPECTRUM_MONITOR, DVBTH_CARRIER_MER, DVBTH_BER </param>
    ''' <remarks>
    '''
    ''' :CONFigure:<spec>
    ''' <spec>
    ''' PWR  : Sets the Signal Power screen.
    ''' MER : Sets the Modulation Analysis (MER) screen. 
    ''' SPM     : Sets the Spectrum Monitor screen. CAM : Sets the Carrier MER screen, 
    ''' BER: Sets the BER Measurement screen. 
    ''' For use with the DVB-T/H measurement only.
    ''' </remarks>
    Public Overridable Sub DVBTH_SetMeasurementType(ByVal measurementType As DVBTH_MeasurementType)
        Dim idn As String = String.Empty

        Select Case measurementType
            Case DVBTH_MeasurementType.DVBTH_SIGNAL_POWER
                idn = ":CONFigure:PWR"
            Case DVBTH_MeasurementType.DVBTH_MODULATION_ANALYSIS
                idn = ":CONFigure:MER"
            Case DVBTH_MeasurementType.DVBTH_SPECTRUM_MONITOR
                idn = ":CONFigure:SPM"
            Case DVBTH_MeasurementType.DVBTH_CARRIER_MER
                idn = ":CONFigure:CAM"
            Case DVBTH_MeasurementType.DVBTH_BER
                idn = ":CONFigure:BER"
            Case Else
                Throw New InstrumentException("Invalid DVBTH Measurement Type", idn, _
                    New System.ArgumentException("Invalid DVBTH Measurement Type", "measurementType"))
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>Retrieves the instrument power level offset in dB.</summary>
    ''' <returns>Offset value in dB</returns>
    ''' <remarks>
    ''' :DEBug:LEVel:OFFSet?
    '''Retrieves the offset level. 
    ''' "-30000"
    ''' -30.000 
    '''Default : 0dB 
    '''</remarks>

    Public Overridable Function DVBTH_GetOffsetLevel() As Single
        Dim offset As String = String.Empty
        Dim offsetValue As Single

        Query("DEBug:LEVel:OFFSet?", offset)
        ' VB converts the reply text to Double for the division, so "-30000" becomes -30 dB. A
        ' non-numeric reply raises an InvalidCastException that is not wrapped.
        offsetValue = Convert.ToSingle(offset / 1000)

        Return offsetValue
    End Function
    ''' <summary>Performs Self Test.</summary>
    '''<param name="response">Response will be initialization is successful or failure with error code </param>
    ''' <returns>Spa Selftest : True for Successful completion, False for failure</returns>
    ''' <remarks>
    '''
    '''INITiate:SPA:SELFtest?
    '''Executes and returns the result of the Self Test of the spectrum analyzer function. 
    '''[Response] 
    '''<result>,<count>[,<comp1>] 
    '''<result>     : Test result (integral value)
    ''' <comp1>   : Comparison result 1 ERROR,UPPER,ABOVE10DB,UPPER,U30TO10DB,U30TO10DB, MIDDLE,10TO25DB,ABOVE10DB, MIDDLE,0-.TO10DB, U30TO10DB,MIDDLE,MIDDLE_10DB, MIDDLE,LOWER_10DB, L30TO10DB,LOWER,BELOW10DB,L30TO10DB,BELOW-30DB,LOWER 
    '''Error number meaning 
    ''' 0 : Successful completion 
    ''' 1 : Unsuccessful completion 
    '''<comp1> :
    ''' When an error number of the self test is 0, the comparison result returned will be one of: 
    '''"Above 10dB", "U30 to 10dB", "Middle to 10dB", "0 to 10dB", "Middle to -10dB", "L30 to 10dB", or "Below -30dB".  
    '''In the case where an error number of the self test is 1, the comparison result returned will be one of: 
    '''"ERROR", "UPPER", or "LOWER". 
    '''</remarks>
    '''
    Public Overridable Function DVBTH_SPASelfTest(ByRef response As String) As Boolean
        response = ""
        ' The command is sent with Write and read later instead of with Query, so the self test
        ' can run during the fixed 7 s wait before the result is read.
        Write("INITiate:SPA:SELFtest?")
        System.Threading.Thread.Sleep(7000)
        Read(response)

        Dim value As String
        Dim result() As String = Split(response, ",")
        value = result(0)

        ' Only the first comma-separated field is judged. The count and comparison text stay in
        ' response for the caller.
        If (Val(value) = 0) Then    '  0 :No error 
            Return True
        Else
            Return False             '       1:error 
        End If
    End Function
    ''' <summary>Performs Self Test.</summary>
    '''<param name="response">Response will be initialization is successful or failure with error code </param>
    ''' <returns>BER Selftest : True when the instrument returns 0 as the test result value, False otherwise</returns>
    ''' <remarks>
    ''' INITiate:DVBThber:SELFtest?
    '''Executes and returns the result of the Self Test for DVB-T/DVB-H BER measurement. 
    '''When bit count setting is "MANUAL". 
    ''' <result>
    ''' : Test result value
    '''0,<count1>,<comp1>,<count2>,<comp2> 
    ''' Count value Comparison result Count value Comparison result
    ''';<count>	<comp> 
    ''' Count value Evaluated operation Comparison result 
    ''' 1 BER measurement Before Viterbi Error Rate 
    ''' Only when <count1> value is 0, <comp1> value is returned. 
    ''' 2 RF input wave form Before Viterbi Pass Rate 
    ''' When it is not 0, not returned. 
    ''' Comparison result 
    ''' When test is not completed, "ERROR" is returned in <comp1> or <comp2>. 
    ''' When <count1> or <count2> is not equal to 0, "ERROR" is returned. 	
    ''' </remarks>
    Public Overridable Function DVBTH_BERSelfTest(ByRef response As String) As Boolean
        response = ""
        Write("INITiate:DVBThber:SELFtest?")
        ' The BER self test gets a fixed 20 s before the reply is read, against 7 s for the
        ' spectrum analyzer test.
        System.Threading.Thread.Sleep(20000)
        Read(response)

        Dim value As String
        Dim result() As String = Split(response, ",")
        value = result(0)

        ' True only when the first field reads as 0; every other value returns False. The full
        ' reply is left in response.
        If (Val(value) = 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>Set Active Marker Zoom</summary>
    '''<param name="activeMarkerZoom">MarkerZoom.Marker_Zoom, MarkerZoom.Marker_ALL</param>    
    ''' <remarks>
    '''
    '''  DISPlay:MER:DPROfile:MARKer:ACTIve "ZOOM"|"ALL" Activates the marker in the zoom profile screen.	 	 
    ''' Marker_Zoom : Activates the marker in the zoom profile screen. 
    ''' Marker_ALL : Does not activate the marker in the zoom profile screen. 
    ''' </remarks>    
    Public Overridable Sub DVBTHSFN_SetActiveMarkerZoom(ByVal activeMarkerZoom As MarkerZoom)
        Dim idn As String = String.Empty

        Select Case activeMarkerZoom
            Case MarkerZoom.Marker_Zoom
                ' The keyword goes in double quotes, as in DISPlay:MER:DPROfile:MARKer:ACTIve
                ' "ZOOM".
                idn = "DISPlay:MER:DPROfile:MARKer:ACTIve" & " " & """" & "ZOOM" & """"
            Case MarkerZoom.Marker_ALL
                idn = "DISPlay:MER:DPROfile:MARKer:ACTIve" & " " & """" & "ALL" & """"
            Case Else
                Throw New InstrumentException("Invalid DVBTHSFN Active Marker Zoom", idn, _
                    New System.ArgumentException("Invalid DVBTHSFN Active Marker Zoom", "MarkerZoom"))
        End Select
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>Set Marker Mode</summary>
    '''<param name="markerMode">MarkerMode.MarkerMode_Zone, MarkerMode.MarkerMode_Normal</param>    
    ''' <remarks>
    '''
    '''  Sets the MER profile marker mode.
    '''Selects the Marker and Zone function. 
    '''The Marker and Zone functions work only when the active marker is in the zoom profile screen. 
    ''' MarkerMode_Zone : Select the Marker and Zone function. 
    ''' MarkerMode_Normal : Does not select the Marker and Zone function. 
    ''' </remarks>
    Public Overridable Sub DVBTHSFN_SetMarkerMode(ByVal markerMode As MarkerMode)
        Dim idn As String = String.Empty

        Select Case markerMode
            Case MarkerMode.MarkerMode_Zone
                idn = "DISPlay:MER:DPROfile:MARKer:MODE" & " " & """" & "ZONE" & """"
            Case MarkerMode.MarkerMode_Normal
                idn = "DISPlay:MER:DPROfile:MARKer:MODE" & " " & """" & "NORMAL" & """"
            Case Else
                Throw New InstrumentException("Invalid DVBTHSFN Marker Mode", idn, _
                    New System.ArgumentException("Invalid DVBTHSFN Marker Mode", "MarkerMode"))
        End Select
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Set Marker Window Point</summary>
    '''<param name="markerWindowPoint">MarkerWindowPoint: 1 to 1024 </param>    
    ''' <remarks>
    '''
    '''  DISPlay:MER:DPROfile:MARKer:WINDow:[POINT] <markerwindowpoint>
    ''' Specifies the marker window point of the zoom profile screen.
    ''' Marker Window Point : 1 to 1024 
    ''' </remarks>
    Public Overridable Sub DVBTHSFN_SetMarkerWindowPoint(ByVal markerWindowPoint As Integer)
        ' The point is sent unchecked; the remark gives 1 to 1024.
        Dim idn As String = "DISPlay:MER:DPROfile:MARKer:WINDow" & " " & (markerWindowPoint)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Set Marker Zone Point</summary>
    '''<param name="markerZonePoint">MarkerZonePoint: 1 to 1024 </param>    
    ''' <remarks>
    '''
    ''':DISPlay:MER:DPROfile:MARKer:ZONE:[POINT] <marker zone point>
    '''Specifies the marker zone point of the zoom profile screen.
    ''' </remarks>
    Public Overridable Sub DVBTHSFN_SetMarkerZonePoint(ByVal markerZonePoint As Integer)
        Dim idn As String = "DISPlay:MER:DPROfile:MARKer:ZONE" & " " & (markerZonePoint)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Sets the offset value in dB.</summary>
    ''' <param name="offsetValue">Offset value in dB</param>
    ''' <remarks>:DEBug:LEVel:OFFSet <value> dB</remarks>        
    Public Overridable Sub DVBTHSFN_SetOffsetLevel(ByVal offsetValue As Single)
        Dim offset As Single
        Dim idn As String
        ' Same dB to millidecibel scaling as DVBTH_SetOffsetLevel, so 2 dB is sent as 2000.
        offset = offsetValue * 1000
        idn = ":DEBug:LEVel:OFFSet " & offset
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub
    ''' <summary>Retrieves the channel power</summary>
    '''<returns>Channel power measurement result</returns>
    ''' <remarks>:FETCh:MER? "CH_PWR"
    '''OUTPUT Format
    ''':FETCh:MER? "CH_PWR" 
    '''Field, Channel Power, Voltage, Open Voltage 
    '''When measurement result is invalid, returns "***". 
    ''' </remarks>
    Public Overridable Function DVBTHSFN_GetChannelPower() As DVBTHSFN_Channel_Power
        Dim cmd As String
        Dim buffer As String = String.Empty
        cmd = ":FETCh:MER? " & """" & "CH_PWR" & """"
        Query(cmd, buffer)
        Dim data() As String = Split(buffer, ",")
        Dim measurementResult As DVBTHSFN_Channel_Power

        ' Field strength comes first here, then channel power, voltage and open voltage;
        ' DVBTH_GetPowerAll puts field strength last.
        Try
            If data(0) <> "***" Then
                measurementResult.fieldStrength = CDbl(data(0))
            End If

            If data(1) <> "***" Then
                measurementResult.channelPower_dBm = CDbl(data(1))
            End If

            If data(2) <> "***" Then
                measurementResult.voltage_dBuV = CDbl(data(2))
            End If

            If data(3) <> "***" Then
                measurementResult.openVoltage_dBuVemf = CDbl(data(3))
            End If
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid channel power response", _
                ":FETCh:MER? " & """" & "CH_PWR" & """", ex)
        End Try

        Return measurementResult

    End Function

    ''' <summary>Retrieves the Main MER Power measurement result</summary>
    '''<returns>Main MER Power measurement result.</returns>
    ''' <remarks>:FETCh:MER? "PWR_MAIN"
    '''OUTPUT Format 
    '''Field, Channel Power 
    ''' </remarks>
    Public Overridable Function DVBTHSFN_GetMERPowerMain() As DVBTHSFN_MER_Power_Main
        Dim cmd As String
        Dim buffer As String = String.Empty
        cmd = ":FETCh:MER? " & """" & "PWR_MAIN" & """"
        Query(cmd, buffer)
        Dim data() As String = Split(buffer, ",")
        Dim measurementResult As DVBTHSFN_MER_Power_Main

        ' Two fields in the order field strength, channel power; a "***" field leaves its member
        ' at zero.
        Try
            If data(0) <> "***" Then
                measurementResult.fieldStrength = CDbl(data(0))
            End If
            If data(1) <> "***" Then
                measurementResult.channelPower_dBm = CDbl(data(1))
            End If
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid MER response", _
                ":FETCh:MER? " & """" & "PWR_MAIN" & """", ex)
        End Try

        Return measurementResult

    End Function

    ''' <summary>Extract DU ratio measurement result. </summary>
    '''<returns>DU ratio measurement result.</returns>
    ''' <remarks>:FETCh:MER? "DURATIO_PATH"
    '''OUTPUT Format
    '''Between the selected path and the main path:
    '''-6.71<CR LF> 
    '''When measurement result is invalid, returns "***". 
    ''' </remarks>
    Public Overridable Function DVBTHSFN_GetMERDURatioPath() As Double
        Dim buffer As String = String.Empty
        Query(":FETCh:MER? " & """" & "DURATIO_PATH" & """", buffer)
        Dim dbCalPeakPeak As Double
        Try
            ' Val reads a leading sign and a period as the decimal point, so "-6.71" gives -6.71,
            ' while "***" gives 0.
            dbCalPeakPeak = Val(buffer.Trim())
        Catch ex As System.Exception
            Throw New InstrumentException("Invalid DU Ratio", ":FETCh:MER? " & """" & "DURATIO_PATH" & """", ex)
        End Try
        Return dbCalPeakPeak
    End Function

    ''' <summary>Retrieves the instrument power level offset in dB.</summary>
    ''' <returns>Offset value in dB</returns>
    ''' <remarks>
    ''' :DEBug:LEVel:OFFSet?
    '''Retrieves the offset level. 
    ''' "-30000"
    ''' -30.000 
    '''Default : 0dB 
    '''</remarks>

    Public Overridable Function DVBTHSFN_GetOffsetLevel() As Single
        Dim offset As String = String.Empty
        Dim offsetValue As Single
        Query("DEBug:LEVel:OFFSet?", offset)
        ' The text is converted to Single first and then scaled, so "1500" returns 1.5 dB. A
        ' non-numeric reply makes Convert.ToSingle throw a FormatException that is not wrapped.
        offsetValue = Convert.ToSingle(offset) / 1000

        Return offsetValue
    End Function

#End Region

#Region "Interface: Rendalor_Handheld.SpectrumAnalyzer_Enhanced"

    ''' <summary>Performs Self Test.</summary>
    '''<param name="response">Response of the self test with the result and comparison values</param>
    ''' <remarks>
    '''
    '''INITiate:SPA:SELFtest?
    '''Executes and returns the result of the Self Test of the spectrum analyzer function. 
    '''[Response] 
    '''<result>,<count>[,<comp1>] 
    '''<result>     : Test result (integral value)
    ''' <comp1>   : Comparison result 1 ERROR,UPPER,ABOVE10DB,UPPER,U30TO10DB,U30TO10DB, MIDDLE,10TO25DB,ABOVE10DB, MIDDLE,0-.TO10DB, U30TO10DB,MIDDLE,MIDDLE_10DB, MIDDLE,LOWER_10DB, L30TO10DB,LOWER,BELOW10DB,L30TO10DB,BELOW-30DB,LOWER 
    '''Error number meaning 
    ''' 0 : Successful completion 
    ''' 1 : Unsuccessful completion 
    '''<comp1> :
    ''' When an error number of the self test is 0, the comparison result returned will be one of: 
    '''"Above 10dB", "U30 to 10dB", "Middle to 10dB", "0 to 10dB", "Middle to -10dB", "L30 to 10dB", or "Below -30dB".  
    '''In the case where an error number of the self test is 1, the comparison result returned will be one of: 
    '''"ERROR", "UPPER", or "LOWER". 
    '''</remarks>
    '''
    Public Overridable Sub ISDBT_SelfTest(ByRef response As String)
        response = ""
        Write("INITiate:SPA:SELFtest?")
        ' Same command as DVBTH_SPASelfTest but with a 20 s wait, and the reply is returned raw
        ' with no pass or fail judgement.
        System.Threading.Thread.Sleep(20000)
        Read(response)
    End Sub
    ''' <summary>ISDBTBER_SelfTest.</summary>
    '''<param name="response">Response of the ISDB-T BER self test</param>    
    Public Overridable Sub ISDBTBER_SelfTest(ByRef response As String)
        response = ""
        ' Blocks 20 s before reading; the caller interprets the raw reply.
        Write("INITiate:ISDBTber:SELFtest?")
        System.Threading.Thread.Sleep(20000)
        Read(response)
    End Sub

    ''' <summary>Performs the flatness calibration for auto REF adjustment.</summary>
    ''' <remarks> 
    ''' :CALibration:FLATness:INITiate 
    ''' performs calibration for auto REF adjustment for ISDBT MER measurement. Through 
    ''' calibration of each layer, find REF value which the shield pass rate set by ":CALCulate:REF:SPRate" is 
    ''' obtained. 
    ''' </remarks>
    '''
    Public Overridable Sub ISDBT_PerformFlatnessCalibration()
        ' The thread is blocked for a fixed 40 s, and no completion status is checked before
        ' returning.
        Write("CALibration:FLATness:INITiate")
        '         This command  is completed   in approximately 35 seconds 
        System.Threading.Thread.Sleep(40000)
    End Sub

    ''' <summary>Sets the ISDBT  channel bandwidth in MHz.</summary>
    ''' <param name="ISDBTBW">ISDBT 1 segment:6,13 segment full:8</param>    
    ''' <remarks>:SENSe:BANDwidth <bandwidth>
    '''Specifies the bandwidth of the ISDB-T measurement. With :SENSe:STANdard:FLT preselect, 
    ''' the setting can be selected from [BW8 MHz] [BW7 MHz] [BW6 MHz].<bandwidth> 
    ''' Default : BW8 MHz 
    '''The second segment Setting is not available for P9 standard.
    '''</remarks>
    Public Overridable Sub ISDBT_SetBandwidth(ByVal ISDBTBW As Integer)
        Dim BW As Integer
        Select Case ISDBTBW
            Case 6
                ' The instrument takes a code, not MHz: 6 MHz is sent as 1 and 8 MHz as 3. Any
                ' other width throws before anything is written.
                BW = 1
            Case 8
                BW = 3
            Case Else
                Throw New InstrumentException("Invalid ISDBT Bandwidth", New System.ArgumentException("Invalid ISDBT Bandwidth", "Bandwidth"))
        End Select

        Write(":SENSe:BANDwidth " & CStr(BW))


        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>:SENSe:CHANnel:MAP "NONE" | "UHF" | "IF"</summary>
    '''<param name="channelMap">ISDBT_UHF:UHF, ISDBT_IF:IF, ISDBT_NONE:NONE, ISDBT_UHF_BRAZIL:UHF_BRAZIL</param>
    ''' <remarks>:SENSe:CHANnel:MAP "NONE" | "UHF" | "IF" | "UHF_BRAZIL" 
    '''Selects the type of channel map to be used when inputting the channel in the 
    '''Measurement screens. The setting remains in effect until the power is cycled or the preset 
    '''operation is executed. 
    '''</remarks>
    Public Overridable Sub ISDBT_SetChannelMap(ByVal channelMap As ISDBT_ChannelMap)
        Dim idn As String = String.Empty

        Select Case channelMap
            Case ISDBT_ChannelMap.ISDBT_UHF
                ' Map names are sent as quoted words, while the DVB-T/H channel map uses the
                ' digits 0 to 3.
                idn = ":SENSe:CHANnel:MAP ""UHF"""
            Case ISDBT_ChannelMap.ISDBT_IF
                idn = ":SENSe:CHANnel:MAP ""IF"""
            Case ISDBT_ChannelMap.ISDBT_NONE
                idn = ":SENSe:CHANnel:MAP ""NONE"""
            Case ISDBT_ChannelMap.ISDBT_UHF_BRAZIL
                idn = ":SENSe:CHANnel:MAP ""UHF_BRAZIL"""
            Case Else
                Throw New InstrumentException("Invalid ISDBT Channel Map", idn, _
                    New System.ArgumentException("Invalid ISDBT Channel Map", "ChannelMap"))
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Sets the communication function.
    ''' </summary>
    '''<param name="channel">Channel Number : 13 to 62 :14 to 69</param>
    '''TS 13 to 62 BR 14 to 69 IF 1 to 2
    ''' <remarks> 
    ''' :SENSe:CHANnel <channel>
    ''' Sets the center frequency value by specifying UHF channel number or IF No. 
    ''' Initialization condition: 13ch 
    ''' Center Frequency related setting  
    ''' Varies with channel setting according to following table. 
    ''' Channel Map Channel Setting Range Other Fixed Value 
    ''' :SENSe:CHANnel:MAP “NONE” Setting Not Possible Not Applicable 
    ''' :SENSe:CHANnel:MAP “UHF” 13 to 62 Not Applicable 
    ''' :SENSe:CHANnel:MAP “IF” 1 to 2 Not Applicable 
    '''</remarks>
    Public Overridable Sub ISDBT_SetChannelNumber(ByVal channel As Integer)
        Dim idn As String = String.Empty

        ' The valid range depends on the map last chosen with ISDBT_SetChannelMap, and the number
        ' is sent without a check.
        Write(":SENSe:CHANnel " & channel)


        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Sets the Frequency.</summary>
    '''<param name="frequencyInHz">Center Frequency Value : 55.25 MHz</param>
    ''' <remarks>
    '''
    '''Remarks                       Command               Query 
    ''':SENSe:FREQuency <frequency >  :SENSe:FREQuency ?     
    '''Control Center Frequency Value Condition
    '''Parameters <frequency> 
    '''Default : 530.000000 MHz
    '''Range  100.000000 Hz to 3.000050000000 GHz.
    ''' If values less than or greater than the minimum and maximum values are input, 
    ''' an error will result and the closest maximum or minimum value will be automatically set. 
    '''If a value is input between setting resolutions, 
    ''' it will be automatically rounded at the resolution. 
    ''' Specifies the center frequency. The minimum value that can be set 
    ''' for the center frequency is 100 Hz and the maximum value is 1 GHz. 
    ''' If input is less than 100 Hz, the center frequency is automatically set to 100 Hz, 
    ''' and if input is greater than 1 GHz, the center frequency is automatically set to 1 GHz. 
    ''' Setting resolution: 100 Hz
    '''Setting values which are not multiples of 100 Hz are rounded down to the nearest multiple of 100 Hz. 
    ''' </remarks>
    Public Overridable Sub ISDBT_SetFrequency(ByVal frequencyInHz As Double)
        Dim idn As String = ":SENSe:FREQuency " & CStr(frequencyInHz)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>Set measurement to BER</summary>
    ''' <remarks>CONFigure:<spec>BER
    ''' Sets the <spec>Measurement screen. 
    '''When only standard is SPA (Spectrum Analyzer), BER is invalid. 
    ''' Initialization condition: <spec> PHN
    '''</remarks>

    Public Overridable Sub ISDBT_SetBERMode()
        Write("CONFigure:BER")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Set the Reference Level.</summary>
    ''' <param name="referenceLevel">Reference level value in dBm</param>    
    ''' <remarks>:SENSe:RLEVel <reflevel>[dBm]
    '''Specifies the reference level.
    '''<reflevel>Specifies the reference level. "-130.0 to 30.0 dBm (0.1 dBm step)"
    '''Default reference level (dBm): At that time, the unit (the unit input last time) is used
    ''' </remarks>
    Public Overridable Sub ISDBT_SetReferenceLevel(ByVal referenceLevel As Double)


        Dim idn As String = ":SENSe:RLEVel " & referenceLevel.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Auto Reference Level</summary>
    ''' <remarks>    :CALCulate:RLEVel
    '''Automatically sets the reference level from the spectrum waveform peak search result. 
    '''Only functions when the current rlevel mode is ON. Even when rlevel mode is Manual, 
    ''' the rlevel is automatically set by this command, but the mode remains Manual. 
    '''Initialization condition : rlevel mode : ON 
    '''</remarks>
    Public Overridable Sub ISDBT_SetAutoReferenceLevel()
        Write("CALCulate:RLEVel")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>Used to verify if ISDBT measurement results data is complete and available for retrieval</summary>
    ''' <returns>TRUE if complete, FALSE if timeout occurred before measurement completes.</returns>
    ''' <remarks>
    ''' INITiate:ISDBT BER
    ''' 
    ''' :INITiate<isdbt>
    ''' Executes single measurement. Even when executing other measurements, the current 
    ''' measurement is terminated and the specified measurement is newly executed.
    ''' <isdbt>BER | MER | SMSK | SPR | PHN 
    ''' BER: Executes BER measurement. 
    ''' MER:  Executes MER measurement.
    ''' SMSK:Executes spectrum analysis MSK measurement
    ''' SPR: Executes spurious measurement 
    ''' PHN: Executes Phase noise analysis
    ''' Initialization condition: Bit count manual
    '''</remarks>
    Public Overridable Function ISDBT_IsMeasurementComplete() As Boolean

        Dim buffer As String = String.Empty

        Dim cntr As Integer = 0

        Do

            Query(":DISPlay:MEASure:STATus?", buffer)

            ' cntr only rises by one from 0, so = 60 stops at the same point as >= 60 in the
            ' DVB-T/H version: 61 queries, about 60 s.
            If cntr = 60 Then
                Return False
            Else
                Threading.Thread.Sleep(1000)
                cntr += 1
            End If
        Loop Until (Microsoft.VisualBasic.Left(buffer, 1)) = "0"
        ' As in the DVB-T/H wait, a success costs at least 1 s of polling plus this pause.
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

        Return True
    End Function

    ''' <summary>selects measurement type.</summary>
    '''<param name="measurementType">ISDBT_FIELD_STRENGTH|FSTRength::CONFigure:PWR ISDBT_MODULATION_ANALYSIS|MODulation|:CONFigure:MER ISDBT_SPECTRUM_MSK|SPMSk|:CONFigure:MSK ISDBT_PH_NOISE|PHNoise:CONFigure:PHN ISDBT_SPURIOUS_EMISSIONS|SPURious|:CONFigure:SPR</param>
    ''' <remarks>
    '''<spec>
    ''' PWR : Sets the Field Strength Measurement screen. 
    ''' MER : Sets the Modulation Analysis (MER) screen. 
    ''' MSK : Sets the Spectrum Analysis (Spectrum MSK) screen. 
    ''' PHN : Sets the Phase Noise screen. 
    ''' SPR : Sets the Spurious (Spurious emissions) screen. 
    ''' For use with the ISDB-T measurement only.
    ''' </remarks>
    Public Overridable Sub ISDBT_SetMeasurementType(ByVal measurementType As ISDBT_MeasurementType)

        Dim idn As String = String.Empty

        Select Case measurementType
            Case ISDBT_MeasurementType.ISDBT_FIELD_STRENGTH
                idn = ":CONFigure:PWR"
            Case ISDBT_MeasurementType.ISDBT_MODULATION_ANALYSIS
                idn = ":CONFigure:MER"
            Case ISDBT_MeasurementType.ISDBT_SPECTRUM_MSK
                idn = ":CONFigure:MSK"
            Case ISDBT_MeasurementType.ISDBT_PH_NOISE
                idn = ":CONFigure:PHN"
            Case ISDBT_MeasurementType.ISDBT_SPURIOUS_EMISSIONS
                idn = ":CONFigure:SPR"
            Case Else
                Throw New InstrumentException("Invalid ISDBT Measurement Type", idn)
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>Sets the measurement mode</summary>
    ''' <param name="measurementMode">ISDBT_SINGLE_MODE:SINGLE, ISDBT_CONTINUOUS_MODE:CONT, ISDBT_AVG_MODE:AVERAGE  </param>
    ''' <remarks>
    ''' :SENSe:MEASure:MODE "SINGLE" | "CONT" | "AVERAGE" 
    '''Sets the measurement mode. The setting remains in effect until the power supply is turned 
    ''' off or a reset is executed using the preset command.
    ''' Preset condition: SINGLE 
    '''SINGLE: Single sweep mode 
    '''CONT: Continuous sweep mode 
    '''AVERage: Average mode 
    ''' </remarks>
    Public Overridable Sub ISDBT_SetMeasurementMode(ByVal measurementMode As ISDBT_MeasurementMode)
        Dim idn As String = String.Empty
        ' Only the three modes below are sent; any other value throws before the Write.
        Select Case measurementMode
            Case ISDBT_MeasurementMode.ISDBT_SINGLE_MODE
                idn = ":SENSe:MEASure:MODE " & """SINGLE"""
            Case ISDBT_MeasurementMode.ISDBT_CONTINUOUS_MODE
                idn = ":SENSe:MEASure:MODE " & """CONT"""
            Case ISDBT_MeasurementMode.ISDBT_AVG_MODE
                idn = ":SENSe:MEASure:MODE " & """AVERAGE"""
            Case Else
                Throw New InstrumentException("Invalid ISDBT Measurement Mode", idn)
        End Select

        Write(idn)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

#End Region

End Class
