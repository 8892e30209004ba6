' Drives a handheld instrument's ISDB-T, ISDB-T SFN, OTDR and PIM measurement functions by
' building text commands and sending them through the inherited Write, Read, Query and
' QueryInteger calls. Most setters write one command and then block the calling thread with
' Thread.Sleep (EMPIRICAL_DELAY, LONG_EMPIRICAL_DELAY or a fixed number of milliseconds) before
' returning. Getters query, split the reply on commas and convert fields by position. In the
' structured ISDB-T readers, a field of "***" leaves the matching result member unset. The PIM
' methods form a sequence: configure frequencies, DACs, power and mode, run PIM_MeasureSetup,
' trigger, poll PIM_IsMeasurementComplete, then read the results.
Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "CONSTANTS and ENUMS and STRUCTURES"

#End Region

#Region "ISDBT"

    ''' <summary>
    ''' Each of the three mask types maps to a quoted text argument; the doubled quotes in the
    ''' literals each produce one double-quote character. For example, ISDBT_BRAZIL_SUBCRITICAL
    ''' sends SENSe:MSK:MSKType "TYPE_BRAZIL_SUB_CRITICAL".
    ''' </summary>
    Public Overridable Sub ISDBT_SetBrazilMaskType(ByVal BrazilMaskType As Rendalor_HandHeld_SH.ISDBT_BrazilMaskType)
        Dim commandStr As String = String.Empty

        Select Case BrazilMaskType
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskType.ISDBT_BRAZIL_CRITICAL
                commandStr = "SENSe:MSK:MSKType " + """" + "TYPE_BRAZIL_CRITICAL" + """"
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskType.ISDBT_BRAZIL_SUBCRITICAL
                commandStr = "SENSe:MSK:MSKType " + """" + "TYPE_BRAZIL_SUB_CRITICAL" + """"
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskType.ISDBT_BRAZIL_NONCRITICAL
                commandStr = "SENSe:MSK:MSKType " + """" + "TYPE_BRAZIL_NON_CRITICAL" + """"
            Case Else
                ' Any other enum value throws before anything is written. commandStr is still
                ' String.Empty at this point, so the exception carries no command text.
                Throw New InstrumentException("Invalid ISDBT Brazil Mask Type", commandStr)
        End Select

        ' The EMPIRICAL_DELAY sleep makes the instrument wait that many milliseconds before the
        ' caller can send the next command. Most setters in this class follow the same
        ' write-then-sleep pattern.
        Write(commandStr)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The four filter choices map to the indices 0 to 3: BRAZIL_DEFAULT sends 0 and USER1 to USER3
    ''' send 1 to 3. An unlisted value throws without writing anything.
    ''' </summary>
    Public Overridable Sub ISDBT_SetBrazilMaskFilter(ByVal BrazilMaskFilter As Rendalor_HandHeld_SH.ISDBT_BrazilMaskFilter)
        Dim commandStr As String = String.Empty

        Select Case BrazilMaskFilter
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskFilter.BRAZIL_DEFAULT
                commandStr = "SENSe:MSK:FILTer 0"
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskFilter.BRAZIL_USER1
                commandStr = "SENSe:MSK:FILTer 1"
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskFilter.BRAZIL_USER2
                commandStr = "SENSe:MSK:FILTer 2"
            Case Rendalor_HandHeld_SH.ISDBT_BrazilMaskFilter.BRAZIL_USER3
                commandStr = "SENSe:MSK:FILTer 3"
            Case Else
                Throw New InstrumentException("Invalid ISDBT Brazil Mask Filter", commandStr)
        End Select

        Write(commandStr)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The count is appended as is, with no range check; for example, 16 sends
    ''' ":SENSe:AVERage:COUNt 16".
    ''' </summary>
    Public Overridable Sub ISDBT_SetAverageCount(ByVal averageCount As Integer)
        Write(":SENSe:AVERage:COUNt " & averageCount)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The offset is multiplied by 1000 before sending, so 1.5 goes out as 1500.
    ''' ISDBT_GetOffsetLevel divides the reply by 1000, so a value set here reads back in the
    ''' caller's units.
    ''' </summary>
    Public Overridable Sub ISDBT_SetOffsetLevel(ByVal offsetValue As Single)
        Dim tempValue As Single = offsetValue * 1000
        Write(":DEBug:LEVel:OFFSet " & tempValue)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The method polls the same :FETCh:BER? reply that ISDBT_GetBERAll parses and reads the lock
    ''' flag from field index 50, the 51st comma-separated value; 1 means locked. It returns True on
    ''' the first read of 1. If the flag is still not 1 on the read made when count is 60 (the 61st
    ''' read, after 60 one-second sleeps), it returns False. A reply with fewer than 51 fields, or a
    ''' non-numeric flag, throws from the indexing or CInt; nothing here catches it.
    ''' </summary>
    Public Overridable Function ISDBT_IsSyncStatusLocked() As Boolean
        Dim retValue As String = String.Empty
        Dim lockStatValue As Integer
        Dim splitData As String()
        Dim count As Integer = 0
        Do
            Query(":FETCh:BER?", retValue)
            splitData = Microsoft.VisualBasic.Split(retValue, ",")
            lockStatValue = CInt(splitData(50))
            If lockStatValue <> 1 AndAlso count >= 60 Then
                Return False
            End If
            Threading.Thread.Sleep(1000)
            count = count + 1
        Loop Until lockStatValue = 1
        Return True
    End Function

    ''' <summary>
    ''' The test is a case-insensitive substring match: after UCase, any reply that contains PASS
    ''' anywhere returns True, so "pass" and "PASSED" both count. A reply without it returns False.
    ''' </summary>
    Public Overridable Function ISDBT_IsSpectrumMaskPassed() As Boolean
        Dim retValue As String = String.Empty
        Dim searchVal As String = String.Empty
        Query(":FETCh:MSK:JUDGment?", retValue)
        searchVal = UCase(retValue)
        If InStr(searchVal, "PASS") > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The reply is read as "frequency,error": field 0 goes to frequencyInHz and field 1 to
    ''' frequencyErrorPPM. The Query call sits inside the Try, so a query failure, a short reply or
    ''' a bad number is rethrown as InstrumentException without the inner exception. If only the
    ''' second field fails, frequencyInHz has already been overwritten.
    ''' </summary>
    Public Overridable Sub ISDBT_GetPhaseNoiseFreqError(ByRef frequencyInHz As Decimal, ByRef frequencyErrorPPM As Decimal)
        Dim retValue As String = String.Empty

        Try
            Query(":FETCh:PHN:FREQuency:ERROR?", retValue)
            Dim splitData As String() = Split(retValue, ",")

            frequencyInHz = ConvertStringToDecimal(splitData(0))
            frequencyErrorPPM = ConvertStringToDecimal(splitData(1))
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse ISDBT_GetPHNFreqError reading", ":FETCh:PHN:FREQuency:ERROR?")
        End Try
    End Sub

    ''' <summary>
    ''' Val reads the leading numeric part and stops at the first character it cannot parse, so
    ''' "8.1MHz" gives 8.1 and non-numeric text gives 0 instead of throwing. The Query call is
    ''' outside the Try, so errors from Query reach the caller unwrapped.
    ''' </summary>
    Public Overridable Function ISDBT_GetMaskOccBW() As Double
        Dim modActualRead As String = String.Empty
        Dim modActual As Double
        Query(":FETCh:MSK:OBW?", modActualRead)

        Try
            modActual = Val(modActualRead.Trim())
        Catch ex As Exception
            Throw New InstrumentException("Invalid Bandwidth", ":FETCh:MSK:OBW?", ex)
        End Try

        Return modActual
    End Function

    ''' <summary>
    ''' The reply is consumed as triples of level, point and judgment, and each triple appends one
    ''' entry to each list, so the three lists grow in step. For example, "-3.2,5,PASS,-1.0,6,FAIL"
    ''' adds two entries to each list. The caller must pass existing lists; they are appended to,
    ''' not cleared. If the field count is not a multiple of 3, the last partial triple throws
    ''' IndexOutOfRangeException after the earlier triples have already been added.
    ''' </summary>
    Public Overridable Sub ISDBT_GetSpectrumMaskData(ByRef marginLevel As List(Of Double), ByRef marginPoint As List(Of Double), ByRef marginJudge As List(Of String))
        Dim retValue As String = String.Empty
        Query(":FETCh:MSK?", retValue)
        Dim splitData() As String = Split(retValue, ",")

        For dataIndex As Integer = 0 To UBound(splitData) Step 3
            marginLevel.Add(Val(splitData(dataIndex)))
            marginPoint.Add(Val(splitData(dataIndex + 1)))
            marginJudge.Add(splitData(dataIndex + 2))
        Next
    End Sub

    ''' <summary>
    ''' Any list passed as Nothing, or omitted, is created here so the loop can always Add. Because
    ''' the parameters are ByRef, a caller's Nothing variable receives the new list. The method
    ''' sleeps 2 s before querying and returns the raw reply string. Fields are read as triples of
    ''' frequency in MHz, level in dBm and level in dB, and CDbl failures are wrapped in
    ''' InstrumentException with the inner exception.
    ''' </summary>
    Public Overridable Function ISDBT_GetSpuriousData(Optional ByRef peakFrequency_MHz As List(Of Double) = Nothing, Optional ByRef peakLevel_dBm As List(Of Double) = Nothing, Optional ByRef peakLevel_dB As List(Of Double) = Nothing) As String
        Dim retStr As String = String.Empty
        Dim index As Integer
        Dim numberOfPeaks As Integer
        Dim lineData() As String

        If peakFrequency_MHz Is Nothing Then peakFrequency_MHz = New List(Of Double)
        If peakLevel_dBm Is Nothing Then peakLevel_dBm = New List(Of Double)
        If peakLevel_dB Is Nothing Then peakLevel_dB = New List(Of Double)

        Try
            Threading.Thread.Sleep(2000)
            Query("FETCh:SPR?", retStr)
            lineData = Split(retStr, ",")

            For index = 0 To UBound(lineData) Step 3
                peakFrequency_MHz.Add(CDbl(lineData(index)))
                peakLevel_dBm.Add(CDbl(lineData(index + 1)))
                peakLevel_dB.Add(CDbl(lineData(index + 2)))
                numberOfPeaks = numberOfPeaks + 1
            Next
        Catch e As Exception
            Throw New InstrumentException("Error while parsing spurious data", "FETCh:SPR?", e)
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' This uses the same Val parsing as ISDBT_GetMaskOccBW, so unparsable text yields 0. The
    ''' Double from Val is converted to Decimal on assignment.
    ''' </summary>
    Public Overridable Function ISDBT_GetMERFreqError() As Decimal
        Dim modActualRead As String = String.Empty
        Dim modActual As Decimal

        Query(":FETCh:MER:FREQuency:ERROR?", modActualRead)

        Try
            modActual = Val(modActualRead.Trim())
        Catch ex As Exception
            Throw New InstrumentException("Invalid Frequency Error", ":FETCh:MER:FREQuency:ERROR?", ex)
        End Try

        Return modActual
    End Function

    ''' <summary>
    ''' Each layer occupies a block of nine fields, starting at 0 for layer A, 9 for layer B and 18
    ''' for layer C. Within a block, offsets 0, 2, 4 and 8 hold the before-Viterbi BER, before-RS
    ''' BER, PER and MER; for example, layer B MER is field 9 + 8 = 17. A field of "***" leaves that
    ''' member at its initial value. A reply with fewer than 27 fields throws inside the Try and is
    ''' rethrown as InstrumentException.
    ''' </summary>
    Public Overridable Function ISDBT_GetBERAll() As Rendalor_HandHeld_SH.ISDBT_BER
        Dim ber As New Rendalor_HandHeld_SH.ISDBT_BER
        Dim response As String = String.Empty

        Query(":FETCh:BER?", response)

        Dim splitData() As String = Split(response, ",")

        Try
            If splitData(0) <> "***" Then
                ber.layerABeforeViterbiBER = CDbl(splitData(0))
            End If

            If splitData(2) <> "***" Then
                ber.layerABeforeRSBER = CDbl(splitData(2))
            End If

            If splitData(4) <> "***" Then
                ber.layerAPERBER = CDbl(splitData(4))
            End If

            If splitData(8) <> "***" Then
                ber.layerAMER = CDbl(splitData(8))
            End If

            If splitData(9) <> "***" Then
                ber.layerBBeforeViterbiBER = CDbl(splitData(9))
            End If

            If splitData(11) <> "***" Then
                ber.layerBBeforeRSBER = CDbl(splitData(11))
            End If

            If splitData(13) <> "***" Then
                ber.layerBPERBER = CDbl(splitData(13))
            End If

            If splitData(17) <> "***" Then
                ber.layerBMER = CDbl(splitData(17))
            End If

            If splitData(18) <> "***" Then
                ber.layerCBeforeViterbiBER = CDbl(splitData(18))
            End If

            If splitData(20) <> "***" Then
                ber.layerCBeforeRSBER = CDbl(splitData(20))
            End If

            If splitData(22) <> "***" Then
                ber.layerCPERBER = CDbl(splitData(22))
            End If

            If splitData(26) <> "***" Then
                ber.layerCMER = CDbl(splitData(26))
            End If

        Catch ex As Exception
            Throw New InstrumentException("Invalid BER response", ":FETCh:BER?", ex)
        End Try

        Return ber
    End Function

    ''' <summary>
    ''' The argument ALL is sent quoted. Fields 0 to 3 hold channel power in dBm, voltage in dBµV,
    ''' open voltage in dBµV emf and field strength. A "***" field is skipped, and a short or
    ''' non-numeric reply is wrapped in InstrumentException.
    ''' </summary>
    Public Overridable Function ISDBT_GetPowerAll() As Rendalor_HandHeld_SH.ISDBT_Power_All
        Dim response As String = String.Empty
        Dim POW As New Rendalor_HandHeld_SH.ISDBT_Power_All

        Query(":FETCh:FIELd? ""ALL""", response)

        Dim splitData() As String = Split(response, ",")

        Try
            If splitData(0) <> "***" Then
                POW.channelPower_dBm = CDbl(splitData(0))
            End If

            If splitData(1) <> "***" Then
                POW.voltage_dBuV = CDbl(splitData(1))
            End If

            If splitData(2) <> "***" Then
                POW.openVoltage_dBuVemf = CDbl(splitData(2))
            End If

            If splitData(3) <> "***" Then
                POW.fieldStrength = CDbl(splitData(3))
            End If

        Catch ex As Exception
            Throw New InstrumentException("Invalid power response", ":FETCh:FIELd? ""ALL""", ex)
        End Try

        Return POW
    End Function

    ''' <summary>
    ''' Fields 0 to 5 fill the 1k, 2k, 4k, 10k and 100k phase-noise members and then the integral
    ''' member, in that order. "***" leaves a member unset.
    ''' </summary>
    Public Overridable Function ISDBT_GetPhaseNoiseData() As Rendalor_HandHeld_SH.ISDBT_PhaseNoise
        Dim phaseNoise As New Rendalor_HandHeld_SH.ISDBT_PhaseNoise
        Dim response As String = String.Empty

        Query(":FETCh:PHN?", response)

        Dim splitData() As String = Split(response, ",")

        Try
            If splitData(0) <> "***" Then
                phaseNoise.phaseNoise_1k = CDbl(splitData(0))
            End If

            If splitData(1) <> "***" Then
                phaseNoise.phaseNoise_2k = CDbl(splitData(1))
            End If

            If splitData(2) <> "***" Then
                phaseNoise.phaseNoise_4k = CDbl(splitData(2))
            End If

            If splitData(3) <> "***" Then
                phaseNoise.phaseNoise_10k = CDbl(splitData(3))
            End If

            If splitData(4) <> "***" Then
                phaseNoise.phaseNoise_100k = CDbl(splitData(4))
            End If

            If splitData(5) <> "***" Then
                phaseNoise.phaseNoise_Integral_100to6M = CDbl(splitData(5))
            End If
        Catch ex As Exception
            Throw New InstrumentException("Invalid phase noise response", ":FETCh:PHN?", ex)
        End Try

        Return phaseNoise
    End Function

    ''' <summary>
    ''' This is the inverse of ISDBT_SetOffsetLevel: a reply of 1500 returns 1.5. Convert.ToSingle
    ''' throws FormatException on an empty or non-numeric reply, and that exception is not wrapped
    ''' here.
    ''' </summary>
    Public Overridable Function ISDBT_GetOffsetLevel() As Single
        Dim retValue As String = String.Empty
        Query("DEBug:LEVel:OFFSet?", retValue)
        Dim offsetLevel As Single = (Convert.ToSingle(retValue)) / 1000
        Return CSng(offsetLevel)
    End Function

#End Region

#Region "ISDBTSFN"

    ''' <summary>
    ''' Sends the same command with the same ×1000 scaling as ISDBT_SetOffsetLevel, so
    ''' ISDBTSFN_GetOffsetLevel reads it back in the caller's units.
    ''' </summary>
    Public Overridable Sub ISDBTSFN_SetOffsetLevel(ByVal offsetValue As Single)
        Dim tempValue As Single = offsetValue * 1000
        Write(":DEBug:LEVel:OFFSet " & tempValue)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The field order here differs from ISDBT_GetPowerAll: field strength comes first, then
    ''' channel power, voltage and open voltage. Swapping the two parsers would misassign every
    ''' value.
    ''' </summary>
    Public Overridable Function ISDBTSFN_GetChannelPower() As Rendalor_HandHeld_SH.ISDBTSFN_Channel_Power
        Dim response As String = String.Empty
        Dim power As New Rendalor_HandHeld_SH.ISDBTSFN_Channel_Power

        Query(":FETCh:MER? ""CH_PWR""", response)

        Dim splitData() As String = Split(response, ",")

        Try
            If splitData(0) <> "***" Then
                power.fieldStrength = CDbl(splitData(0))
            End If

            If splitData(1) <> "***" Then
                power.channelPower_dBm = CDbl(splitData(1))
            End If

            If splitData(2) <> "***" Then
                power.voltage_dBuV = CDbl(splitData(2))
            End If

            If splitData(3) <> "***" Then
                power.openVoltage_dBuVemf = CDbl(splitData(3))
            End If
        Catch ex As Exception
            Throw New InstrumentException("Invalid channel power response", ":FETCh:MER? ""CH_PWR""", ex)
        End Try

        Return power
    End Function

    ''' <summary>
    ''' Divides the reply by 1000, mirroring the ×1000 in ISDBTSFN_SetOffsetLevel.
    ''' </summary>
    Public Overridable Function ISDBTSFN_GetOffsetLevel() As Single
        Dim retValue As String = String.Empty
        Query("DEBug:LEVel:OFFSet?", retValue)
        Dim offsetLevel As Single = (Convert.ToSingle(retValue)) / 1000
        Return CSng(offsetLevel)
    End Function

#End Region

#Region "OTDR"
    ''' <summary>
    ''' The self-test reply comes back unparsed through response, followed by a 1 s sleep. The
    ''' Boolean carries no test result: it is True whenever Query returns normally, and failures
    ''' surface only as exceptions from Query.
    ''' </summary>
    Public Overridable Function OTDR_SelfTest(ByRef response As String) As Boolean
        Query("OTDR:SELFTEST?", response)
        System.Threading.Thread.Sleep(1000)
        Return True
    End Function

    ''' <summary>
    ''' Like the other OTDR getters below, this passes the raw reply text back through response and
    ''' returns True once Query returns.
    ''' </summary>
    Public Overridable Function OTDR_GetModuleID(ByRef response As String) As Boolean
        Query("OTDR:ID?", response)
        Return True
    End Function

    Public Overridable Function OTDR_GetModuleSN(ByRef response As String) As Boolean
        Query("OTDR:SERial?", response)
        Return True
    End Function

    Public Overridable Function OTDR_GetFPGAVersion(ByRef response As String) As Boolean
        Query("OTDR:FPGA?", response)
        Return True
    End Function

    Public Overridable Function OTDR_GetUnitROMVersion(ByRef response As String) As Boolean
        Query("OTDR:UNITROM?", response)
        Return True
    End Function

    ''' <summary>
    ''' The 20 s sleep blocks the calling thread after the command is sent, so this call returns
    ''' only after that wait.
    ''' </summary>
    Public Overridable Sub OTDR_InitiateMeasurement()
        Write("CONFigure:AVERAGE")
        System.Threading.Thread.Sleep(20000)
    End Sub

#End Region

#Region "PIM"

    ''' <summary>
    ''' CInt sends the enum member's numeric value; for example, a member valued 1 sends
    ''' "CONFigure:PIManalyzer:FX:ENABle 1". A 2 s sleep follows.
    ''' </summary>
    Public Overridable Sub PIM_SetTxState(ByVal state As Rendalor_HandHeld_SH.PIMTxState)
        Me.Write("CONFigure:PIManalyzer:FX:ENABle " & CInt(state))
        Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Only ON sends 1; every other State member sends 0.
    ''' </summary>
    Public Overridable Sub PIM_SetTxPllState(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.ON Then
            Me.Write("CONFigure:PIManalyzer:FX:PLL 1")
        Else
            Me.Write("CONFigure:PIManalyzer:FX:PLL 0")
        End If
        Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Uses the same ON-to-1, otherwise-0 mapping. It waits 1 s afterwards, and PIM_Get2PortState
    ''' reads the setting back.
    ''' </summary>
    Public Overridable Sub PIM_Set2PortState(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.ON Then
            Me.Write("SENSe:PIManalyzer:TWOPort:STATe 1")
        Else
            Me.Write("SENSe:PIManalyzer:TWOPort:STATe 0")
        End If
        System.Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Only a trimmed reply of exactly "1" or "0" is recognised. Anything else throws inside the
    ''' Try and is caught by its own Catch, as is any Query failure, so False can mean either off or
    ''' no valid answer.
    ''' </summary>
    Public Overridable Function PIM_Get2PortState() As Boolean
        Dim response As String = String.Empty
        Try
            Me.Query("SENSe:PIManalyzer:TWOPort:STATe?", response)
            If response.Trim() = "1" Then
                Return True
            ElseIf response.Trim() = "0" Then
                Return False
            Else
                Throw New InstrumentException("Invalid response from PIM_Get2PortState")
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The DAC value is sent as integer text with no range check; PIM_SetF2Dac and
    ''' PIM_SetReferenceDac follow the same pattern.
    ''' </summary>
    Public Overridable Sub PIM_SetF1Dac(ByVal dac As Integer)
        Me.Write("CONFigure:PIManalyzer:F1:DAC " & dac.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub PIM_SetF2Dac(ByVal dac As Integer)
        Me.Write("CONFigure:PIManalyzer:F2:DAC " & dac.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' This sets F1 under the CONFigure branch. PIM_SetAnalyzerF1Frequency writes a separate
    ''' SENSe-branch F1 setting, so setting one leaves the other unchanged.
    ''' </summary>
    Public Overridable Sub PIM_SetF1Frequency(ByVal frequency As Double)
        Me.Write("CONFigure:PIManalyzer:F1:FREQuency " & frequency.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub PIM_SetF2Frequency(ByVal frequency As Double)
        Me.Write("CONFigure:PIManalyzer:F2:FREQuency " & frequency.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' The SENSe-branch F1 frequency is read back by PIM_GetAnalyzerF1Frequency; the F2 pair below
    ''' works the same way.
    ''' </summary>
    Public Overridable Sub PIM_SetAnalyzerF1Frequency(ByVal frequency As Double)
        Me.Write("SENSe:PIManalyzer:FREQuency:F1 " & frequency.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub PIM_SetAnalyzerF2Frequency(ByVal frequency As Double)
        Me.Write("SENSe:PIManalyzer:FREQuency:F2 " & frequency.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    Public Overridable Sub PIM_SetReferenceDac(ByVal dac As Integer)
        Me.Write("CONFigure:PIManalyzer:REFErence:DAC " & dac.ToString)
        System.Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Both temperatures go out as one comma-separated pair with F1 first; for example, 25 and 27
    ''' send "SENSe:PIManalyzer:TEMPerature 25,27". No delay follows, unlike most setters here.
    ''' PIM_GetCalTemperature reads the values back one sensor at a time.
    ''' </summary>
    Public Overridable Sub PIM_SetCalibrationTemperature(ByVal f1Temp As Integer, ByVal f2Temp As Integer)
        Me.Write("SENSe:PIManalyzer:TEMPerature " & f1Temp.ToString & "," & f2Temp.ToString)
    End Sub

    ''' <summary>
    ''' Burst duration, output power, IM order, LO power and the IF DAC all wait
    ''' LONG_EMPIRICAL_DELAY after writing, rather than the shorter fixed waits used by the
    ''' frequency and DAC setters.
    ''' </summary>
    Public Overridable Sub PIM_SetBurstDuration(ByVal duration As Integer)
        Me.Write("SENSe:PIManalyzer:TEST:DURation " & duration.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SetOutputPower(ByVal power As Double)
        Me.Write("SENSe:PIManalyzer:OUTPut:POWer " & power.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub PIM_SetIMOrder(ByVal imOrder As Integer)
        Me.Write("SENSe:PIManalyzer:IMD:ORDer " & imOrder.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sends the setup command and waits 2 s; PIM_TriggerMeasurement comes after this in the
    ''' measurement sequence.
    ''' </summary>
    Public Overridable Sub PIM_MeasureSetup()
        Me.Write("CONFigure:PIManalyzer:SETup")
        System.Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' The mode text is sent verbatim, with no validation, and followed by a 5 s wait.
    ''' PIM_GetMeasurementMode returns the reply untrimmed.
    ''' </summary>
    Public Overridable Sub PIM_SetMeasurementMode(ByVal mode As String)
        Me.Write("PIManalyzer:MODe " & mode)
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Function PIM_GetMeasurementMode() As String
        Dim retStr As String = String.Empty
        Me.Query("PIManalyzer:MODe?", retStr)
        Return retStr
    End Function

    ''' <summary>
    ''' Neither trigger nor stop sleeps, so control returns at once. PIM_IsMeasurementComplete can
    ''' then be polled before calling PIM_ReadResults.
    ''' </summary>
    Public Overridable Sub PIM_TriggerMeasurement()
        Me.Write("INITiate:PIManalyzer:MEASure 1")
    End Sub

    Public Overridable Sub PIM_StopMeasurement()
        Me.Write("INITiate:PIManalyzer:MEASure 0")
    End Sub

    ''' <summary>
    ''' The argument is the State member's name with its first character removed; for example, a
    ''' member named ON would send "N".
    ''' </summary>
    Public Overridable Sub PIM_SetAutorangeState(ByVal state As InstrumentObject.State)
        Me.Write("SENSe:PIManalyzer:AUTORANGe " & state.ToString().Remove(0, 1))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)         ' Autorange takes some amount of time depending on the input (analyzer takes approximately 600ms to range down one increment)
    End Sub

    ''' <summary>
    ''' This uses a separate Write and Read instead of Query. The reply is read as "reference,test",
    ''' with field 0 going to refChannel and field 1 to testChannel. Parse failures are rethrown
    ''' without the inner exception, and refChannel may already be set if only the second field
    ''' fails.
    ''' </summary>
    Public Overridable Sub PIM_ReadIntegrator(ByRef refChannel As Double, ByRef testChannel As Double)
        Dim retStr As String = String.Empty
        Me.Write("SENSe:PIManalyzer:INTEgrator:READing:TWO:CHANnel?")
        Me.Read(retStr)
        Try
            Dim sepStr() As String = Split(retStr, ",")
            refChannel = CDbl(sepStr(0))
            testChannel = CDbl(sepStr(1))
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse PimIntegratorReadingTwoChannel reading")
        End Try
    End Sub

    ''' <summary>
    ''' The reply order is dBc first and dBm second, the reverse of the parameter order. The -999
    ''' default applies only when pimdBc is omitted, in which case the parsed dBc value is
    ''' discarded. If dBm parsing fails, pimdBc has already been overwritten.
    ''' </summary>
    Public Overridable Sub PIM_ReadResults(ByRef pimdBm As Double, Optional ByRef pimdBc As Double = -999)
        Dim retStr As String = String.Empty
        Me.Write("PIManalyzer:MEASure:VALue?")
        Me.Read(retStr)
        Try
            Dim sepStr() As String = Split(retStr, ",")
            pimdBc = CDbl(sepStr(0))
            pimdBm = CDbl(sepStr(1))
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse PimMeasureValue reading")
        End Try
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 throws FormatException on a non-integer reply, and this getter does not wrap
    ''' it; the other single-value PIM getters below behave the same way.
    ''' </summary>
    Public Overridable Function PIM_GetReferenceDac() As Integer
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:REFErence:DAC?", retStr)
        Return Convert.ToInt32(retStr)
    End Function

    ''' <summary>
    ''' The sensor number follows after a space; for example, sensor 2 sends
    ''' "SENSe:PIManalyzer:TEMPerature? 2".
    ''' </summary>
    Public Overridable Function PIM_GetCalTemperature(ByVal sensor As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:TEMPerature?" & " " & sensor.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetSensorTemperature(ByVal sensor As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:TEMPerature:SENSor?" & " " & sensor.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    ''' <summary>
    ''' The channel number is appended directly after the question mark with no space; for example,
    ''' channel 1 sends "...SINGle:CHANnel?1".
    ''' </summary>
    Public Overridable Function PIM_GetIntegratorChannel(ByVal channel As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:INTEgrator:READing:SINGle:CHANnel?" & channel.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetBurstDuration() As Integer
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:TEST:DURation?", retStr)
        Return Convert.ToInt32(retStr)
    End Function

    Public Overridable Function PIM_GetOutputPower() As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:OUTPut:POWer?", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetIMOrder() As Integer
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:IMD:ORDer?", retStr)
        Return Convert.ToInt32(retStr)
    End Function

    Public Overridable Function PIM_GetAnalyzerF1Frequency() As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:FREQuency:F1?", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetAnalyzerF2Frequency() As Double
        Dim retStr As String = String.Empty
        Me.Query("SENSe:PIManalyzer:FREQuency:F2?", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    ''' <summary>
    ''' Only a trimmed status of "0" counts as complete. Any other reply, including an empty one,
    ''' returns False, so a polling caller keeps waiting.
    ''' </summary>
    Public Overridable Function PIM_IsMeasurementComplete() As Boolean
        Dim retStr As String = String.Empty
        Me.Query("PIManalyzer:MEASure:STATus?", retStr)
        If retStr.Trim() = "0" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The LO index and power are sent as one comma-separated pair, for example
    ''' "CONFigure:PIManalyzer:LOPOWer 1,-10", followed by LONG_EMPIRICAL_DELAY.
    ''' </summary>
    Public Overridable Sub PIM_SetLoPower(ByVal lo As Integer, ByVal power As Double)
        Me.Write("CONFigure:PIManalyzer:LOPOWer " & lo.ToString & "," & power.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' calData is appended verbatim, so the caller must supply it already in the instrument's
    ''' format. A 5 s wait follows, as it does for the other two calibration downloads.
    ''' </summary>
    Public Overridable Sub PIM_DownloadTxFlatnessCal(ByVal calData As String)
        Me.Write("DEBug:PIManalyzer:LOAD:TXFReqcal " & calData)
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Sub PIM_DownloadRxFlatnessCal(ByVal calData As String)
        Me.Write("DEBug:PIManalyzer:LOAD:RXFReqcal " & calData)
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Sub PIM_DownloadTxPowerVdacCal(ByVal calData As String)
        Me.Write("DEBug:PIManalyzer:LOAD:TXDac " & calData)
        System.Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' The calibration index follows after a space. PIM_GetRxFlatnessCal and PIM_GetTxPowerVdacCal
    ''' read their tables point by point in the same way.
    ''' </summary>
    Public Overridable Function PIM_GetTxFlatnessCal(ByVal index As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:TXCal:FREQ?" & " " & index.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetRxFlatnessCal(ByVal index As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:RXCal:FREQ?" & " " & index.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_GetTxPowerVdacCal(ByVal index As Integer) As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:TXCal:DAC?" & " " & index.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_MeasureTestChannelRawPower() As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:MEASure:TESTchnl:RAWpwr", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_MeasureTestChannelCalPower() As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:MEASure:TESTchnl:CALpwr", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    Public Overridable Function PIM_MeasureRefChannelRawPower() As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:MEASure:REFRchnl:RAWpwr", retStr)
        Return Convert.ToDouble(retStr)
    End Function

    ''' <summary>
    ''' QueryInteger fills response. Only exactly 1 returns True; 0 or any other integer returns
    ''' False.
    ''' </summary>
    Public Overridable Function PIM_IsLockedToExtRef() As Boolean
        Dim response As Integer
        Me.QueryInteger("DEBug:PIManalyzer:EXTRef?", response)
        If response = 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The frequency is sent after a space as the measurement argument, and the numeric reply is
    ''' returned as a Double.
    ''' </summary>
    Public Overridable Function PIM_MeasureReceiverFrequency(ByVal frequency As Double) As Double
        Dim retStr As String = String.Empty
        Me.Query("DEBug:PIManalyzer:RX:MEASure " & frequency.ToString, retStr)
        Return Convert.ToDouble(retStr)
    End Function

    ''' <summary>
    ''' Sets the test-channel IF DAC and waits LONG_EMPIRICAL_DELAY, matching the other
    ''' long-settling setters.
    ''' </summary>
    Public Overridable Sub PIM_SetTestChannelIfDac(ByVal dac As Integer)
        Me.Write("DEBug:PIManalyzer:TEST:IFDAcpot " & dac.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

#End Region


End Class
