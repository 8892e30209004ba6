' Adds diagnostic and calibration commands, capability lookups, small hex-string helpers and many
' supporting enums to the Rendalor_MG36200x partial class. Each instrument method builds a
' colon-separated command string from fixed text plus an enum-selected suffix or argument, then
' hands it to the base class's Query, QueryBoolean, WriteOPC or WriteOPCExtraDelay. Most queries
' strip carriage returns and line feeds from the reply before returning it. The setters sleep for
' EMPIRICAL_DELAY after writing, so each call blocks the calling thread. Several enums reach the
' instrument through their names or numeric values, so renaming or reordering members changes what
' is sent or which value is looked up.
Option Explicit On

Imports System.Threading
Imports Rendalor.Instrument

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator
#Region "'Rendalor specific methods"

    ''' <summary>
    ''' Only the first three members pick a suffix in GetDebugCalALC. Shaper readings and ADC
    ''' readings are fetched through GetDebugCalALC_ShaperDAC and GetDebugCalALC_ADC, which each
    ''' take an extra argument to build their command.
    ''' </summary>
    Public Enum CalALCType
        ALC_DETECTOR_BREAK_POINT
        ALC_LEVEL
        ALC_OFFSET
        ALC_SHAPER
        ALC_ADC
    End Enum

    ''' <summary>
    ''' Appends the member's suffix to the ALC debug prefix, sends the result with Query and returns
    ''' the reply. For example, ALC_LEVEL produces ":DIAGnostic:DEBug:ALC:LEVel?".
    ''' </summary>
    Public Overridable Function GetDebugCalALC(ByVal eCalAlcType As CalALCType) As String
        Dim ans As String = String.Empty

        Dim sendString As String = ":DIAGnostic:DEBug:ALC:"
        Select Case eCalAlcType
            Case CalALCType.ALC_DETECTOR_BREAK_POINT : sendString &= "BREakpoint?"
            Case CalALCType.ALC_LEVEL : sendString &= "LEVel?"
            Case CalALCType.ALC_OFFSET : sendString &= "OFFset?"
        End Select

        Query(sendString, ans)
        ' Replace removes every carriage return and line feed anywhere in the reply, not only
        ' trailing ones. A reply that legitimately spans several lines therefore comes back joined
        ' into one string.
        ans = ans.Replace(ControlChars.Cr, "")
        ans = ans.Replace(ControlChars.Lf, "")

        Return ans

    End Function


    ''' <summary>
    ''' Enter Shaper CAL DAC values for Attenuation points selected by Attenuator Range and Freq
    ''' </summary>
    ''' <param name="value">Table of DAC values for given Attenuator Range. Min DAC=0, Max DAC=65535</param>
    Public Overridable Sub SetDebugCalALC_ShaperDAC(ByVal ShaperDACNum As ShaperDACNumber, ByVal value As Integer)

        ' The DAC number is the enum's integer value followed directly by a space and the value.
        ' For example, an enum value of 3 and a value of 1200 give ":DIAGnostic:DEBug:ALC:SHAPer3
        ' 1200". The value is formatted exactly as given, with no clamping, so keeping it inside
        ' the DAC range is the caller's job.
        Dim sendString As String = ":DIAGnostic:DEBug:ALC:SHAPer" & Convert.ToInt32(ShaperDACNum).ToString() & " " &
                    "" & value.ToString()

        ' WriteOPC receives the command and 60 unchanged. The following sleep adds a further fixed
        ' pause after it returns, so every shaper write costs at least EMPIRICAL_DELAY.
        WriteOPC(sendString, 60)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Query Shaper CAL DAC values for Attenuation points selected by Attenuator Range and Freq
    ''' </summary>
    Public Overridable Function GetDebugCalALC_ShaperDAC(ByVal ShaperDACNum As ShaperDACNumber) As String

        Dim ans As String = String.Empty
        ' The query uses the same numbering as the setter, so a shaper value of 3 reads back with
        ' "...:SHAPer3?". The reply is cleaned of CR/LF the same way as in the other getters.
        Dim sendString As String = ":DIAGnostic:DEBug:ALC:SHAPer" & Convert.ToInt32(ShaperDACNum).ToString() & "?"

        Query(sendString, ans)
        ans = ans.Replace(ControlChars.Cr, "")
        ans = ans.Replace(ControlChars.Lf, "")

        Return ans
    End Function

