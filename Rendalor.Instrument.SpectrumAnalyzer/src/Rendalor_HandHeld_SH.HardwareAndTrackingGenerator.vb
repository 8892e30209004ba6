' Drives a handheld spectrum analyzer and its tracking generator through text commands sent with
' the inherited Write, Read, Query and QueryInteger helpers, then turns the replies into integers,
' decimals, enums, lists or dictionaries. Most setters either sleep for a fixed delay after
' writing or pass the command and the expected value to ValidateQueryResponse. Getters trim the
' reply and either return it as text, convert it, or map it onto State or ALCState, throwing
' InstrumentException on anything unrecognised. The calibration-data senders keep no state of
' their own, so the order of the First, Next and closing commands is left entirely to the caller.
Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base

#Region "Constants"


#End Region


    ''' <summary>
    ''' Runs one reference-level calibration step and merges the parsed reply into calResult.
    ''' Because calResult is ByRef and the lists are appended to rather than replaced, repeated
    ''' calls with the same dictionary add another 12 entries to each list per call.
    ''' </summary>
    Public Overridable Sub PerformReferenceLevelCal(ByVal frequencyPoint As Integer, ByVal powerLevelStep As Integer, ByVal frequencyInHz As Decimal, ByVal powerLevel As Single, ByRef calResult As Dictionary(Of String, Object))

        ' The four arguments are joined with commas into a single command, in the order point,
        ' step, frequency, power.
        Write(":DEBug:CALibration:RLCal " & frequencyPoint & "," & powerLevelStep & "," & frequencyInHz & "," & powerLevel)

        Dim Response As String = String.Empty
        ' The reply is read separately from the write, so nothing else may talk to the instrument
        ' between these two calls.
        Read(Response)

        'Define the calValue dictionary
        If calResult Is Nothing Then calResult = New Dictionary(Of String, Object)
        ' Keys are created only when they are missing, so a dictionary passed in from an earlier
        ' call keeps its existing lists. CalStatus and FreqIndex are overwritten below on every
        ' call.
        If Not calResult.ContainsKey("CalStatus") Then calResult.Add("CalStatus", New Int32)
        If Not calResult.ContainsKey("FreqIndex") Then calResult.Add("FreqIndex", New Int32)
        If Not calResult.ContainsKey("PreampStatus") Then calResult.Add("PreampStatus", New List(Of Int32))
        If Not calResult.ContainsKey("AttenStatus") Then calResult.Add("AttenStatus", New List(Of Int32))
        If Not calResult.ContainsKey("CalPointValue") Then calResult.Add("CalPointValue", New List(Of Decimal))

        ' The reply is expected to be comma-separated "name=value" fields. Only the text after the
        ' first "=" of each field is used.
        Dim fields As String() = Split(Response, ",")

        ' The simulated reply has 38 fields. That is the minimum the loop below needs, because its
        ' highest index is 11 * 3 + 4 = 37.
        If SimulationMode Then fields = {"R=0", "R=1", "R=2", "R=3", "R=4", "R=5", "R=6", "R=7", "R=8", "R=9", _
                "R=10", "R=11", "R=12", "R=13", "R=14", "R=15", "R=16", "R=17", "R=18", "R=19", _
                 "R=20", "R=21", "R=22", "R=23", "R=24", "R=25", "R=26", "R=27", "R=28", "R=29", _
                 "R=30", "R=31", "R=32", "R=33", "R=34", "R=35", "R=36", "R=37"}

        ' Field 0 holds the status and field 1 the frequency index. A field without "=" makes the
        ' (1) index throw.
        calResult("CalStatus") = CInt(Split(fields(0), "=")(1))
        calResult("FreqIndex") = CInt(Split(fields(1), "=")(1))

        ' Twelve points follow, three fields each, starting at field 2. For example, point 0 uses
        ' fields 2, 3 and 4, and point 11 uses fields 35, 36 and 37.
        For indexCalPoint As Integer = 0 To 11
            calResult("PreampStatus").Add(CInt(Split(fields(indexCalPoint * 3 + 2), "=")(1)))
            calResult("AttenStatus").Add(CInt(Split(fields(indexCalPoint * 3 + 3), "=")(1)))
            ' The third field of each point is parsed with ConvertStringToDecimal rather than
            ' CInt, so it may carry a fractional value.
            calResult("CalPointValue").Add(ConvertStringToDecimal(Split(fields(indexCalPoint * 3 + 4), "=")(1)))

        Next

    End Sub

    ''' <summary>
    ''' Starts the noise diode calibration and blocks for at least a minute before reading its
    ''' result code.
    ''' </summary>
    Public Overridable Sub PerformNoiseDiodeCal(ByRef status As NoiseDiodeCalStatus)

        ' Status is set to UNKNOWN up front, so it already holds that value if the read or the
        ' conversion throws.
        status = NoiseDiodeCalStatus.UNKNOWN

        'This should be a blocking command, so set a long instrument timeout
        SetInstrumentTimeout(4 * 60 * 1000)

        ' Before this write, the timeout is raised to 4 * 60 * 1000 = 240000 ms so the read below
        ' can wait for the whole calibration.
        Write("DEMod:NOIse:CALibration")

        'Install empirical delay
        System.Threading.Thread.Sleep(60 * 1000)

        Dim response As String = String.Empty
        ' The reply is read only after the fixed 60 s sleep, which holds up the calling thread for
        ' that whole time.
        Read(response)

        ' The reply is converted to an integer and checked against the enum members. Any number
        ' that has no matching member is reported as UNKNOWN rather than cast.
        If Not System.Enum.IsDefined(GetType(NoiseDiodeCalStatus), CInt(response)) Then
            'The response value is not a valid enum member.  So set it to Unknown
            status = NoiseDiodeCalStatus.UNKNOWN
        Else
            status = CType(CInt(response.Trim), NoiseDiodeCalStatus)
        End If


        ' This restores a 60000 ms timeout afterwards. An exception thrown above skips this line
        ' and leaves the 240000 ms timeout in place.
        SetInstrumentTimeout(60000)

    End Sub

    ''' <summary>
    ''' Sets how many calibration points the instrument uses, then waits EMPIRICAL_DELAY because no
    ''' reply is read back.
    ''' </summary>
    Public Overridable Sub SetCalibrationPoints(ByVal numCalPoints As Integer)

        Write(":SENSe:CALibration:POINts " & numCalPoints)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Maps State.ON to the ON keyword. Every other State value sends OFF.
    ''' </summary>
    Public Overridable Sub SetCalibrationDateFlag(ByVal calState As State)
        If calState = State.ON Then
            Write(":DEBug:CALibration:PERMsetrlcal ON")
        Else
            Write(":DEBug:CALibration:PERMsetrlcal OFF")
        End If

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' This is a write-only debug command followed by a fixed wait. Nothing is read back to confirm
    ''' it took effect.
    ''' </summary>
    Public Overridable Sub SetRBWOff()
        Write("SENSe:DEBug:RBOFf")

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The enum's integer value is sent, not its name, so the enum member values must match the
    ''' codes the instrument expects.
    ''' </summary>
    Public Overridable Sub SetIFFilter1(ByVal filterValue As IFFilter1Enum)
        Write("SENSe:DEBug:FLT1 " & CInt(filterValue))

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Works the same way as SetIFFilter1, but uses the second filter command and its own enum.
    ''' </summary>
    Public Overridable Sub SetIFFilter2(ByVal filterValue As IFFilter2Enum)
        Write("SENSe:DEBug:FLT2 " & CInt(filterValue))

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Reads the module FPGA identifier and reports the module as connected only when the trimmed
    ''' reply equals one fixed string.
    ''' </summary>
    Public Overridable Function IsRFModuleConnected(Optional ByRef fpgaID As String = Nothing) As Boolean

        ' fpgaID is cleared first, so on a mismatch the caller gets an empty string rather than
        ' the unexpected reply.
        fpgaID = String.Empty
        Dim result As Boolean = False

        Write("DEBug:MODule:FPGaid?")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        Dim response As String = String.Empty
        Read(response)

        ' The comparison is exact and case-sensitive after trimming, so any other value, including
        ' an empty reply, returns False.
        If response.Trim = "5614305" Then
            result = True
            fpgaID = response.Trim
        Else
            result = False
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns the trimmed reply as-is. Unlike the State getters, it does not validate the text.
    ''' </summary>
    Public Overridable Function GetSPABoardType() As String

        Dim response As String = String.Empty
        Query("DEBug:TOPAZ:SPABDID?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' The command sends 1 or 0 here, not the ON/OFF keywords. It waits the longer
    ''' LONG_EMPIRICAL_DELAY afterwards.
    ''' </summary>
    Public Overridable Sub SetIFZeroSpanByPass(ByVal state As State)
        If state = InstrumentObject.State.ON Then
            Write("SENSe:OPTion:RT:IFZSpanbypass 1")
        Else
            Write("SENSe:OPTion:RT:IFZSpanbypass 0")
        End If

        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The point count is written without a range check and followed by the long delay.
    ''' </summary>
    Public Overridable Sub SetDSPDataPoints(ByVal numOfPoints As Integer)
        Write("SENSe:DSP:Data:Points " & numOfPoints.ToString)

        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The serial number is appended to the command unquoted, so a value containing spaces or
    ''' separators reaches the instrument as written.
    ''' </summary>
    Public Overridable Sub SetSPASN(ByVal spaSN As String)

        Write(":SENSe:SPA:SN " & spaSN)

    End Sub

    ''' <summary>
    ''' Reads the serial number through the SENSe path. SPA_GetSPASN reads it through a separate
    ''' debug command.
    ''' </summary>
    Public Overridable Function GetSPASN() As String

        Dim response As String = String.Empty
        Query(":SENSe:SPA:SN?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Writes the serial number through the debug command path, with no delay and no readback.
    ''' </summary>
    Public Overridable Sub SPA_SetSPASN(ByVal spaSN As String)

        Write("DEBug:SPASn " & spaSN)

    End Sub

    ''' <summary>
    ''' Pairs with SPA_SetSPASN and returns the trimmed reply.
    ''' </summary>
    Public Overridable Function SPA_GetSPASN() As String

        Dim response As String = String.Empty
        Query("DEBug:SPASn?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the trimmed module serial number reply without parsing it.
    ''' </summary>
    Public Overridable Function GetRFModuleSN() As String

        Dim response As String = String.Empty
        Query("DEBug:MICMODuleSn?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the trimmed module FPGA reply as text. IsRFModuleConnected reads a different command
    ''' for its comparison.
    ''' </summary>
    Public Overridable Function GetRFModuleFPGA() As String

        Dim response As String = String.Empty
        Query("SENSe:MWMod:FPGA?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the raw counter list as one trimmed string. GetFailCountersDict parses the same data
    ''' into a dictionary.
    ''' </summary>
    Public Overridable Function GetFailCounters() As String

        Dim response As String = String.Empty
        Query("DEBug:COUNters?", response)

        Return response.Trim

    End Function


    ''' <summary>
    ''' Parses the counter reply into name/count pairs.
    ''' </summary>
    Public Overridable Function GetFailCountersDict() As Dictionary(Of String, Integer)

        Dim response As String = String.Empty
        Query(":DEBug:COUNters?", response)

        ' Turning "=" into "," lets one split produce an alternating name, value, name, value
        ' sequence. For example, "A=1,B=2" becomes "A,1,B,2", which yields A -> 1 and B -> 2.
        response = response.Replace("=", ",")
        Dim cntrList = New Dictionary(Of String, Integer)

        ' keyLine flips after every token, so even positions are names and odd positions are
        ' counts. An odd number of tokens leaves the last name unused.
        Dim keyLine As Boolean = True
        Dim key As String = String.Empty
        Dim lineSplit As String() = Split(response, ",")

        For Each line As String In lineSplit
            If keyLine Then
                key = line
            Else
                If Not cntrList.ContainsKey(key) Then
                    ' CInt throws if a count token is not numeric. An empty reply gives one token,
                    ' which is treated as a key, so an empty dictionary is returned.
                    cntrList.Add(key, CInt(line))
                Else
                    ' A repeated counter name is treated as an error rather than overwriting the
                    ' earlier count.
                    Throw New InstrumentException("Error Counter Dictionary contains key: " & key)
                End If
            End If

            keyLine = Not keyLine

        Next

        Return cntrList

    End Function

    Public Overridable Sub SetWideBandDetectorState(ByVal state As State)
        ' The first character of the State member's name is removed before the name is appended to
        ' the command.
        Write("DEBug:WB:DETect:STATe " & state.ToString().Remove(0, 1))
    End Sub

    Public Overridable Function GetWideBandDetectorState() As State
        Dim response As String = String.Empty
        Query("DEBug:WB:DETect:STATe?", response)

        ' Accepts both numeric and keyword forms, in any case, after trimming.
        Select Case response.Trim.ToUpper

            Case "0", "OFF"
                Return State.OFF

            Case "1", "ON"
                Return State.ON

            Case Else
                ' Any other reply raises InstrumentException, with the raw response kept in the
                ' inner ArgumentException.
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))

        End Select

    End Function

    Public Overridable Function GetWideBandDetectorOutput() As Integer
        Dim response As String = String.Empty
        Query("DEBug:WB:DETect:OUTput?", response)

        ' Convert.ToInt32 throws on a non-numeric reply. There is no wrapping here, unlike
        ' TG_GetTemperature.
        Return Convert.ToInt32(response)
    End Function

    ''' <summary>
    ''' The DAC value is written without a range check and without readback.
    ''' </summary>
    Public Overridable Sub SetWideBandDetectorDAC(ByVal dacValue As Integer)
        Write("DEBug:WB:DETect:DAC " & dacValue.ToString())
    End Sub

    Public Overridable Function GetWideBandDetectorDAC() As Integer

        Dim response As String = String.Empty
        Query("DEBug:WB:DETect:DAC?", response)

        ' Returns the DAC reply converted with Convert.ToInt32, which throws if the text is not an
        ' integer.
        Return Convert.ToInt32(response)
    End Function


    Public Overridable Sub SetOverPowerRelayState(ByVal state As State)

        ' Builds the argument the same way as SetWideBandDetectorState, by removing the first
        ' character of the State name.
        Write("SENSe:DEBug:OPRelay " & state.ToString().Remove(0, 1))

    End Sub

    Public Overridable Sub StoreOverPowerDAC(ByVal dacValue As Integer)

        ' Accepts only 0 to 4095 inclusive and rejects anything else before writing to the
        ' instrument.
        If dacValue < 0 Or dacValue > 4095 Then

            Throw New InstrumentException("Invalid over power DAC value", New ArgumentException("DAC value must be between 0 and 4095", "value"))

        End If


        Write("DEBug:SVOPdac " & dacValue)

    End Sub

    ''' <summary>
    ''' Stores four over-power DAC thresholds, one for each attenuator/preamp combination, then
    ''' confirms them by reading the command back.
    ''' </summary>
    Public Overridable Sub SetOverPowerDACValues(ByVal dacLowAttenNoPreamp As Integer, ByVal dacLowAttenWPreamp As Integer, _
                                            ByVal dacHighAttenNoPreamp As Integer, ByVal dacHighAttenWPreamp As Integer)

        ' Each of the four values is range-checked on its own, so the exception names which
        ' combination was out of range. Nothing is written unless all four pass.
        If dacLowAttenNoPreamp < 0 Or dacLowAttenNoPreamp > 4095 Then

            Throw New InstrumentException("Invalid over power DAC value for Low Atten and No Preamp", New ArgumentException("DAC value must be between 0 and 4095", "value"))

        End If

        If dacLowAttenWPreamp < 0 Or dacLowAttenWPreamp > 4095 Then

            Throw New InstrumentException("Invalid over power DAC value for Low Atten With Preamp", New ArgumentException("DAC value must be between 0 and 4095", "value"))

        End If

        If dacHighAttenNoPreamp < 0 Or dacHighAttenNoPreamp > 4095 Then

            Throw New InstrumentException("Invalid over power DAC value for High Atten and No Preamp", New ArgumentException("DAC value must be between 0 and 4095", "value"))

        End If

        If dacHighAttenWPreamp < 0 Or dacHighAttenWPreamp > 4095 Then

            Throw New InstrumentException("Invalid over power DAC value for High Atten With Preamp", New ArgumentException("DAC value must be between 0 and 4095", "value"))

        End If

        ' The values are sent in a fixed order: low attenuation without and with preamp, then high
        ' attenuation without and with preamp.
        Write(String.Format("DEBug:GARNet:STORe:OPDac {0}, {1}, {2}, {3}", dacLowAttenNoPreamp, dacLowAttenWPreamp, dacHighAttenNoPreamp, dacHighAttenWPreamp))

        'Install softcode delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

        ' The expected readback is built with the same "{0}, {1}, {2}, {3}" layout as the write,
        ' including the space after each comma, so the comparison string matches that exact
        ' format.
        Dim InstrResponseString As String = String.Format("{0}, {1}, {2}, {3}", dacLowAttenNoPreamp, dacLowAttenWPreamp, dacHighAttenNoPreamp, dacHighAttenWPreamp)
        ValidateQueryResponse("DEBug:GARNet:STORe:OPDac", InstrResponseString, "Set OverPower DAC Values")

    End Sub

#Region "Tracking Generator Commands"


    ''' <summary>
    ''' The attenuation is written and then handed to ValidateQueryResponse with the same command
    ''' name, with no fixed delay in between.
    ''' </summary>
    Public Overridable Sub TG_SetExtAttenuation(ByVal attenIndB As Integer)

        'Send command to instrument
        Write("EXTernal:ATTenuation " & attenIndB)

        'Query instrument
        ValidateQueryResponse("EXTernal:ATTenuation", attenIndB, "Set External Attenuation")
    End Sub

    ''' <summary>
    ''' Maps the calibration state reply onto State and accepts either 0/1 or OFF/ON.
    ''' </summary>
    Public Overridable Function TG_GetSourceCalState() As State

        'Query instrument
        Dim response As String = String.Empty
        ' This reads the CALCulate path. TG_GetTGSourceCalState reads a SENSE path and returns raw
        ' text instead.
        Query("CALCulate:TG:SOURce:CALibration:STATe?", response)

        'Process response
        Select Case response.Trim.ToUpper

            Case "0", "OFF"
                Return State.OFF

            Case "1", "ON"
                Return State.ON

            Case Else
                ' Unrecognised replies throw rather than returning a default state.
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))

        End Select

    End Function

    ''' <summary>
    ''' Starts the user calibration without waiting. TG_GetUserCalibrationState can be polled for
    ''' its state.
    ''' </summary>
    Public Overridable Sub TG_PerformUserCal()
        Write("TG:USER:CALibration")
    End Sub

    ''' <summary>
    ''' Starts the ALC attenuation calibration. TG_GetALCAttenuationCalState reads its state back.
    ''' </summary>
    Public Overridable Sub TG_PerformALCAttenuationCal()
        Write("TG:ALC:ATTen:CALibration")
    End Sub

    ''' <summary>
    ''' This write uses the GEN prefix, not the TG prefix used by the other tracking generator
    ''' calibration commands.
    ''' </summary>
    Public Overridable Sub TG_PerformSourceCal()
        Write("GEN:SOURce:CALibration")
    End Sub

    ''' <summary>
    ''' Starts source verification. TG_GetSourceVerificationCalState reads its state back.
    ''' </summary>
    Public Overridable Sub TG_PerformSourceVerification()
        Write("TG:SOURce:VERification")
    End Sub

    ''' <summary>
    ''' Returns the state text unparsed, so callers must interpret values such as 0/1 themselves.
    ''' </summary>
    Public Overridable Function TG_GetTGSourceCalState() As String

        Dim response As String = String.Empty
        Query("SENSE:TG:SOURce:CALibration:STATe?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the ALC attenuation calibration state as trimmed text.
    ''' </summary>
    Public Overridable Function TG_GetALCAttenuationCalState() As String

        Dim response As String = String.Empty
        Query("SENSE:TG:ALC:ATTen:CALibration:STATe?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the source verification state as trimmed text.
    ''' </summary>
    Public Overridable Function TG_GetSourceVerificationCalState() As String

        Dim response As String = String.Empty
        Query("SENSE:TG:SOURce:VERification:STATe?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Returns the user calibration state as trimmed text.
    ''' </summary>
    Public Overridable Function TG_GetUserCalibrationState() As String

        Dim response As String = String.Empty
        Query("SENSE:TG:USER:CALibration:STATe?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Runs the tracking generator self-test and returns the raw reply through response.
    ''' </summary>
    Public Overridable Sub TG_SelfTest(ByRef response As String, ByRef overallFailFlag As Boolean)

        'This function performs the self test for the Tracking Generator Part

        'Request the self test
        Write("INITiate:TG:SELFtest?")

        'Install empirical delay
        System.Threading.Thread.Sleep(3 * 1000)

        response = ""
        ' The reply is read after a fixed 3 s wait rather than through Query, so the write and
        ' read are separate steps.
        Read(response)

        Dim cntrList As String() = Split(response, ",")

        'Check for overall pass failure
        If Val(cntrList(0)) = 2 Then
            ' Only a first field equal to 2 counts as a pass. Val returns 0 for non-numeric text,
            ' so an empty or malformed reply sets the fail flag.
            overallFailFlag = False
        Else
            overallFailFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Switches the generator output on and waits a fixed delay, with no readback.
    ''' </summary>
    Public Overridable Sub TG_SetRFOutputOn()
        Write("INITiate:TGENerator ON")

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Switches the generator output off and waits a fixed delay, with no readback.
    ''' </summary>
    Public Overridable Sub TG_SetRFOutputOff()
        Write("INITiate:TGENerator OFF")

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub TG_SetPower(ByVal powerInDBm As Single)
        ' The power is formatted with Single.ToString, which follows the current culture's decimal
        ' separator.
        Write("TGENerator:OUTput:POWer " & powerInDBm.ToString())

        ValidateQueryResponse("TGENerator:OUTput:POWer", powerInDBm, "Set TG Power")
    End Sub

    ''' <summary>
    ''' Parses the power reply with ConvertStringToDecimal.
    ''' </summary>
    Public Overridable Function TG_GetPower() As Decimal

        Dim response As String = String.Empty
        Query("TGENerator:OUTput:POWer?", response)

        Return ConvertStringToDecimal(response)

    End Function

    Public Overridable Sub TG_SetState(ByVal tgState As State)
        ' Substring(1) removes the first character of the State name. The validation below expects
        ' the enum's integer value instead.
        Write("TGENerator:STATe " & tgState.ToString().Substring(1))

        ValidateQueryResponse("TGENerator:STATe", CInt(tgState), "Set TG State")
    End Sub

    ''' <summary>
    ''' Accepts 0/1 or OFF/ON and throws on anything else.
    ''' </summary>
    Public Overridable Function TG_GetState() As State
        Dim response As String = String.Empty
        Query("TGENerator:STATe?", response)

        Select Case response.Trim.ToUpper

            Case "0", "OFF"
                Return State.OFF

            Case "1", "ON"
                Return State.ON

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))

        End Select
    End Function

    Public Overridable Sub TG_SetModulationMode(ByVal modulationMode As TGModMode)
        ' The numeric enum value is both written and expected back from the readback.
        Write("SENSe:DEBug:TG:MODulation " & CInt(modulationMode))

        ValidateQueryResponse("SENSe:DEBug:TG:MODulation", CInt(modulationMode), "Set TG Modulation Mode")
    End Sub

    ''' <summary>
    ''' Reads eleven ADC values into the V0 to V10 fields of TGADCResult and also returns the raw
    ''' reply.
    ''' </summary>
    Public Overridable Sub TG_QueryADC(ByRef response As String, ByRef TGADCResult As TGADCStruct)

        'Request TGENerator ADC Query
        Write("FETCh:TGENerator:ADC:Query?")

        'Install empirical delay
        System.Threading.Thread.Sleep(2 * 1000)

        response = ""
        ' Read after a fixed 2 s wait. The raw text is kept in response even if parsing below
        ' fails.
        Read(response)

        Dim cntrList As String() = Split(response, ",")

        ' The reply must have at least 11 comma-separated integers. Fewer fields throw an index
        ' error, and non-numeric text makes CInt throw. Fields after index 10 are ignored.
        TGADCResult.V0 = CInt(cntrList(0))
        TGADCResult.V1 = CInt(cntrList(1))
        TGADCResult.V2 = CInt(cntrList(2))
        TGADCResult.V3 = CInt(cntrList(3))
        TGADCResult.V4 = CInt(cntrList(4))
        TGADCResult.V5 = CInt(cntrList(5))
        TGADCResult.V6 = CInt(cntrList(6))
        TGADCResult.V7 = CInt(cntrList(7))
        TGADCResult.V8 = CInt(cntrList(8))
        TGADCResult.V9 = CInt(cntrList(9))
        TGADCResult.V10 = CInt(cntrList(10))

    End Sub

    ''' <summary>
    ''' Returns the FPGA reply trimmed and unparsed.
    ''' </summary>
    Public Overridable Function TG_GetFPGAVersion() As String
        Dim response As String = String.Empty
        Query("SENSe:TG:FPGA?", response)

        Return response.Trim
    End Function

    ''' <summary>
    ''' Converts the Boolean to 1 or 0, which is both sent and expected back from the readback.
    ''' </summary>
    Public Overridable Sub TG_SetTemperatureStableState(ByVal isStable As Boolean)

        Dim stableState As Int32 = 0

        If isStable Then
            stableState = 1
        Else
            stableState = 0
        End If

        Write("SENSe:VSGSPA:TEMPerature:STABle " & stableState)

        ValidateQueryResponse("SENSe:VSGSPA:TEMPerature:STABle", stableState, "Set TG Temperature Stable State")

    End Sub

    ''' <summary>
    ''' Only a reply of exactly 1 counts as stable. Every other integer returns False.
    ''' </summary>
    Public Overridable Function TG_GetTemperatureStableState() As Boolean

        Dim response As Int32
        QueryInteger("SENSe:VSGSPA:TEMPerature:STABle?", response)

        If response = 1 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' The frequency uses Decimal.ToString, which follows the current culture's formatting.
    ''' </summary>
    Public Overridable Sub TG_SetFrequency(ByVal frequency As Decimal)
        Write("DEBug:TGENerator:FREQuency " & frequency.ToString())

        ValidateQueryResponse("DEBug:TGENerator:FREQuency", frequency, "Set Start Frequency")

    End Sub

    ''' <summary>
    ''' Parses the frequency reply with ConvertStringToDecimal.
    ''' </summary>
    Public Overridable Function TG_GetFrequency() As Decimal

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:FREQuency?", response)

        Return ConvertStringToDecimal(response)

    End Function

    ''' <summary>
    ''' The query text includes a trailing space before the reply is read.
    ''' </summary>
    Public Overridable Function TG_GetTemperature() As Single

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:TEMPerature? ", response)

        Try
            ' Single.Parse follows the current culture. Any parse failure is rethrown as
            ' InstrumentException with the bad reply in its message.
            Return Single.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & response, ex)
        End Try

    End Function

    ''' <summary>
    ''' Accepts 0 to 65535 and throws ArgumentException, not InstrumentException, for out-of-range
    ''' values.
    ''' </summary>
    Public Overridable Sub TG_SetLevelDAC(ByVal dacValue As Integer)

        If dacValue < 0 OrElse dacValue > 65535 Then
            Throw New ArgumentException("Invalid DAC value (" & dacValue.ToString() & ")!  DAC value has to be between 0 - 65535.", "dacValue")
        End If

        ' The command text has two spaces before the value, and nothing is read back, only a fixed
        ' delay.
        Write("DEBug:TGENerator:LEVel:DAC  " & dacValue.ToString())

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function TG_GetLevelDAC() As Integer

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:LEVel:DAC?", response)

        ' Returns the reply converted with Convert.ToInt32, which throws on non-integer text.
        Return Convert.ToInt32(response)
    End Function

    Public Overridable Sub TG_SetALCState(ByVal alcState As ALCState)
        ' Writes the enum's integer value, and the readback is checked against the same number.
        Write("DEBug:TGENerator:ALC " & CInt(alcState))

        ValidateQueryResponse("DEBug:TGENerator:ALC", CInt(alcState), "Set TG ALC State")
    End Sub

    Public Overridable Function TG_GetALCState() As ALCState

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:ALC?", response)

        ' Maps 0/OPEN and 1/CLOSE, in any case after trimming, and throws otherwise.
        Select Case response.Trim.ToUpper

            Case "0", "OPEN"
                Return ALCState.OPEN

            Case "1", "CLOSE"
                Return ALCState.CLOSE

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))

        End Select

    End Function

    ''' <summary>
    ''' Unlike the other getters, this returns the reply without trimming it.
    ''' </summary>
    Public Overridable Function TG_GetAdcVoltages() As String

        Dim response As String = String.Empty
        Query("DEBug:GARNet:TG:ADC?", response)

        Return response

    End Function

    Public Overridable Sub TG_SetHiAttenuationState(ByVal state As State)

        ' Sends the State name minus its first character, while the readback check below expects
        ' the integer value.
        Write("DEBug:TGENerator:FREQuency:ATTenuation:HI " & state.ToString.Substring(1))

        ValidateQueryResponse("DEBug:TGENerator:FREQuency:ATTenuation:HI", CInt(state), "Set TG Hi Attenuation State")

    End Sub

    ''' <summary>
    ''' Accepts 0/1 or OFF/ON for the high attenuation state.
    ''' </summary>
    Public Overridable Function TG_GetHiAttenuationState() As State

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:FREQuency:ATTenuation:HI?", response)

        Select Case response.Trim.ToUpper

            Case "0", "OFF"
                Return State.OFF

            Case "1", "ON"
                Return State.ON

            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))

        End Select

    End Function

    ''' <summary>
    ''' Accepts 0 to 30 inclusive. Out-of-range values throw before anything is written.
    ''' </summary>
    Public Overridable Sub TG_SetLowAttenuationValue(ByVal attenValue As Integer)

        If attenValue < 0 OrElse attenValue > 30 Then
            Throw New ArgumentException("Invalid Low Attenuation value (" & attenValue.ToString() & ")!  Attenuation value has to be between 0 - 30.", "attenValue")
        End If

        Write("DEBug:TGENerator:FREQuency:ATTenuation:LOW " & attenValue.ToString())

        ValidateQueryResponse("DEBug:TGENerator:FREQuency:ATTenuation:LOW", attenValue, "Set TG Low Attenuation Value")

    End Sub

    ''' <summary>
    ''' Returns the low attenuation reply converted with Convert.ToInt32.
    ''' </summary>
    Public Overridable Function TG_GetLowAttenuationValue() As Integer

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:FREQuency:ATTenuation:LOW?", response)

        Return Convert.ToInt32(response)

    End Function

    ''' <summary>
    ''' Uses the same 0 to 30 range and readback check as the low attenuation setter.
    ''' </summary>
    Public Overridable Sub TG_SetMidAttenuationValue(ByVal attenValue As Integer)

        If attenValue < 0 OrElse attenValue > 30 Then
            Throw New ArgumentException("Invalid Mid Attenuation value (" & attenValue.ToString() & ")!  Attenuation value has to be between 0 - 30.", "attenValue")
        End If

        Write("DEBug:TGENerator:FREQuency:ATTenuation:MID " & attenValue.ToString())

        ValidateQueryResponse("DEBug:TGENerator:FREQuency:ATTenuation:MID", attenValue, "Set TG Mid Attenuation Value")

    End Sub

    ''' <summary>
    ''' Returns the mid attenuation reply converted with Convert.ToInt32.
    ''' </summary>
    Public Overridable Function TG_GetMidAttenuationValue() As Integer

        Dim response As String = String.Empty
        Query("DEBug:TGENerator:FREQuency:ATTenuation:MID?", response)

        Return Convert.ToInt32(response)

    End Function

    'Tracking Generator Cal Data Strings

    Public Overridable Sub TG_SendALCCalibrationData(ByVal calData As String)

        ' calData is appended as-is, so the caller must pass it already formatted for the
        ' instrument.
        Write("DEBug:GARNet:TG:DETCal " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendAttenuatorCalibrationData(ByVal calData As String)

        ' Sends the attenuator calibration string. Over a TCP/IP socket interface it waits the
        ' long delay as well as the normal one.
        Write("DEBug:GARNet:TG:OUTPutattncal " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        ' The extra wait applies only when InterfaceType is TcpipSocket. Other interfaces return
        ' after EMPIRICAL_DELAY.
        If Me.InterfaceType = InstrumentObject.HWInterfaceType.TcpipSocket Then System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendDACCalibrationData(ByVal calData As String)

        ' Sends the DAC calibration string and waits.
        Write("DEBug:TG:CALibration:DAC " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendFirstAttenuatorCalibrationData(ByVal calData As String)

        ' Sends the first block of attenuator calibration data. Later blocks go through
        ' TG_SendNextAttenuatorCalibrationData.
        Write("DEBug:TG:CALibration:ATTENFirst " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendNextAttenuatorCalibrationData(ByVal calData As String)

        ' Sends a following block of attenuator calibration data.
        Write("DEBug:TG:CALibration:ATTENNext " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_StopAttenuatorCalibration()

        ' The same command family with no data. The method name marks it as the end of the
        ' attenuator sequence.
        Write("DEBug:TG:CALibration:ATTENuation")

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendFirstDACCalibrationData(ByVal calData As String)

        ' Sends the first block of DAC calibration data.
        Write("DEBug:TG:CALibration:DACFirst " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendNextDACCalibrationData(ByVal calData As String)

        ' Sends a following block of DAC calibration data.
        Write("DEBug:TG:CALibration:DACNext " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_StopDACCalibration()

        ' The same command name as TG_SendDACCalibrationData but with no data appended.
        Write("DEBug:TG:CALibration:DAC")

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendTemperatureCompensationCalibrationData()

        ' Takes no data and sends only the command, then waits.
        Write("SENSe:DEBug:TG:TEMPerature:COMPensation")

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendFirstTemperatureCompensationCalibrationData(ByVal calData As String)

        ' Sends the first block of temperature compensation data.
        Write("SENSe:DEBug:TG:TEMPerature:COMPFirst " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Sub TG_SendNextTemperatureCompensationCalibrationData(ByVal calData As String)

        ' Sends a following block of temperature compensation data and waits the fixed delay.
        Write("SENSe:DEBug:TG:TEMPerature:COMPNext " & calData)

        'Install empirical delay
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub


#End Region

End Class
