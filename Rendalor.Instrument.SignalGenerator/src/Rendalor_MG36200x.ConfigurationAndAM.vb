Option Strict Off
Imports System.Threading
Imports Rendalor.Instrument
Imports System.Collections.Generic
Imports System.Security.Permissions

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator

#Region "Enums"



#End Region

#Region "Classes"

#End Region

#Region "Public Methods"

#Region "Diagnostic Methods"

#Region "Set Methods"

#Region "Diagnostic Commands"

    ''' <summary>
    ''' This method will translate the DDC_DSA String name to their Hex value for use on 
    ''' the SIGG DDC_DSA Sensor list
    ''' </summary>
    ''' <param name="digSA"></param>
    ''' <returns>decimal</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetDDCDSA(ByVal digSA As DDC_DSA_ModuleRegister) As Decimal
        Dim pin As String = "DIAGnostic:DEbug:"
        Dim resp As String = String.Empty
        Dim value As Decimal

        ' Only DDC_DSA1 and DDC_DSA2 are handled. Any other value falls out of the Select, and
        ' the function returns the Decimal default, 0.
        Select Case digSA
            Case DDC_DSA_ModuleRegister.DDC_DSA1
                resp = GetDebugRegister(HWComp.MISCellaneous, "#H0180")
                value = ConvertHex(resp)
                ' Decimal division keeps the fraction. A converted value of 41 gives 10.25
                ' here and 20.5 in the DSA2 branch.
                Return value / 4
            Case DDC_DSA_ModuleRegister.DDC_DSA2
                resp = GetDebugRegister(HWComp.MISCellaneous, "#H0184")
                value = ConvertHex(resp)
                Return value / 2
        End Select
    End Function


#End Region

#End Region

#Region "Configuration Methods"