#Region "Debug Cal specific methods"

    ''' <summary>
    ''' The member names are sent as text. GetDebugCalALC_ADC turns each underscore into a space, so
    ''' Log_Level_Cal goes out as "Log Level Cal". Renaming a member therefore changes the command
    ''' the instrument receives.
    ''' </summary>
    Public Enum CalALCADCInputType
        Level_Detect
        Log_Level
        ALC_Amp
        ALC_Amp_Cal
        ALC_Out
        Limit
        Log_Level_Cal
    End Enum

    Public Overridable Function GetDebugCalALC_ADC(ByVal CalAlcAdcInputParam As CalALCADCInputType) As String

        Dim ans As String = String.Empty

        ' ToString returns the member name rather than its number, and every underscore becomes a
        ' space, so ALC_Amp_Cal becomes "ALC Amp Cal".
        Dim CalParam As String = CalAlcAdcInputParam.ToString().Replace("_", " ")
        ' The parameter is wrapped in double quotes; in VB, a doubled quote inside a literal
        ' produces one quote. ALC_Out yields :DIAGnostic:DEBug:ALC:ADC? "ALC Out".
        Dim sendString As String = ":DIAGnostic:DEBug:ALC:ADC? """ & CalParam & """"
        Query(sendString, ans)
        ans = ans.Replace(ControlChars.Cr, "")
        ans = ans.Replace(ControlChars.Lf, "")

        Return ans
    End Function

#End Region


#Region "CalFrequency steps"
    ''' <summary>
    ''' Frequency CAL data for RF step attenuator.
    ''' PLO and RF CALS are dependent on frequency and this is a storage place to save the base frequency tables
    ''' Once complete, the frequencies will be interpolated for the specific CW frequencies selected by the user
    ''' </summary>
    ''' <remarks>Freq CAL data is found at Factory L address 600h area. Once we save these small tables, we then can program Factory H address 0h =-255 - specific slot (Frequency step 0-255)</remarks>
    Public Enum CalFrequencyType
        ''' <summary>
        ''' Only the Select statements in the setter and getter use these numbers, and only to
        ''' choose between the PTUNe and YAMPlitude command paths. The numeric value itself is never
        ''' sent.
        ''' </summary>
        PTUNe_DATA = 1
        YAMPlitude_DATA = 2
    End Enum

    ''' <summary>
    ''' Select Factory L address 600h area that stores the frequency steps specified here
    ''' </summary>
    ''' <param name="CalFreq_String">Table of values for a given frequency range.</param>
    Public Overridable Sub SetCalFreqPTUN_YAMP_Data(ByVal CalFreq As CalFrequencyType, ByVal CalFreq_String As String)
        ' The chosen member adds its path, then the data string is appended after a space inside
        ' single quotes. For example, PTUNe_DATA with "A,B" sends
        ' ":DIAGnostic:CALibration:FREQuency:PTUNe:DATA 'A,B'". Single quotes inside
        ' CalFreq_String are not escaped.
        Dim sendString As String = ":DIAGnostic:CALibration:FREQuency:"
        Select Case CalFreq
            Case CalFrequencyType.PTUNe_DATA : sendString &= "PTUNe:DATA"
            Case CalFrequencyType.YAMPlitude_DATA : sendString &= "YAMPlitude:DATA"
        End Select

        ' WriteOPCExtraDelay receives 2 and 60 unchanged. The sleep afterwards adds
        ' EMPIRICAL_DELAY on top of whatever wait that call performs.
        WriteOPCExtraDelay(sendString & " '" & CalFreq_String & "'", 2, 60)
        Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Mirrors the setter's path with a trailing "?". It returns the stored table as one string
    ''' with all CR/LF removed, so it can be compared with or passed back to
    ''' SetCalFreqPTUN_YAMP_Data.
    ''' </summary>
    Public Overridable Function GetCalFreqPTUN_YAMP_Data(ByVal CalFreq As CalFrequencyType) As String

        Dim ans As String = String.Empty
        Dim sendString As String = ":DIAGnostic:CALibration:FREQuency:"
        Select Case CalFreq
            Case CalFrequencyType.PTUNe_DATA : sendString &= "PTUNe:DATA?"
            Case CalFrequencyType.YAMPlitude_DATA : sendString &= "YAMPlitude:DATA?"
        End Select

        Query(sendString, ans)
        ans = ans.Replace(ControlChars.Cr, "")
        ans = ans.Replace(ControlChars.Lf, "")

        Return ans
    End Function

#End Region
#End Region


    ''' <summary>
    ''' GetALCStatus produces these from three-letter replies: LEVEL from "LEV", UNLEVEL from "UNL"
    ''' and FIXED_GAIN from "FIX".
    ''' </summary>
    Public Enum ALCStatus
        LEVEL
        UNLEVEL
        FIXED_GAIN
    End Enum
    ''' <summary>
    ''' Maps the ALC status reply to an ALCStatus value. Any other reply raises InstrumentException,
    ''' carrying the raw response and the command, instead of returning a default.
    ''' </summary>
    Public Overridable Function GetALCStatus() As ALCStatus

        Dim ans As String = String.Empty
        Dim sendString As String = ":DIAGnostic:DEBug:ALC:STATus?"

        Query(sendString, ans)

        Dim resultALCstatus As ALCStatus
        ' The comparison is case-insensitive because of ToUpper, but it must match the whole
        ' string. Unlike the other getters, this reply is not stripped of CR/LF, so the text must
        ' be exactly the three letters.
        Dim normalizedAnswer As String = ans.ToUpper()

        If (normalizedAnswer = "LEV") Then
            resultALCstatus = ALCStatus.LEVEL
        ElseIf (normalizedAnswer = "UNL") Then
            resultALCstatus = ALCStatus.UNLEVEL
        ElseIf (normalizedAnswer = "FIX") Then
            resultALCstatus = ALCStatus.FIXED_GAIN
        Else
            Throw New InstrumentException("Invalid response received from 'GetALCStatus' method (Response = " & ans & ")", sendString)
        End If

        Return resultALCstatus
    End Function

    ''' <summary>
    ''' Returns the boolean that QueryBoolean writes into protectionTripped. If QueryBoolean throws
    ''' anything, it is rethrown as InstrumentException naming the command, and the original
    ''' exception is not attached.
    ''' </summary>
    Public Overridable Function IsPowerProtectionTripped() As Boolean
        Dim protectionTripped As Boolean = False
        Try
            QueryBoolean(":POWer:PROTection:TRIPped?", protectionTripped)
        Catch e As Exception
            Dim msg As String = "Invalid response received from 'IsPowerProtectionTripped' method " & _
                                "(Response = " & protectionTripped.ToString() & ")"
            Throw New InstrumentException(msg, ":POWer:PROTection:TRIPped?")
        End Try

        Return protectionTripped
    End Function

    Public Enum DownConverterType
        NO_DOWN_CONVERTER = 0
        DDC_OPT_04
        HET_OPT_05
    End Enum

    ''' <summary>
    ''' Reads the option list through GetOptions and reports which down-converter option is present.
    ''' NO_DOWN_CONVERTER is returned when neither code appears.
    ''' </summary>
    Public Overridable Function CheckDownConverterOption() As DownConverterType
        Dim options As String = GetOptions()
        ' Split produces the exact comma-separated tokens. Contains is the LINQ
        ' Enumerable.Contains on the array, so a code only matches a token equal to "0004" or
        ' "0005". A token carrying surrounding spaces does not match.
        Dim optCodes = options.Split(","c)

        ' "0004" is tested first, so an option string that contains both codes reports DDC_OPT_04.
        If optCodes.Contains("0004") Then
            Return DownConverterType.DDC_OPT_04
        ElseIf optCodes.Contains("0005") Then
            Return DownConverterType.HET_OPT_05
        Else
            Return DownConverterType.NO_DOWN_CONVERTER
        End If

    End Function


    ''' <summary>
    ''' Converts a hex string, optionally prefixed with "#H" and optionally containing a fractional
    ''' part after a point, into a Decimal by summing each digit times a power of 16. For example,
    ''' "#H1A.8" gives 1*16 + 10*1 + 8/16 = 26.5.
    ''' </summary>
    Private Function ConvertHex(ByVal HexString As String) As Decimal

        Dim StrHexWord As String = String.Empty
        Dim StrHexPortion As String = String.Empty

        Dim dblhex As Decimal
        Dim i As Integer

        Dim Digits As Integer = 0
        Dim numbase As Integer = 16
        Dim bContainsDecimal As Boolean = False
        Dim currPower As Integer = 0

        ' The point must appear after at least one character to be split off, because the test is
        ' IndexOf > 0. "#H" is removed separately from both halves.
        If (HexString.IndexOf(".") > 0) Then
            StrHexPortion = HexString.Substring(HexString.IndexOf(".") + 1)
            StrHexPortion = StrHexPortion.Replace("#H", "")
            StrHexWord = HexString.Substring(0, HexString.IndexOf("."))
            StrHexWord = StrHexWord.Replace("#H", "")
            bContainsDecimal = True
        Else
            StrHexWord = HexString
            StrHexWord = StrHexWord.Replace("#H", "")
            bContainsDecimal = False
        End If

        ' Digits holds the index of the last character, so the first character takes power Digits
        ' and the last takes power 0. For "1A", that is 1*16^1 + 10*16^0 = 26.
        Digits = StrHexWord.Length - 1
        currPower = Digits

        Dim arrHexWord() As Char = StrHexWord.ToCharArray()

        dblhex = 0
        i = 0
        Do While (i <= Digits)
            ' Convert.ToInt32 with base 16 parses each character as a single hex digit in either
            ' case. A non-hex character throws FormatException.
            dblhex = dblhex + (Convert.ToInt32(arrHexWord(i), 16) * Math.Pow(numbase, currPower))
            currPower -= 1
            i += 1
        Loop

        'if contains decimal, convert and add if needed
        If (bContainsDecimal) Then
            Dim arrHexPortion() As Char = StrHexPortion.ToCharArray()
            Digits = StrHexPortion.Length - 1 ' need this, used in next loop
            ' reset current exponent and index to start at 1
            currPower = 1
            i = 0
            Do While (i <= Digits)
                ' Fractional digits use negative powers starting at -1, so ".8" adds 8*16^-1 = 0.5
                ' and ".08" adds 8*16^-2 = 0.03125.
                dblhex = dblhex + (Convert.ToInt32(arrHexPortion(i), 16) * Math.Pow(numbase, -currPower))
                currPower += 1 ' Don't forget to increment our power of our base!
                i += 1
            Loop
        End If

        Return dblhex

    End Function

    ''' <summary>
    ''' Strips "#H", parses both strings as base-16 Int32, adds them and returns the sum as hex. For
    ''' example, "#H0F" plus "#H01" gives 15 + 1 = 16, returned as "10" with no "#H" prefix.
    ''' </summary>
    Private Function AddHexNumbers(ByVal hexNum1 As String, ByVal hexNum2 As String) As String

        Dim numInt1 As Integer
        Dim numInt2 As Integer
        Dim numInt3 As Integer

        Dim strAns As String = String.Empty

        hexNum1 = hexNum1.Replace("#H", "")
        hexNum2 = hexNum2.Replace("#H", "")
        ' Base-16 parsing accepts at most eight digits. An eight-digit value with its top bit set,
        ' such as "FFFFFFFF", is read as a negative Int32, here -1.
        numInt1 = Convert.ToInt32(hexNum1, 16)
        numInt2 = Convert.ToInt32(hexNum2, 16)
        numInt3 = numInt1 + numInt2
        ' Convert.ToString with base 16 returns lowercase digits without leading zeros.
        ' ClearUnsetBit uses Hex, which returns uppercase, so the two helpers' outputs differ in
        ' case.
        strAns = Convert.ToString(numInt3, 16)

        Return strAns

    End Function

    ''' <summary>
    ''' Tests one bit of a hex word given as a string with or without "#H". For example, "#H14" is
    ''' 20, binary 10100: bit 2 gives 20 And 4 = 4, which is True, and bit 0 gives 20 And 1 = 0,
    ''' which is False.
    ''' </summary>
    Private Function IsBitSet(ByVal CurrHexWord As String, ByVal bitPosition As UInteger) As Boolean

        ' powerVal holds 2^bitPosition as a Double boxed in an Object. The And comparison is
        ' therefore resolved at run time, with the Double converted to an integer before masking.
        Dim powerVal As Object = Math.Pow(2, CDbl(bitPosition))
        Dim currNumber As Integer
        Dim result As Boolean

        Dim currHex As String = CurrHexWord.Replace("#H", "")

        ' convert from hex to decimal
        currNumber = Convert.ToInt32(currHex, 16)

        ' check anded value with power of 2 to see if bit is set
        result = CBool(((currNumber And powerVal) = (powerVal)))

        Return result

    End Function

    ''' <summary>
    ''' Clears the bit at bitPosition and returns the word as uppercase hex without a "#H" prefix.
    ''' For example, "#H1F" with bit 3 gives 31 And Not 8 = 23, returned as "17". A bit that is
    ''' already clear leaves the number unchanged.
    ''' </summary>
    Private Function ClearUnsetBit(ByVal CurrHexWord As String, ByVal bitPosition As UInteger) As String

        ' The shift operates on a 32-bit Integer, so only positions 0 through 31 address distinct
        ' bits.
        Dim CurrHex As String = CurrHexWord.Replace("#H", "")

        ' convert from hex to decimal
        Dim currNumber As Integer = Convert.ToInt32(CurrHex, 16)

        ' AND with complement of 1 left shifted 'bitPosition' times = clears the bit at 'bitPosition' in currNumber
        Dim ansNumber As Integer = (Not (1 << CInt(bitPosition))) And currNumber

        ' convert back to hex
        Return Hex(ansNumber)

    End Function


    ''' <summary>
    ''' Reports whether the frequency, given in MHz, exactly equals one of the listed values.
    ''' Decimal equality ignores trailing zeros, so 12.50 matches 12.5, but 12.5001 does not. The
    ''' ByRef argument is only read and is never changed.
    ''' </summary>
    Public Function IsBandSwitchPoint(ByRef FrequencyInMHz As Decimal) As Boolean

        Dim isBswp As Boolean = False

        Select Case FrequencyInMHz
            Case 10 : isBswp = True
            Case 12.5D : isBswp = True
            Case 15.625D : isBswp = True
            Case 22.5D : isBswp = True
            Case 31.25D : isBswp = True
            Case 43.75D : isBswp = True
            Case 62.5D : isBswp = True
            Case 87.5D : isBswp = True
            Case 125 : isBswp = True
            Case 175 : isBswp = True
            Case 250 : isBswp = True
            Case 350 : isBswp = True
            Case 500 : isBswp = True
            Case 700 : isBswp = True
            Case 1000 : isBswp = True
            Case 1400 : isBswp = True
            Case 2000 : isBswp = True
            Case 3200 : isBswp = True
            Case 5000 : isBswp = True
            Case 8000 : isBswp = True
            Case 12600 : isBswp = True
            Case 20000 : isBswp = True
            Case 25000 : isBswp = True
            Case 30000 : isBswp = True
            Case 32000 : isBswp = True
            Case 40000 : isBswp = True
            Case 43500 : isBswp = True
            Case 52000 : isBswp = True
            Case 56000 : isBswp = True
            Case 64000 : isBswp = True
            Case 80000 : isBswp = True
            Case Else : isBswp = False
        End Select

        Return isBswp

    End Function


    ''' <summary>
    ''' Returns the maximum specified power for a frequency in Hz. The frequency is first checked
    ''' against the instrument's limits from GetMinMaxFrequency, and the value is then looked up by
    ''' ModelNumber, frequency band and the two flags hasStepAtten and highPowerOpt.
    ''' </summary>
    Public Function GetMaxSpecifiedPower(ByVal freqInHz As Decimal) As Double

        Dim minFrequency As Decimal = Me.GetMinMaxFrequency(MinMax.MIN_)
        Dim maxFrequency As Decimal = Me.GetMinMaxFrequency(MinMax.MAX_)

        ' Both limits are inclusive. Only a frequency strictly below the minimum or strictly above
        ' the maximum throws ArgumentException, which names freqInHz and includes the model and
        ' both frequencies in its message.
        If freqInHz < minFrequency Then
            Dim msg As String = "Error occurred in the GetMaxSpecifiedPower method: " & _
                        "the function was asked for the max specified power at " & _
                        "a frequency which is less than the minimum frequency supported by the " & Me.ModelNumber & " instrument. " & _
                        Environment.NewLine & _
                        "The minimum frequency supported by this synthesizer is: " & minFrequency & " Hz, " & _
                        "but the method was asked for the max specified power at " & freqInHz & " Hz."
            Throw New ArgumentException(msg, "freqInHz")
        ElseIf freqInHz > maxFrequency Then
            Dim msg As String = "Error occurred in the GetMaxSpecifiedPower method: " & _
                        "the function was asked for the max specified power at " & _
                        "a frequency which is greater than the maximum frequency supported by the " & Me.ModelNumber & " instrument." & _
                        Environment.NewLine & _
                        "The maximum frequency supported by this synthesizer is: " & maxFrequency & " Hz, " & _
                        "but the method was asked for the max specified power at " & freqInHz & " Hz."
            Throw New ArgumentException(msg, "freqInHz")

        Else

            ' The model string must exactly match one of the three cases. Inside each case, the
            ' four branches cover the four flag combinations in a fixed order: both set, only
            ' highPowerOpt, only hasStepAtten, then neither.
            Select Case ModelNumber

                ' Bands are below 2 GHz, 2 to 10 GHz inclusive, above 10 up to 18 GHz, and
                ' anything higher up to the instrument maximum. For example, 5 GHz with only
                ' hasStepAtten set returns 20.
                Case "MG36221A"
                    ' Determine the correct frequency band for freqInHz.  
                    If freqInHz < 2000000000D Then
                        ' low band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 19
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 20
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 19
                        Else
                            Return 20
                        End If
                    ElseIf (freqInHz >= 2000000000D And freqInHz <= 10000000000D) Then
                        ' mid band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 30
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 30
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 20
                        Else
                            Return 21
                        End If
                    ElseIf (freqInHz > 10000000000D And freqInHz <= 18000000000D) Then
                        ' high band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 28
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 30
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 19
                        Else
                            Return 20
                        End If
                    Else
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 27
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 28
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 19
                        Else
                            Return 20
                        End If
                    End If


                ' Uses the same band edges up to 10 GHz, then steps at 20, 25, 35 and 40 GHz, each
                ' inclusive at its top. For example, 15 GHz with only hasStepAtten set returns 15,
                ' and 30 GHz with only highPowerOpt set returns 23.
                Case "MG36241A"
                    ' Determine the correct frequency band for freqInHz.  
                    If freqInHz < 2000000000D Then
                        ' low band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 19
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 20
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 18
                        Else
                            Return 19
                        End If
                    ElseIf (freqInHz >= 2000000000D And freqInHz <= 10000000000D) Then
                        ' mid band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 27
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 29
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 18
                        Else
                            Return 19
                        End If
                    ElseIf (freqInHz > 10000000000D And freqInHz <= 20000000000D) Then
                        ' high band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 22
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 23
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 15
                        Else
                            Return 16
                        End If
                    ElseIf (freqInHz > 20000000000D And freqInHz <= 25000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 19
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 20
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 15
                        Else
                            Return 16
                        End If
                    ElseIf (freqInHz > 25000000000D And freqInHz <= 35000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 21
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 23
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 15
                        Else
                            Return 16
                        End If
                    ElseIf (freqInHz > 35000000000D And freqInHz <= 40000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 18
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 20
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 15
                        Else
                            Return 16
                        End If
                    Else
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 15
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 20
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 15
                        Else
                            Return 16
                        End If
                    End If

                ' Extends the band steps up to 55 and 62 GHz, with the final Else covering
                ' everything above 62 GHz. For example, 50 GHz with both flags set returns 11, and
                ' 60 GHz with neither flag set returns 7.
                Case "MG36271A"
                    ' Determine the correct frequency band for freqInHz.  
                    If freqInHz < 2000000000D Then
                        ' low band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 18
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 14
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 12
                        Else
                            Return 13
                        End If
                    ElseIf (freqInHz >= 2000000000D And freqInHz <= 10000000000D) Then
                        ' mid band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 18
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 14
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 12
                        Else
                            Return 13
                        End If
                    ElseIf (freqInHz > 10000000000D And freqInHz <= 20000000000D) Then
                        ' high band
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 18
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 11
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 10
                        Else
                            Return 11
                        End If
                    ElseIf (freqInHz > 20000000000D And freqInHz <= 25000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 13
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 11
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 10
                        Else
                            Return 11
                        End If
                    ElseIf (freqInHz > 25000000000D And freqInHz <= 35000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 13
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 11
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 10
                        Else
                            Return 11
                        End If
                    ElseIf (freqInHz > 35000000000D And freqInHz <= 40000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 13
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 10
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 9
                        Else
                            Return 10
                        End If
                    ElseIf (freqInHz > 40000000000D And freqInHz <= 55000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 11
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 9
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 8
                        Else
                            Return 9
                        End If
                    ElseIf (freqInHz > 55000000000D And freqInHz <= 62000000000D) Then
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 11
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 8
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 7
                        Else
                            Return 7
                        End If
                    Else
                        If (hasStepAtten And highPowerOpt) = True Then
                            Return 7
                        ElseIf (Not hasStepAtten And highPowerOpt) = True Then
                            Return 6
                        ElseIf (hasStepAtten And Not highPowerOpt) = True Then
                            Return 5
                        Else
                            Return 5
                        End If
                    End If

            End Select

        End If

    End Function


#Region "IRendalorSignalGenerator Members"

#Region "ALCStatusBits"

    ''' <summary>
    ''' Members are numbered 0 to 4 explicitly, so renumbering or reordering them changes which
    ''' value each name carries wherever the integer is used.
    ''' </summary>
    Public Enum CPUStatusBits
        ALCLeveled = 0
        EXT10MHzDetectActiveLow = 1
        Lock10MHz = 2
        Lock100MHzPLL = 3
        FrequencyLockState = 4
    End Enum

    Public Enum CPUStatusBitsAt0x154
        EXT10MHzDetectActiveLow = 0
        RFUnleveledBit1 = 1
        Lock100MHzPLL = 2
        Lock100MHzPLLFrqModule = 3
        Lock10MHz = 4
        Det1600MHzFromRef = 5
        Det100MHzFromRef = 6
        RFUnleveledBit7 = 7
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, with the following member implicitly 2. A variable of this type left
    ''' at its default holds 0, which matches no member.
    ''' </summary>
    Public Enum DROLoopControl ' As UInteger
        LoopControl1 = 1
        LoopControl2
    End Enum

    ''' <summary>
    ''' ACQ is 1, and LOCK and ERR follow implicitly as 2 and 3. The default value 0 matches none of
    ''' them.
    ''' </summary>
    Public Enum DROLockStatus ' As UInteger
        ACQ = 1
        LOCK
        ERR
    End Enum


#End Region

#Region "N-type bands specific"
#End Region


    ''' <summary>
    ''' Each member's integer value equals the number in its name, from 0 to 110 in steps of 10.
    ''' Converting a member to Integer therefore yields that number directly.
    ''' </summary>
    Public Enum Attenuation
        ATT_0_DBM = 0
        ATT_10_DBM = 10
        ATT_20_DBM = 20
        ATT_30_DBM = 30
        ATT_40_DBM = 40
        ATT_50_DBM = 50
        ATT_60_DBM = 60
        ATT_70_DBM = 70
        ATT_80_DBM = 80
        ATT_90_DBM = 90
        ATT_100_DBM = 100
        ATT_110_DBM = 110
    End Enum


    Public Enum CalAmplitudeType
        AMPL_ALC_DATA
        AMPL_BREAKPOINT_DATA
        AMPL_FLATNESS_DATA
        AMPL_OFFSET_DATA
        AMPL_SHAPER_DATA
    End Enum

#Region "AM Modulation"
    Public Enum AM_Ext_Sensitivity_Cal_Dac
        DACA_Sensitivity
        DACB_Calibration
    End Enum


    Public Enum AMModulationType
        LINear
        LOGarithmic
    End Enum

    Public Enum AMModulationSource
        INTernal
        EXTernal
    End Enum

    Public Enum AMModProcParamInputs
        AM_Meter_Raw
        AM_Meter_Corrected
        AM_Ext_Linear_Corrected
        AM_Ext_Log_Corrected
    End Enum

#End Region

#Region "PowerParams"

    Public Enum CalLogAmpPowerRange
        HIGH_POWER_RANGE = 1
        MEDIUM_POWER_RANGE
        LOW_POWER_RANGE
    End Enum

    ''' <summary>
    ''' The leading underscores are needed because VB identifiers cannot begin with a digit.
    ''' Implicit numbering makes _16bit 0 and _14bit 1.
    ''' </summary>
    Public Enum ALCDACType
        _16bit
        _14bit
    End Enum

    Public Enum DACType
        MINDAC
        MAXDAC
    End Enum

    Public Enum ALCMode
        INTernal
        DIODe
        DIODe1
        DIODe2
        PMETer
        PMETer1
        PMETer2
        FIXed
    End Enum

    Public Enum ALCCalLevelRanges
        LevelRange0
        LevelRange1
        LevelRange2
        LevelRange3
    End Enum


#End Region

#Region "Power Loss Fixed Table"
    Public Enum DSAAttenVal
        _MIN
        _MAX
    End Enum
#End Region

#End Region

#Region "DPOTs"

    Public Enum DPOT_RegisterLocation
        DACPOTVALUE
        EEPROMVALUE
    End Enum

    ''' <summary>
    ''' Values are pinned explicitly to 1 and 2, so the numbers stay fixed regardless of member
    ''' order.
    ''' </summary>
    Public Enum DPOT_Channel
        RDAC1 = 1
        RDAC2 = 2
    End Enum

    Public Enum DPOT_ModuleRegister
        SWF_DPA
        SWF_DPB
        SWF_DPC
        SWF_DPD
        SWF_DPE
        SWF_DPF
        FEM_DPA
        FEM_DPB
        FEM_DPC
    End Enum

    Public Enum DPOT_ModuleRegFEM70
        FEM70_DPA
        FEM70_DPB
        FEM70_DPC
        FEM70_DPD
        FEM70_DPE
        FEM70_DPF
        FEM70_DPG
        FEM70_DPH
        FEM70_DPJ
    End Enum

    Public Enum DSA_ModuleRegister
        SWF_DSA
        FEM_DSA
    End Enum

    Public Enum DDC_DSA_ModuleRegister
        DDC_DSA1
        DDC_DSA2
    End Enum

    Public Enum DROAuxLDAC
        LDAC1 = 1
        LDAC2 = 2
    End Enum

#End Region

#Region "Searchers"

    ''' <summary>
    ''' Member names match the ModelNumber strings tested in GetMaxSpecifiedPower. Values are
    ''' numbered from 1, so a default of 0 is no model.
    ''' </summary>
    Public Enum EverestModel
        MG36221A = 1
        MG36241A
        MG36271A
    End Enum

    ''' <summary>
    ''' Values are implicit and start at 0, so each member's value equals the channel number given
    ''' in its comment; for example, P3_5V_PwrAmp2A is 6 and BOARD_ID_Voltage is 31. Temperature
    ''' follows at 32. Inserting, removing or reordering a member shifts every later channel.
    ''' </summary>
    Public Enum FEM70_ADC_Channel
        M37_0V         ' Reserved
        M5_0V          ' Reserved
        M3_3V          ' Reserved
        M2_5V          ' Reserved
        P2_5V          ' Reserved
        P3_3V          ' Reserved
        P3_5V_PwrAmp2A       ' Channel 6, for "+3.5V_PA2A" in 36200x Block Diagram
        P3_5V_PwrAmp2B       ' Channel 7, for "+3.5V_PA2B" in 36200x Block Diagram
        P3_5V_PwrAmp2C       ' Channel 8, for "+3.5V_PA2C" in 36200x Block Diagram
        P3_5V_PwrAmp2D       ' Channel 9, for "+3.5V_PA2D" in 36200x Block Diagram
        P4_0V_A            ' Reserved
        P5_0V_AN           ' Reserved
        P5_0V_DA           ' Reserved
        P5_0V_DB           ' Reserved
        P5_0V_PwrAmp1A               ' Channel 14, for "+5V_PA1A" in 36200x Block Diagram
        P5_0V_PwrAmp1B               ' Channel 15, for "+5V_PA1B" in 36200x Block Diagram
        P24_0V        ' Reserved
        BuffAmp_1_Curr_Mon           ' Channel 17, for "BA1_Curr_Mon" in 36200x Block Diagram
        BuffAmp_2_Curr_Mon           ' Channel 18, for "BA2_Curr_Mon" in 36200x Block Diagram
        BuffAmp_3_Curr_Mon           ' Channel 19, for "BA3_Curr_Mon" in 36200x Block Diagram
        VGA_1_Curr_Mon               ' Channel 20, for "VGA1_Curr_Mon" in 36200x Block Diagram
        VGA_2_Curr_Mon               ' Channel 21, for "VGA2_Curr_Mon" in 36200x Block Diagram
        BuffAmp_4_Curr_Mon           ' Channel 22, for "BA4_Curr_Mon" in 36200X Block Diagram
        DvrAmp_1_Curr_Mon            ' Channel 23, for "DA1_Curr_Mon" in 36200x Block Diagram
        PwrAmp_1A_Curr_Mon           ' Channel 24, for "PA1A_Curr_Mon" in 36200x Block Diagram
        PwrAmp_HP_1B_Curr_Mon        ' Channel 25, for "PAHP1B_Curr_Mon" in 36200x Block Diagram
        DvrAmp_2_Curr_Mon            ' Channel 26, for "DA2_Curr_Mon" in 36200x Block Diagram
        PwrAmp_2A_Curr_Mon           ' Channel 27, for "PA2A_Curr_Mon" in 36200x Block Diagram
        PwrAmp_HP_2B_Curr_Mon        ' Channel 28, for "PAHP2B_Curr_Mon" in 36200x Block Diagram
        PwrAmp_HP_2C_Curr_Mon        ' Channel 29, for "PAHP2C_Curr_Mon" in 36200x Block Diagram
        PwrAmp_HP_2D_Curr_Mon        ' Channel 30, for "PAHP2D_Curr_Mon" in 36200x Block Diagram
        BOARD_ID_Voltage             ' Channel 31, "BD_ID" in 36200x Block Diagram
        Temperature
    End Enum

#End Region

#Region "Reference"
    ''' <summary>
    ''' Members are listed from the smallest unit to the largest, so their implicit values 0 through
    ''' 6 increase with unit size.
    ''' </summary>
    Public Enum DwellTimeUnits
        PS
        NS
        US
        MS
        SECS
        MIN
        HR
    End Enum

#End Region


#Region "VBScript Friend Methods Members"

#Region "AMSensitivity"
    ''' <summary>
    ''' The trailing underscore in Default_ is needed because Default is a reserved word in VB.
    ''' </summary>
    Public Enum ExtPMSensitivityParamUnits
        Minimum
        Maximum
        Default_
        Numeric
    End Enum

    ''' <summary>
    ''' The frequency-per-volt units come first as values 0 to 3, followed by Minimum, Maximum and
    ''' Default_ as 4 to 6. Default_ again avoids the reserved word.
    ''' </summary>
    Public Enum ExtFMSensitivityParamUnits
        HZ_Volt
        KHZ_Volt
        MHZ_Volt
        GHZ_Volt
        Minimum
        Maximum
        Default_
    End Enum

#End Region

#End Region


End Class