#Region "Set Methods"

    ''' <summary>
    ''' This method will set the language type to either NATIVE or SCPI.
    ''' When the language type is set to SCPI the ListClear command is sent after this command
    ''' is executed.
    ''' </summary>
    ''' <param name="languageType">The requested language</param>
    ''' <remarks>The language type set by the user is nonvolatile.  It WILL persist through a power cycle.</remarks>
    Public Overridable Sub SetLanguageType(ByVal languageType As LanguageType)
        Dim cmdStr As String = ""
        Select Case languageType
            Case Rendalor_MG36200x.LanguageType.SCPI
                ' SCPI is sent as a quoted string and NATIVE as a bare word. The SCPI text
                ' sent is SYST:LANG "SCPI".
                cmdStr = "SYST:LANG " & Chr(34) & "SCPI" & Chr(34)
            Case Rendalor_MG36200x.LanguageType.NATIVE
                cmdStr = "SYST:LANG " & "NATIVE"
            Case Else
        End Select
        Write(cmdStr)
        ' Plain Write with no OPC wait. The fixed 1000 ms pause is the only gap before the
        ' caller's next command.
        Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' This method will set the RF blanking mode (ON, OFF).  When the RF blanking mode
    ''' is ON the RF output is shut off.
    ''' </summary>
    ''' <param name="state">OFF (0) or ON (1)</param>
    Public Overridable Sub SetRFBlankingState(ByVal state As State)
        WriteOPC(":OUTPut:BLANking:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' This method will set the Trigger Source to BUS, Immediate, or External
    ''' </summary>
    ''' <param name="triggerSource">The requested Trigger Source</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTriggerSource(ByVal triggerSource As TriggerSource)
        WriteOPC(":TRIGger:SOURce " & triggerSource.ToString, 60)
    End Sub

    ''' <summary>
    ''' This method will set the Trigger Mode Sweep or Point
    ''' </summary>
    ''' <param name="triggerMode">The requested Trigger Mode</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTriggerMode(ByVal triggerMode As TriggerMode)
        WriteOPC(":TRIGger:MODE " & triggerMode.ToString, 60)
    End Sub

#End Region

#Region "Get Methods"

#Region "Status Commands" 'Commands returning a boolean value, multiple properties

    ''' <summary>
    ''' This method will set the ALC Mode on the signal generator.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetALCMode(ByVal alcMode As ALCMode)
        WriteOPC(":SOURce:POWer:ALC:SOURce " & alcMode.ToString, 60)
    End Sub

    Public Overridable Sub SetCWFreq(ByVal frequency As Decimal, ByVal unit As FrequencyUnit)
        ' The number is written with a decimal point whatever the culture. Parsing in the Get
        ' methods follows the current culture.
        WriteOPC(":SOURce:FREQuency:CW " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
    End Sub

    Public Overridable Sub SetCWFreqNoOPC(ByVal frequency As Decimal, ByVal unit As FrequencyUnit)
        ' Returns without waiting for completion. Poll IsOperationComplete before relying on
        ' the new frequency.
        Write(":SOURce:FREQuency:CW " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString)
    End Sub

    Public Overridable Sub SetStartFreq(ByVal frequency As Decimal, ByVal unit As FrequencyUnit)
        WriteOPC(":SOURce:FREQuency:STARt " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
    End Sub

    Public Overridable Sub SetStopFreq(ByVal frequency As Decimal, ByVal unit As FrequencyUnit)
        WriteOPC(":SOURce:FREQuency:STOP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
    End Sub

    Public Overridable Sub SetStartStopSweepFreqs(ByVal StartFrequency As Decimal, ByVal StartFreqUnits As InstrumentObject.FrequencyUnit, _
                                                  ByVal StopFrequency As Decimal, ByVal StopFreqUnits As InstrumentObject.FrequencyUnit)
        ' Start is written and completed before stop is sent. If the stop write fails, the new
        ' start value is already applied.
        SetStartFreq(StartFrequency, StartFreqUnits)
        SetStopFreq(StopFrequency, StopFreqUnits)
    End Sub

    Public Overridable Sub SetDwellTime(ByVal dwellTime As Decimal, ByVal unit As DwellTimeUnits)
        ' Plain Write with no OPC wait, unlike the frequency setters.
        Write(":SOURce:SWEep1:DWELl " & dwellTime.ToString & " " & unit.ToString)
    End Sub

    Public Function IsOperationComplete() As Boolean
        Dim opcResp As Boolean
        ' *OPC? is the IEEE 488.2 query that answers 1 once all pending operations are
        ' complete. opcResp starts False, and the method returns whatever QueryBoolean leaves
        ' in it.
        QueryBoolean("*OPC?", opcResp)
        Return opcResp
    End Function

#End Region


#Region "Configuration Commands" 'Get configs, so does not return true/false values

    ''' <summary>
    ''' This method will return the Language Type on the signal generator.  Supported language types are:
    ''' Native and SCPI
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetLanguageType() As LanguageType
        Dim resp As String = String.Empty

        Query("SYST:LANG?", resp)
        ' Substring tests, so quotes or line endings around the name are tolerated. SCPI is
        ' tested first. A reply containing neither name throws.
        If resp.Contains("SCPI") Then
            Return LanguageType.SCPI
        ElseIf resp.Contains("NATIVE") Then
            Return LanguageType.NATIVE
        Else
            Throw New InstrumentException("Invalid response received from 'GetLanguageType' method (Response = " _
                                          & resp & ")", "SYST:LANG?")
        End If
    End Function

    ''' <summary>
    ''' Returns the RF Blanking Mode state, "ON" or "OFF".
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetRFBlankingState() As State
        Dim resp As String = String.Empty

        Query(":OUTPut:BLANking:STATe?", resp)

        ' Exact match after ToUpper, with no Trim. Any extra characters around ON or OFF lead
        ' to the exception.
        Select Case resp.ToUpper
            Case "ON"
                Return State._ON
            Case "OFF"
                Return State._OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetRFBlankingState' method (Response = " _
                                              & resp & ")", ":OUTPut:BLANking:STATe?")
        End Select
    End Function

    Public Overridable Function GetCWFreq() As Decimal
        Dim resp As String = String.Empty, testResp As Decimal

        Query(":SOURce:FREQuency:CW?", resp)

        'Querying ":SOURce:FREQuency:CW?" returns an extra ":" at the start. Remove this before parsing the value to decimal
        resp = resp.Replace(":", "")

        ' Replace drops every colon in the reply, not only a leading one. The default
        ' Decimal.TryParse accepts a sign, a decimal point and thousands separators but not an
        ' exponent, so a reply such as 2.5E9 is not parsed. Any unparsable reply returns 0 and
        ' never raises an exception, so a caller cannot tell a failed read from a real 0.
        If Decimal.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Decimal.Zero
    End Function

    Public Overridable Function GetStartFreq() As Decimal
        Dim resp As String = String.Empty, testResp As Decimal

        Query(":SOURce:FREQuency:STARt?", resp)

        'Querying ":SOURce:FREQuency:STARt?" returns an extra ":" at the start. Remove this before parsing the value to decimal
        resp = resp.Replace(":", "")

        ' Same parse rules as GetCWFreq: all colons removed, no exponent form, 0 on any
        ' failure.
        If Decimal.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Decimal.Zero
    End Function


    Public Overridable Function GetStopFreq() As Decimal
        Dim resp As String = String.Empty, testResp As Decimal

        Query(":SOURce:FREQuency:STOP?", resp)

        'Querying ":SOURce:FREQuency:STOP?" returns an extra ":" at the start. Remove this before parsing the value to decimal
        resp = resp.Replace(":", "")

        ' Same parse rules as GetCWFreq: all colons removed, no exponent form, 0 on any
        ' failure.
        If Decimal.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Decimal.Zero
    End Function

    Public Overridable Function GetDwellTime() As Decimal
        Dim resp As String = String.Empty, testResp As Decimal

        Query(":SOURce:SWEep1:DWELl?", resp)

        ' No colon removal here; otherwise the GetCWFreq rules apply, and a failed parse
        ' returns 0.
        If Decimal.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Decimal.Zero
    End Function

    Public Overridable Function GetPower() As Double
        Dim resp As String = String.Empty, testResp As Double

        Query(":SOURce:POWer:LEVel:IMMediate:AMPLitude?", resp)

        ' Double.TryParse does accept exponent notation. NaN marks a failed parse. Test for it
        ' with Double.IsNaN, since NaN compares unequal to every value, itself included.
        If Double.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Double.NaN
    End Function

    ''' <summary>
    ''' This method will return the Trigger Source on the signal generator.  Supported trigger source types are:
    ''' BUS, Immediate and External
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetTriggerSource() As TriggerSource
        Dim resp As String = String.Empty

        Query(":TRIGger:SOURce?", resp)

        Select Case resp.ToUpper
            Case "BUS"
                Return TriggerSource.BUS
            Case "IMMEDIATE"
                Return TriggerSource.IMMediate
            Case "EXTERNAL"
                Return TriggerSource.EXTernal
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetTriggerSource' method (Response = " _
                                               & resp & ")", ":TRIGger:SOURce?")
        End Select
    End Function

    ''' <summary>
    ''' This method will return the Trigger Mode on the signal generator.  Supported trigger Modes types are:
    ''' SWEEP and POINT
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetTriggerMode() As TriggerMode
        Dim resp As String = String.Empty

        Query(":TRIGger:MODE?", resp)

        Select Case resp.ToUpper
            Case "SWEEP"
                Return TriggerMode.Sweep
            Case "POINT"
                Return TriggerMode.Point
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetTriggerMode' method (Response = " _
                                               & resp & ")", ":TRIGger:MODE?")
        End Select
    End Function

    ''' <summary>
    ''' This method will return the ALC Mode on the signal generator.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetALCMode() As ALCMode
        Dim resp As String = String.Empty

        Query(":SOURce:POWer:ALC:SOURce?", resp)
        '":SOURce:POWer:ALC:SOURce?" sometimes returns with extra chars, sometimes without. So trimming it.

        resp = resp.Trim()
        resp = resp.Replace(vbCr, "")
        resp = resp.Replace(vbLf, "")

        ' Each case asks whether the mode name contains the reply, so short forms match: "INT"
        ' gives INTernal, "PMET" gives PMETer, "FIX" gives FIXed. The first matching case
        ' wins, so "DIODE" stops at DIODe before DIODe1 is tried. Keep each shorter name above
        ' its numbered forms. The test is case-sensitive with no ToUpper, so a lower-case
        ' reply reaches the exception.
        Select Case True
            ' An empty reply is contained in every string, so an empty response returns
            ' INTernal instead of throwing.
            Case "INTERNAL".Contains(resp)
                Return ALCMode.INTernal
            Case "DIODE".Contains(resp)
                Return ALCMode.DIODe
            Case "DIODE1".Contains(resp)
                Return ALCMode.DIODe1
            Case "DIODE2".Contains(resp)
                Return ALCMode.DIODe2
            Case "PMETER".Contains(resp)
                Return ALCMode.PMETer
            Case "PMETER1".Contains(resp)
                Return ALCMode.PMETer1
            Case "PMETER2".Contains(resp)
                Return ALCMode.PMETer2
            Case "FIXED".Contains(resp)
                Return ALCMode.FIXed
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetALCMode' method (Response = " _
                                               & resp & ")", ":SOURce:POWer:ALC:SOURce?")
        End Select
    End Function

    ''' <summary>
    ''' This method returns the Synthesizer lock state (locked is state=True)
    ''' </summary>
    Public Overridable Function GetSynthesizerLockState() As State
        Dim resp As String = String.Empty

        Query(":DIAGnostic:DEBug:CPU:SYNThesis:LOCK?", resp)

        ' Accepts both the numeric and the word forms. The match is exact with no Trim, so a
        ' reply carrying spaces or a line ending throws.
        Select Case resp.ToUpper
            Case "0", "OFF"
                Return State._OFF
            Case "1", "ON"
                Return State._ON
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetSynthesizerLockState' method (Response = " _
                                              & resp & ")", ":DIAGnostic:DEBug:CPU:SYNThesis:LOCK?")
        End Select
    End Function

    ''' <summary>
    ''' This method returns the reference oscillator lock state (locked is state=True)
    ''' </summary>
    Public Overridable Function GetReferenceLockState() As State
        Dim resp As String = String.Empty

        Query(":DIAGnostic:DEBug:CPU:REF:LOCK?", resp)

        Select Case resp.ToUpper
            Case "0", "OFF"
                Return State._OFF
            Case "1", "ON"
                Return State._ON
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceLockState' method (Response = " _
                                              & resp & ")", ":DIAGnostic:DEBug:CPU:REF:LOCK?")
        End Select
    End Function

    Public Overridable Function GetPLLState() As State
        Dim resp As String = String.Empty

        ' In SCPI, REF and REFerence are the short and long forms of one keyword. This sends
        ' the same query as GetReferenceLockState.
        Query(":DIAGnostic:DEBug:CPU:REFerence:LOCK?", resp)

        Select Case resp.ToUpper
            Case "0", "OFF"
                Return State._OFF
            Case "1", "ON"
                Return State._ON
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPLLState' method (Response = " _
                                              & resp & ")", ":DIAGnostic:DEBug:CPU:REFerence:LOCK?")
        End Select
    End Function

    ''' <summary>
    ''' This method determines if the instrument has the phase noise amp option installed
    ''' </summary>
    Public Overridable Function IsPhaseNoiseAmplifierOption() As Boolean
        Dim res As Boolean
        Dim szOptions As String

        szOptions = GetOptions()

        res = True

        ' Split on commas and Enumerable.Contains compares whole entries exactly. "0023,0100"
        ' gives True, but an entry with surrounding spaces, such as " 0023", does not match.
        If (szOptions.Split(",").Contains("0023")) Then
        Else
            res = False
        End If
        Return res
    End Function

    Public Overridable Function GetPhaseNoiseAmplifierState() As State
        Dim resp As String = String.Empty

        Query(":OUTPut:PNAmplifier:STATe?", resp)

        resp = resp.Trim()

        ' Trimmed first, so surrounding white space and line endings are tolerated; both
        ' numeric and word forms are accepted.
        Select Case resp.ToUpper
            Case "ON", "1"
                Return State._ON
            Case "OFF", "0"
                Return State._OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPhaseNoiseAmplifierState' method (Response = " _
                                              & resp & ")", ":OUTPut:PNAmplifier:STATe?")
        End Select
    End Function

    Public Overridable Sub SetPhaseNoiseAmplifierState(ByVal state As State)
        WriteOPC(":OUTPut:PNAmplifier:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

#End Region

#End Region

#End Region

#Region "Pulse Modulation Methods"

#Region "Set Methods"

    Public Overridable Sub SetPulseModulationWidth(ByVal pulseWidth As Double, ByVal units As PulseUnits)
        ' The unit sent is the text of the enum name before its first underscore. Every
        ' PulseUnits member must therefore contain an underscore. Otherwise IndexOf returns -1
        ' and Substring(0, -1) throws ArgumentOutOfRangeException before anything is written.
        WriteOPC(":PULSe:WIDTh " & pulseWidth.ToString & " " & units.ToString.Substring(0, units.ToString.IndexOf("_")), 60)
    End Sub

    Public Overridable Sub SetPulseModulationPeriod(ByVal pulsePeriod As Double, ByVal units As PulseUnits)
        ' Same unit rule as SetPulseModulationWidth: the text before the first underscore of
        ' the enum name.
        WriteOPC(":PULSe:PERiod " & pulsePeriod.ToString & " " & units.ToString.Substring(0, units.ToString.IndexOf("_")), 60)
    End Sub

    Public Overridable Sub SetPulseModulationCount(ByVal count As Integer)
        WriteOPC(":PULSe:COUNT " & count.ToString, 60)
    End Sub

    Public Overridable Sub SetPulseModulationTriggerType(ByVal triggerMode As PulseModulationTriggerType)
        WriteOPC(":TRIG:SEQ:TYPE " & triggerMode.ToString(), 60)
    End Sub

    Public Overridable Sub SetPulseModulationTriggerDelay(ByVal pulseWidth As Double, ByVal units As PulseUnits)
        ' Same unit rule as SetPulseModulationWidth; the command is ":PULSe:DELay", a space,
        ' the value, a space, then the unit text.
        WriteOPC(":PULSe:DELay" & " " & pulseWidth.ToString & " " & units.ToString.Substring(0, units.ToString.IndexOf("_")), 60)
    End Sub

#End Region


#End Region
#Region "AM Methods"
#Region "Set Methods"

    ''' <summary>
    ''' This method will allow the user to set the AM Modulation Type either LINear or LOGarithmic
    ''' </summary>
    ''' <param name="eAMType">AM_Type options = AMModulationType.LINear, AMModulationType.LOGarithmic</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetAmplitudeModulationType(ByVal eAMType As AMModulationType)
        Dim cmd As String = ":SOURce:AM:TYPE " & eAMType.ToString
        WriteOPC(cmd, 60)
    End Sub

    ''' <summary>
    ''' This method will return the current AM modulation "Type" that is set on the Generator either LINear or LOGarithmic
    ''' </summary>
    ''' <returns>AMModulationType</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAmplitudeModulationType() As AMModulationType
        Dim szResp As String = String.Empty
        Dim EnumReturnValue As AMModulationType
        Dim cmd As String = ":SOURce:AM:TYPE?"
        QueryOPC(cmd, szResp, 20)
        szResp = szResp.Replace(vbCr, "")
        szResp = szResp.Replace(vbLf, "")
        ' Exact, case-sensitive match on "LIN" or "LOG". CR and LF are removed but spaces are
        ' not. There is no Case Else, so any other reply returns the zero value of
        ' AMModulationType rather than an exception.
        Select Case szResp
            Case "LIN"
                EnumReturnValue = AMModulationType.LINear
            Case "LOG"
                EnumReturnValue = AMModulationType.LOGarithmic
        End Select
        Return EnumReturnValue
    End Function

    ''' <summary>
    ''' This method will set the state "True" (ON) or "False" (OFF). Amplitude Modulation (AM) is either ON or OFF
    ''' in both Log and Linear modes.
    ''' </summary>
    ''' <remarks>State</remarks>
    Public Overridable Sub SetAmplitudeModulationState(ByVal state As InstrumentObject.State)
        WriteOPC(":SOURce:AM:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' This method will Get the state "True" (ON) or "False" (OFF).  Amplitude Modulation (AM) is either ON or OFF
    ''' in both Log and Linear modes.
    ''' </summary>
    ''' <remarks>Boolean</remarks>
    Public Overridable Function GetAmplitudeModulationState() As State
        Dim szResp As String = String.Empty

        QueryOPC(":SOURce:AM:STATe?", szResp, 20)

        szResp = szResp.Trim()

        Select Case szResp.ToUpper
            Case "ON", "1"
                Return State._ON
            Case "OFF", "0"
                Return State._OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetPowerAttenuationAutoState' method (Response = " _
                                                 & szResp & ")", ":SOURce:AM:STATe?")
        End Select
    End Function

    ''' <summary>
    ''' This method will set the AM Depth on the siggen Depth is the Modulation Power Percentage (Linear Mode)
    ''' </summary>
    ''' <param name="amDepthPercent">Depth (AM) is a value from 0 - 100% (Linear Mode)</param>
    ''' <remarks>Percent</remarks>
    Public Overridable Sub SetAmplitudeModulationLinDepth(ByVal amDepthPercent As Double)
        Dim eMsg As String = ""
        Try
            ' Both bounds are inclusive, so 0 and 100 are accepted. NaN fails both
            ' comparisons, so it passes this check and is sent as text.
            If amDepthPercent < 0 OrElse amDepthPercent > 100.0 Then
                eMsg = "Invalid AM Depth = " & amDepthPercent.ToString & " %!, AM Depth Linear-Mode value must to be between 0 - 100%."
                ' This is raised inside the Try, so the general Catch below wraps it. Callers
                ' receive an InstrumentException whose InnerException is this
                ' ArgumentException, never a bare ArgumentException.
                Throw New ArgumentException(eMsg)
            End If
            ' Plain Write with no OPC wait; the value uses current-culture formatting.
            Write(":SOURce:AM:DEPTh " & amDepthPercent.ToString)
        Catch ex As ThreadAbortException
            ' Keep this clause ahead of Catch ex As Exception. The abort then leaves as itself
            ' instead of being wrapped in an InstrumentException.
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception

            Throw New InstrumentException("Exception occured in method 'SetAmplitudeModulationLinDepth' command sent = :SOURce:AM:DEPTh", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method will Get the AM Depth on the siggen Depth is the Modulation Power Percentage (Linear Mode)
    ''' </summary>
    ''' <remarks>Percent</remarks>
    Public Overridable Function GetAmplitudeModulationLinDepth() As Double
        Dim ValueReturned As Double
        Try
            Dim szResp As String = String.Empty
            Query(":SOURce:AM:DEPTh?", szResp)
            If Double.TryParse(szResp, ValueReturned) = False Then
                ' Raised inside the Try, so the general Catch wraps it again. The caller gets
                ' an InstrumentException whose InnerException is this one.
                Throw New InstrumentException("Invalid response received. Response = " & szResp)
            End If
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception
            Throw New InstrumentException("Exception occured on method 'GetAmplitudeModulationLinDepth' command sent = :SOURce:AM:DEPTh?", ex)
        End Try
        Return ValueReturned
    End Function

    ''' <summary>
    ''' This method will Set the AM Depth on the siggen Depth is the Modulation Power Percentage (Log Mode)
    ''' </summary>
    ''' <param name="amDepthDB">Depth (AM) is a value from 0 - 25 dB (Log Mode)</param>
    ''' <remarks>dB</remarks>
    Public Overridable Sub SetAmplitudeModulationLogDepth(ByVal amDepthDB As Double)
        Dim eMsg As String = ""
        Try
            ' Both bounds are inclusive, so 0 and 25 dB are accepted. NaN fails both
            ' comparisons and passes the check. An out-of-range value is wrapped in
            ' InstrumentException by the general Catch.
            If amDepthDB < 0 OrElse amDepthDB > 25.0 Then
                eMsg = "Invalid AM Depth = " & amDepthDB.ToString & " dB!, AM Depth Log-Mode value must to be between 0 - 25 dB"
                Throw New ArgumentException(eMsg)
            End If
            Write(":SOURce:AM:LOGDepth " & amDepthDB.ToString)
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception

            Throw New InstrumentException("Exception occured in method 'SetAmplitudeModulationLogDepth' command sent = :SOURce:AM:LOGDepth", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method will Get the AM Depth on the siggen Depth is the Modulation Power Percentage (Log Mode)
    ''' </summary>
    ''' <remarks>dB</remarks>
    Public Overridable Function GetAmplitudeModulationLogDepth() As Double
        Dim ValueReturned As Double
        Try
            Dim szResp As String = String.Empty
            Query(":SOURce:AM:LOGDepth?", szResp)
            If Double.TryParse(szResp, ValueReturned) = False Then
                ' Wrapped again by the general Catch, as in GetAmplitudeModulationLinDepth.
                Throw New InstrumentException("Invalid response received. Response = " & szResp)
            End If
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception
            Throw New InstrumentException("Exception occured on method 'GetAmplitudeModulationLogDepth' command sent = :SOURce:AM:LOGDepth?", ex)
        End Try
        Return ValueReturned
    End Function

    ''' <summary>
    ''' This method will Set the AM Sensitivity on the siggen Sensitivity is power Percentage per Volt (Linear Mode)
    ''' </summary>
    ''' <param name="sensitivityPercentVolt">Sensitivity (AM) is a value from 0 - 100% per Volt (Linear Mode)</param>
    ''' <remarks>Percent%/Volt</remarks>
    Public Overridable Sub SetAmplitudeModulationSensitivityLinMode(ByVal sensitivityPercentVolt As Double)
        Dim eMsg As String = ""
        Try
            ' Inclusive 0 to 100 %/V; NaN passes. An out-of-range value reaches the caller
            ' wrapped in InstrumentException.
            If sensitivityPercentVolt < 0 OrElse sensitivityPercentVolt > 100.0 Then
                eMsg = "Invalid External AM Sensitivity = " & sensitivityPercentVolt.ToString & " %/Volt!, AM Sensitivity Linear-Mode value must to be between 0 - 100%/Volt."
                Throw New ArgumentException(eMsg)
            End If
            Write(":SOURce:AM:SENSitivity " & sensitivityPercentVolt.ToString)
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception

            Throw New InstrumentException("Exception occured in method 'SetAmplitudeModulationSensitivityLinMode' command sent = :SOURce:AM:SENSitivity", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method will Get the AM Sensitivity on the siggen Sensitivity is power Percentage per Volt (Linear Mode)
    ''' </summary>
    ''' <remarks>Percent%/Volt</remarks>
    Public Overridable Function GetAmplitudeModulationSensitivityLinMode() As Double
        Dim ValueReturned As Double
        Try
            Dim szResp As String = String.Empty
            Query(":SOURce:AM:SENSitivity?", szResp)
            If Double.TryParse(szResp, ValueReturned) = False Then
                ' Wrapped again by the general Catch, as in GetAmplitudeModulationLinDepth.
                Throw New InstrumentException("Invalid response received. Response = " & szResp)
            End If
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception
            Throw New InstrumentException("Exception occured on method 'GetAmplitudeModulationSensitivityLinMode' command sent = :SOURce:AM:SENSitivity?", ex)
        End Try
        Return ValueReturned
    End Function

    ''' <summary>
    ''' This method will Set the AM Sensitivity on the siggen Sensitivity is power in dB per Volt (Log Mode)
    ''' </summary>
    ''' <param name="sensitivityDBVolt">Sensitivity (AM) is a value from 0 - 25 dB/Volt (Log Mode)</param>
    ''' <remarks>dB/Volt</remarks>
    Public Overridable Sub SetAmplitudeModulationSensitivityLogMode(ByVal sensitivityDBVolt As Double)
        Dim eMsg As String = ""
        Try
            ' Inclusive 0 to 25 dB/V; NaN passes. An out-of-range value reaches the caller
            ' wrapped in InstrumentException.
            If sensitivityDBVolt < 0 OrElse sensitivityDBVolt > 25.0 Then
                eMsg = "Invalid External AM Sensitivity = " & sensitivityDBVolt.ToString & " dB/Volt!, AM Sensitivity Log-Mode value must to be between 0 - 25 dB/Volt."
                Throw New ArgumentException(eMsg)
            End If
            Write(":SOURce:AM:LOGSens " & sensitivityDBVolt.ToString)
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception

            Throw New InstrumentException("Exception occured in method 'SetAmplitudeModulationSensitivityLogMode' command sent = :SOURce:AM:LOGSens", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method will Get the AM Sensitivity on the siggen Sensitivity is power in dB per Volt (Log Mode)
    ''' </summary>
    ''' <remarks>dB/Volt</remarks>
    Public Overridable Function GetAmplitudeModulationSensitivityLogMode() As Double
        Dim ValueReturned As Double
        Try
            Dim szResp As String = String.Empty
            Query(":SOURce:AM:LOGSens?", szResp)
            If Double.TryParse(szResp, ValueReturned) = False Then
                ' Wrapped again by the general Catch, as in GetAmplitudeModulationLinDepth.
                Throw New InstrumentException("Invalid response received. Response = " & szResp)
            End If
        Catch ex As ThreadAbortException
            Throw
            ' The ThreadAbortException objects are caught and automatically re-thrown by the 
            ' common language runtime, so we should never explicitly throw new ThreadAbortExceptions.
        Catch ex As Exception
            Throw New InstrumentException("Exception occured on method 'GetAmplitudeModulationSensitivityLogMode' command sent = :SOURce:AM:LOGSens?", ex)
        End Try
        Return ValueReturned
    End Function

    ''' <summary>
    ''' This Method will set the AMInternalFrequency value
    ''' </summary>
    ''' <param name="AMIntFreqValue">AMInternalFrequency (Value)</param>
    ''' <param name="eFreqUnits">Frequency Unit (Hz, KHz, MHz, GHz)</param>
    ''' <remarks>Freq Value</remarks>
    Public Overridable Sub SetAmplitudeModulationInternalFrequency(AMIntFreqValue As Decimal, ByVal eFreqUnits As FrequencyUnit)
        ' Frequency text follows the current culture, as in SetCWFreq.
        WriteOPC(":SOURce:AM:INTernal:FREQuency " & AMIntFreqValue.ToString & " " & eFreqUnits.ToString, 60)
    End Sub

    ''' <summary>
    ''' This Method will Get the AMInternalFrequency value
    ''' </summary>
    ''' <remarks>Frequency value</remarks>
    Public Overridable Function GetAmplitudeModulationInternalFrequency() As Decimal
        Dim resp As String = String.Empty, testResp As Decimal

        QueryOPC(":SOURce:AM:INTernal:FREQuency?", resp, 20)

        ' Default Decimal parse: no exponent form, and 0 on any failure.
        If Decimal.TryParse(resp, testResp) = True Then
            Return testResp
        End If
        Return Decimal.Zero
    End Function

    ''' <summary>
    ''' This method sets the AM Source
    ''' </summary>
    ''' <param name="eSource">Sets the AM Mod Source INTernal (Internal) EXTernal (External)</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetAmplitudeModulationSource(ByVal eSource As AMModulationSource)
        Dim szCmd As String = "SOURce:AM:SOURce " & eSource.ToString
        Write(szCmd)
        ' Plain Write followed by the fixed 100 ms EMPIRICAL_DELAY instead of an OPC wait.
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' This method return the AM Source INTernal (Internal) EXTernal (External)
    ''' </summary>
    ''' <remarks>ModulationSource</remarks>
    Public Overridable Function GetAmplitudeModulationSource() As AMModulationSource
        Dim szResp As String = String.Empty
        Dim szCmd As String = ":SOURce:AM:SOURce?"
        QueryOPC(szCmd, szResp, 20)
        szResp = szResp.Trim()
        ' Expects the short forms INT or EXT after Trim; the long names fall to the exception.
        Select Case szResp.ToUpper
            Case "INT"
                Return AMModulationSource.INTernal
            Case "EXT"
                Return AMModulationSource.EXTernal
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetAmplitudeModulationSource' method (Response = " _
                                          & szResp & ")", ":SOURce:AM:SOURce?")
        End Select
    End Function

#End Region

#Region "Diagnostic Get Methods for AM Corrected and RAW Values"

    ''' <summary>
    ''' This method returns the AM Corrected value for the sent passed in param using the enum paramInput which
    '''  returns and All "Modulation Processor Parameters" with + or - 0.5 or so units of scaling
    '''  by checking the scaling factor.
    ''' </summary>
    ''' <param name="paramInput">The parameter enabling the caller to select the paramter requested:
    ''' "AM Ext Linear Corrected", 
    ''' "AM Ext Log Corrected", 
    ''' "AM Meter Corrected", 
    ''' "AM Meter Raw"</param>
    ''' <returns>INTEGER: modulation data from the instrument</returns>
    ''' <remarks>
    '''  If the Data is out of the range, this method will simply return the min or max value
    '''  of the binary number field appropriate to the data size and scale factor.
    ''' </remarks>
    Public Overridable Function GetAmplitudeModulationCorrectionValue _
    (ByVal paramInput As AMModProcParamInputs) As Integer

        Dim sendParamInput As String = String.Empty

        Select Case paramInput
            Case AMModProcParamInputs.AM_Ext_Linear_Corrected
                sendParamInput = "AM Ext Linear Corrected"
            Case AMModProcParamInputs.AM_Ext_Log_Corrected
                sendParamInput = "AM Ext Log Corrected"
            Case AMModProcParamInputs.AM_Meter_Corrected
                sendParamInput = "AM Meter Corrected"
            Case AMModProcParamInputs.AM_Meter_Raw
                sendParamInput = "AM Meter Raw"
        End Select

        Dim szResp As String = String.Empty

        ' The parameter name goes between single quotes. For AM_Meter_Raw the query is
        ' :DIAG:DEB:MOD:DATA? 'AM Meter Raw'.
        QueryOPC(":DIAG:DEB:MOD:DATA? '" & sendParamInput & "'", szResp, 20)

        Dim CorrectedValue As Integer

        ' The default Integer.TryParse allows surrounding white space and a leading sign. It
        ' rejects a decimal point or exponent, so "12.0" returns 0. Values outside the Int32
        ' range also return 0, and no exception is raised.
        If Integer.TryParse(szResp, CorrectedValue) = True Then
            Return CorrectedValue
        End If
        Return 0
    End Function

    ''  READ AMMeter Calibration Data
    Public Overridable Function GetAmplitudeModulationMeterCalData() As String
        Dim resp As String = String.Empty
        Dim queryCmd As String = ":DIAGnostic:CALibration:MODulation:AM:METer:DATA?"

        Me.Query(queryCmd, resp)
        ' Removes every CR and LF, including any inside the data, so the calibration text
        ' comes back as one line.
        resp = resp.Replace(vbCr, "")
        resp = resp.Replace(vbLf, "")
        Return resp
    End Function

    ''  WRITE AMMeter Calibration Data
    Public Overridable Sub SetAmplitudeModulationMeterCalData(ByVal updatedCal As String)
        Dim setCalCmd As String = ":DIAGnostic:CALibration:MODulation:AM:METer:DATA '"
        ' The data is placed between single quotes as given, with no escaping. It must not
        ' contain a single quote.
        setCalCmd &= updatedCal
        setCalCmd &= "'"
        'Passing "2" in WriteOPCExtraDelay() for svcCalExtraDelay. No harm done if command not present in Everest.
        WriteOPCExtraDelay(setCalCmd, 2, 60)
        ' Fixed 100 ms pause after the OPC write completes, before control returns.
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' This method writes the passed in DAC value to the AM reference DAC on the modulation processor board
    ''' </summary>
    ''' <param name="amRefDACValue">drive level that corresponds to a nominal AM0dBm at meter connector</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetAmplitudeModulationReferenceDAC _
     (ByVal amRefDACValue As Integer)
        ' No range check. The value is written as given with a plain Write, followed by the
        ' fixed EMPIRICAL_DELAY pause.
        Write(":DIAG:DEB:MOD:AM:RDAC " & amRefDACValue.ToString)
        Thread.Sleep(EMPIRICAL_DELAY)
        Return
    End Sub

#End Region

#Region "Diagnostic Get Methods for ADC Reads"


    ''' <summary>
    ''' Public method that queries the Modulation Processor Board and reads the AM Corrected, ADC value
    ''' based on the passed in AM_Info_Module_Manager parameters
    ''' </summary>
    ''' <param name="adcChannel">the integer ID of the ADC to be read</param>
    ''' <returns>The voltage read by the ADC, adjusted by applicable calibration factors</returns>
    Public Overridable Function ReadAMModulationADC(ByVal adcChannel As ModProcBoard_ADC_Channel) As Double
        Dim returnVal As Object
        Dim delimArr As Char()
        Dim cmd As String = "DIAG:DEB:MOD:ADC?"
        Dim param As String = String.Empty

        ' Modulation Processor board ADC parameter inputs to the "DIAG:DEB:MOD:ADC? <input>"
        ' command. For the RA54xxx family of boards, the inputs are not numeric ADC channel IDs,
        ' but text strings specifying health parameters.

        Select Case adcChannel
            Case ModProcBoard_ADC_Channel.P2_5_Volt_Supply
                param = "+2.5V supply"
            Case ModProcBoard_ADC_Channel.P3_3_Volt_Supply
                param = "+3.3V supply"
            Case ModProcBoard_ADC_Channel.AM_Meter
                param = "AM Meter"
            Case ModProcBoard_ADC_Channel.AM_OUT
                param = "AM Out"
        End Select

        Dim delimIndex As Object
        Dim returnValStr As String = String.Empty

        QueryOPC(cmd & " '" & param & "'", returnValStr, 20)

        ' Remove the query header
        returnValStr = returnValStr.Replace(param & " = ", "")

        delimIndex = 0
        delimArr = New Char() {"A"c, "V"c}

        ' The query header must already be gone at this point. Every parameter name contains
        ' an A or a V, so a reply still reading "+3.3V supply = 3.29 V" would be cut at index
        ' 4 and silently read as 3.3. A left-over "AM Meter" or "AM Out" header would cut at
        ' index 0 and fail the parse.
        delimIndex = returnValStr.ToUpper.IndexOfAny(delimArr)
        ' Parse the response based on the data type they send back
        returnVal = String.Empty
        ' Cuts the reply at its first A or V. ToUpper makes the match case-insensitive. For
        ' "3.29 V" the cut lands at index 5, and "3.29 " parses to 3.29 because trailing
        ' spaces are allowed. A reply with no A or V makes IndexOfAny return -1, and Substring
        ' then throws ArgumentOutOfRangeException instead of the InstrumentException below.
        returnVal = returnValStr.Substring(0, delimIndex)

        ' Set the method's output argument
        Dim outResp As Double = 0
        If Double.TryParse(returnVal, outResp) = True Then
            Return outResp
        Else
            Throw New InstrumentException("Invalid response received from Everest Mod Processor Board ADC Read Method (Response = " _
                                                     & returnValStr & ")", cmd & " " & param)
        End If
    End Function


    '   GET AMInt Calibration Data
    Public Overridable Function GetAmplitudeModulationInternalSourceCalData() As String
        Dim resp As String = String.Empty
        Dim queryCmd As String = ":DIAGnostic:CALibration:MODulation:AM:INTernal:DATA?"

        ' Same as the AM meter read: every CR and LF in the reply is removed.
        Me.Query(queryCmd, resp)
        resp = resp.Replace(vbCr, "")
        resp = resp.Replace(vbLf, "")
        Return resp
    End Function

    ''  WRITE AMInt Calibration Data
    Public Overridable Sub SetAmplitudeModulationInternalSourceCalData(ByVal updatedCal As String)
        Dim setCalCmd As String = ":DIAGnostic:CALibration:MODulation:AM:INTernal:DATA '"
        ' Same quoting rule: the data must not contain a single quote.
        setCalCmd &= updatedCal
        setCalCmd &= "'"
        'Passing "2" in WriteOPCExtraDelay() for svcCalExtraDelay. No harm done if command not present in Everest.
        WriteOPCExtraDelay(setCalCmd, 2, 60)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    '   GET AMExt Calibration Data
    Public Overridable Function GetAmplitudeModulationExternalCalData() As String
        Dim resp As String = String.Empty
        Dim queryCmd As String = ":DIAGnostic:CALibration:MODulation:AM:EXTernal:DATA?"

        ' Same as the AM meter read: every CR and LF in the reply is removed.
        Me.Query(queryCmd, resp)
        resp = resp.Replace(vbCr, "")
        resp = resp.Replace(vbLf, "")
        Return resp
    End Function

    ''  WRITE AMExt Calibration Data
    Public Overridable Sub SetAmplitudeModulationExternalCalData(ByVal calDataJSON As String)
        Dim setCalCmd As String = ":DIAGnostic:CALibration:MODulation:AM:EXTernal:DATA '"
        ' Same quoting rule: the data must not contain a single quote.
        setCalCmd &= calDataJSON
        setCalCmd &= "'"
        'Passing "2" in WriteOPCExtraDelay() for svcCalExtraDelay. No harm done if command not present in Everest.
        WriteOPCExtraDelay(setCalCmd, 2, 60)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#End Region

#End Region


#End Region

#End Region

End Class
