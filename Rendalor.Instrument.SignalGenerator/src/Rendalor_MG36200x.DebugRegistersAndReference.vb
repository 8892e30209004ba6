' Adds diagnostic register access and reference-oscillator control to the signal-generator class.
' GetDebugRegister is the shared read path: most readers pick a component and an address string,
' pass them through it, and then decode the raw reply themselves with ConvertHex, bit masks or hex
' parsing. Writers send through SetDebugRegister, Write or WriteOPC, and several of them then
' sleep a fixed empirical delay before returning. SetALCShiftRegister depends on
' GetALCShiftRegisterHex to read the register before it writes it back. The text-reply readers map
' exact words to enum values and throw InstrumentException on anything else.
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Rendalor.Instrument
Imports Rendalor.Utility.SystemUtility
Imports Rendalor.Utility.ValueConverters
Imports Rendalor.Utility.VisaUtility

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base

    'protected Timing Delays


#Region "Get Debug Registers"
    ''' <summary>
    ''' Builds the query from the enum member's name and the caller's address text as given, so
    ''' HWComp.CPU with "84" sends ":DIAGnostic:DEBug:REGister? CPU,84". The raw reply comes back
    ''' unparsed, and each caller decodes it.
    ''' </summary>
    Public Overridable Function GetDebugRegister(ByVal eHWComp As Rendalor_MG36200x.HWComp, ByVal HexValueString As String) As String
        Dim QueryCommand As String =
            ":DIAGnostic:DEBug:REGister? " & eHWComp.ToString & "," & HexValueString
        Dim responseString As String = String.Empty
        Query(QueryCommand, responseString)
        Return responseString
    End Function

    ''' <summary>
    ''' Chooses a module and a register string for one frequency band, then sends them once through
    ''' SetDebugRegister. Only DSAAttenVal._MAX selects the non-zero setting; any other value writes
    ''' that band's zero setting. A label for the band is handed back through HWCompAndPartNum.
    ''' </summary>
    Public Overridable Sub SetDSAValueUsingModuleRegisters(ByVal TestFreqInGHz As Decimal,
                                                           ByRef HWCompAndPartNum As String,
                                                           ByVal eDSAAttnVal As Rendalor_MG36200x.DSAAttenVal)
        Dim ModuleHWComp As Rendalor_MG36200x.HWComp = Rendalor_MG36200x.HWComp.DDC
        Dim CurrentDSARegisterHex As String = String.Empty
        Dim DSASetAddress As String = String.Empty
        ' The label is reset here, so any text the caller passed in is discarded.
        HWCompAndPartNum = "Set DSA Value to "

        ' Select Case True takes the first case that is true, so bands are tested from low to
        ' high. For example, 0.005 GHz takes the first case, 0.01 and 2 take the second, 2.5 and
        ' 19.99 take the third, and 20 or more takes the last.
        Select Case True
            Case TestFreqInGHz < 0.01D
                'DDC : U48
                HWCompAndPartNum &= "DDC2 U48 PE4312 @"
                ModuleHWComp = Rendalor_MG36200x.HWComp.DDC
                If eDSAAttnVal = Rendalor_MG36200x.DSAAttenVal._MAX Then

                    DSASetAddress = "#H0C, #H003F, #H003F"
                Else

                    DSASetAddress = "#H0C, #H00, #H00"
                End If
            Case TestFreqInGHz <= 2D
                'DDC : U54
                HWCompAndPartNum &= "DDC/HET U54 PE43704 @"
                ModuleHWComp = Rendalor_MG36200x.HWComp.DDC
                If eDSAAttnVal = Rendalor_MG36200x.DSAAttenVal._MAX Then

                    DSASetAddress = "#H08, #HFE00, #HFE00"
                Else

                    DSASetAddress = "#H08, #H00, #H00"
                End If
            Case TestFreqInGHz < 20D
                'SWF : U40
                HWCompAndPartNum &= "SWF U40 ADRF5730 @"
                ModuleHWComp = Rendalor_MG36200x.HWComp.SWF
                If eDSAAttnVal = Rendalor_MG36200x.DSAAttenVal._MAX Then

                    DSASetAddress = "#H14, #H3F00,#H3F00"
                Else

                    DSASetAddress = "#H14, #H00,#H00"
                End If
            Case Else
                'FEM
                HWCompAndPartNum &= "FEM PE43508 @"
                ModuleHWComp = Rendalor_MG36200x.HWComp.FEM
                If eDSAAttnVal = Rendalor_MG36200x.DSAAttenVal._MAX Then

                    DSASetAddress = "#H08, #H7EE0, #H7EE0"
                Else

                    DSASetAddress = "#H08, #H00, #H00"
                End If
        End Select

        ' The module chosen above receives the whole comma-separated string; for example, 10 GHz
        ' with _MAX sends the third band's "#H3F00" string to HWComp.SWF.
        SetDebugRegister(ModuleHWComp, DSASetAddress)

    End Sub

    ''' <summary>
    ''' Uses the same band boundaries as SetDSAValueUsingModuleRegisters, but each band maps to a
    ''' single read address. Every read goes to HWComp.MISCellaneous rather than to the band's own
    ''' module. The result is whatever ConvertHex makes of the reply text.
    ''' </summary>
    Public Overridable Function GetDSAValueUsingModuleRegisters(ByVal TestFreqInGHz As Decimal,
                                                                ByRef HWCompAndPartNum As String) As Decimal
        Dim DSAGetAddress As String = String.Empty
        HWCompAndPartNum = "Query DSA Value from "

        Select Case True
            Case TestFreqInGHz < 0.01D
                'DDC : U48
                HWCompAndPartNum &= "DDC2 U48 PE4312 @"
                DSAGetAddress = "#H184"
            Case TestFreqInGHz <= 2D
                'DDC : U54
                HWCompAndPartNum &= "DDC/HET U54 PE43704 @"
                DSAGetAddress = "#H180"
            Case TestFreqInGHz < 20D
                'SWF : U40
                HWCompAndPartNum &= "SWF U40 ADRF5730 @"
                DSAGetAddress = "#H174"
            Case Else
                'FEM
                HWCompAndPartNum &= "FEM PE43508 @"
                DSAGetAddress = "#H194"
        End Select
        ' The frequency is appended to the label, so 5 GHz gives a label ending "@5 GHz".
        HWCompAndPartNum &= TestFreqInGHz.ToString & " GHz"
        Dim DSAGetReply As String = String.Empty
        Dim eHWComp As HWComp = HWComp.MISCellaneous
        DSAGetReply = GetDebugRegister(eHWComp, DSAGetAddress)

        'Return Converted Value 
        Return ConvertHex(DSAGetReply)

    End Function

    ''' <summary>
    ''' Performs a read-modify-write of four ALC bits: bit 5 (mask 0x20), bit 6 (0x40), bit 10
    ''' (0x400) and bit 11 (0x800). Each Set flag decides whether its bit is touched; when a flag is
    ''' False, its paired state is ignored and the bit keeps the value read back. All requested
    ''' changes go out in one register write at the end.
    ''' </summary>
    Public Overridable Sub SetALCShiftRegister(
    ByVal L_FIXED As InstrumentObject.State,
    ByVal SetFIXED As Boolean,
    ByVal L_LVL_DIP As InstrumentObject.State,
    ByVal SetLVL_DIP As Boolean,
    ByVal L_LVL_R1 As InstrumentObject.State,
    ByVal SetLVL_R1 As Boolean,
    ByVal L_LVL_R2 As InstrumentObject.State,
    ByVal SetLVL_R2 As Boolean)

        ' Template for the final write. Only the middle field is filled in, by replacing the $$$$
        ' placeholder; the two outer fields are sent as written here.
        Dim DebugRegRawBitMask As String = "#H0000, #H$$$$, #HFFFF"
        Dim DebugRegSetBitMaskCmd As String = String.Empty
        Dim DebugRegClrBitMaskCmd As String = String.Empty

        'Set Start
        Dim DebugRegCurrent As String = String.Empty
        ' The current value is read first so that bits this call does not change are written back
        ' as they were; without this read the final write could not preserve them.
        DebugRegCurrent = GetALCShiftRegisterHex()

        'Check Bit 5 
        Dim bitMask5IsSet As Boolean = False
        If SetFIXED Then
            ' Each later check reads DebugRegCurrent as already changed by the earlier steps,
            ' which is harmless because the four bits are distinct.
            If IsBitSet(DebugRegCurrent, 5) Then
                ' 1- Get Current Reg Bit #5 
                bitMask5IsSet = True
            Else
                bitMask5IsSet = False
            End If

            '2.1 - Target ON But Actually OFF 
            If L_FIXED = InstrumentObject.State._ON Then
                If Not bitMask5IsSet Then
                    DebugRegSetBitMaskCmd = "#H20"
                    ' The mask is added only when the bit is clear, so the sum cannot carry into
                    ' other bits: 0x0405 plus 0x20 gives 0x0425, which sets bit 5 alone.
                    DebugRegCurrent = AddHexNumbers(DebugRegSetBitMaskCmd, DebugRegCurrent)
                End If

                '2.2 - Target OFF But Actually ON 
            Else
                If bitMask5IsSet Then
                    ' A set bit is cleared through ClearUnsetBit. A bit already in its target
                    ' state is left alone, so repeating a call with the same arguments writes the
                    ' same value.
                    DebugRegCurrent = ClearUnsetBit(DebugRegCurrent, 5)
                End If
            End If
        End If

        'Check Bit 6 
        Dim bitMask6IsSet As Boolean = False
        If SetLVL_DIP Then
            If IsBitSet(DebugRegCurrent, 6) Then
                ' 1- Get Current Reg Bit #6 
                bitMask6IsSet = True
            Else
                bitMask6IsSet = False
            End If

            '2.1 - Target ON But Actually OFF 
            If L_LVL_DIP = InstrumentObject.State._ON Then
                If Not bitMask6IsSet Then
                    DebugRegSetBitMaskCmd = "#H40"
                    ' 0x40 is 2^6; for example, 0x0425 becomes 0x0465 when bit 6 was clear.
                    DebugRegCurrent = AddHexNumbers(DebugRegSetBitMaskCmd, DebugRegCurrent)
                End If

                '2.2 - Target OFF But Actually ON 
            Else
                If bitMask6IsSet Then
                    DebugRegCurrent = ClearUnsetBit(DebugRegCurrent, 6)
                End If
            End If
        End If

        'Check Bit 10 
        Dim bitMask10IsSet As Boolean = False
        If SetLVL_R1 Then
            If IsBitSet(DebugRegCurrent, 10) Then
                ' 1- Get Current Reg Bit #10 
                bitMask10IsSet = True
            Else
                bitMask10IsSet = False
            End If

            '2.1 - Target ON But Actually OFF 
            If L_LVL_R1 = InstrumentObject.State._ON Then
                DebugRegSetBitMaskCmd = "#H400"
                If Not bitMask10IsSet Then

                    ' 0x400 is 2^10; for example, 0x0020 becomes 0x0420.
                    DebugRegCurrent = AddHexNumbers(DebugRegSetBitMaskCmd, DebugRegCurrent)
                End If

                '2.2 - Target OFF But Actually ON 
            Else
                If bitMask10IsSet Then
                    DebugRegCurrent = ClearUnsetBit(DebugRegCurrent, 10)
                End If
            End If
        End If

        'Check Bit 11 
        Dim bitMask11IsSet As Boolean = False
        If SetLVL_R2 Then
            If IsBitSet(DebugRegCurrent, 11) Then
                ' 1- Get Current Reg Bit #11 
                bitMask11IsSet = True
            Else
                bitMask11IsSet = False
            End If

            '2.1 - Target ON But Actually OFF 
            If L_LVL_R2 = InstrumentObject.State._ON Then
                DebugRegSetBitMaskCmd = "#H800"
                If Not bitMask11IsSet Then

                    ' 0x800 is 2^11, the highest of the four bits handled here.
                    DebugRegCurrent = AddHexNumbers(DebugRegSetBitMaskCmd, DebugRegCurrent)
                End If

                '2.2 - Target OFF But Actually ON 
            Else
                If bitMask11IsSet Then
                    DebugRegCurrent = ClearUnsetBit(DebugRegCurrent, 11)
                End If
            End If
        End If

        'Set End 
        DebugRegRawBitMask = DebugRegRawBitMask.Replace("$$$$", If(DebugRegCurrent.StartsWith("#H", StringComparison.OrdinalIgnoreCase), DebugRegCurrent.Substring(2), DebugRegCurrent))

        ' The "#H" prefix, in any case, is removed from the new value before it fills the
        ' placeholder, so a value of "#H0425" yields "#H0000, #H0425, #HFFFF". The register is
        ' read through MISCellaneous but written to HWComp.ALC.
        SetDebugRegister(HWComp.ALC, DebugRegRawBitMask)
    End Sub

    ''' <summary>
    ''' Reads MISC address 0x13C and returns the reply exactly as received, prefix included;
    ''' SetALCShiftRegister uses this as its starting value.
    ''' </summary>
    Public Overridable Function GetALCShiftRegisterHex() As String

        Dim DebugRegHexGetCmnd As String = "#H13C"
        Dim DebugShiftRegHex As String = String.Empty
        DebugShiftRegHex = GetDebugRegister(HWComp.MISCellaneous, DebugRegHexGetCmnd)

        Return DebugShiftRegHex
    End Function

    ''' <summary>
    ''' Reads CPU register "12" and decodes one status bit from its binary text. The text is padded
    ''' to at least eight digits, so the fixed offsets from its right end always exist: Length-8 is
    ''' bit 7, Length-3 is bit 2 and Length-1 is bit 0. The padded binary text is returned through
    ''' CPUStatusBitsString.
    ''' </summary>
    Public Overridable Function GetCPUStatusBitsUsingModuleRegisters(ByRef CPUStatusBitsString As String,
                                                                     ByVal statusBit As Rendalor_MG36200x.CPUStatusBits) As Boolean
        Dim GetCPUStatBitsHex As String = "12"

        ''## GetCPUStatBits
        Dim GetCPURawReply As String = String.Empty
        ' The address is passed without a "#H" prefix, unlike most reads in this class.
        GetCPURawReply = GetDebugRegister(HWComp.CPU, GetCPUStatBitsHex)

        Dim DSAValGetConvertedRawReply As Decimal = ConvertHex(GetCPURawReply)

        'CPUStatBits Convert to Binary for 
        CPUStatusBitsString = System.Convert.ToString(CLng(DSAValGetConvertedRawReply), 2)

        Dim checkBit As Short = 0
        Dim returnTrueFalse As Boolean
        Dim bitString As String = String.Empty
        ' A reply worth 0x05 gives "101", which is padded to "00000101". ALCLeveled then reads the
        ' leading "0" (False), Lock10MHz reads the "1" at Length-3 (True), and FrequencyLockState
        ' reads the last "1" (True).
        CPUStatusBitsString = CPUStatusBitsString.PadLeft(8, "0"c)

        Select Case statusBit
            Case CPUStatusBits.ALCLeveled
                ''## Bit 7 #CPUSTatBit 9
                checkBit = System.Convert.ToInt16(CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 8, 1))
                bitString = CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 8, 1)

            Case CPUStatusBits.EXT10MHzDetectActiveLow
                ' These two bits are decoded only by GetCPUStatusUsingModuleRegistersAt0x154;
                ' asking for them here always throws.
                Throw New NotImplementedException("Not Implemented: Use Updated Method 'GetCPUStatusUsingModuleRegistersAt0x154'")

            Case CPUStatusBits.Lock10MHz
                checkBit = System.Convert.ToInt16(CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 3, 1))
                bitString = CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 3, 1)

            Case CPUStatusBits.Lock100MHzPLL
                Throw New NotImplementedException("Not Implemented: Use Updated Method 'GetCPUStatusUsingModuleRegistersAt0x154'")

            Case CPUStatusBits.FrequencyLockState
                checkBit = System.Convert.ToInt16(CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 1, 1))
                bitString = CPUStatusBitsString.Substring(CPUStatusBitsString.Length - 1, 1)

        End Select
        ' A status value not handled above leaves checkBit at 0, so it reports False instead of
        ' throwing.
        If checkBit > 0 Then
            returnTrueFalse = True
        Else
            returnTrueFalse = False
        End If

        ''Return
        Return returnTrueFalse

    End Function

    ''' <summary>
    ''' 0x084 Level Status READBACK
    ''' </summary>
    ''' <param name="CPUStatusBitsString"></param>
    ''' <param name="statusBit"></param>
    ''' <returns></returns>
    Public Overridable Function GetCPUStatusUsingModuleRegistersAt0x154(ByRef CPUStatusBitsString As String,
                                                                        ByVal statusBit As Rendalor_MG36200x.CPUStatusBitsAt0x154) As Boolean
        ' Queries CPU register "84", the 0x084 named in the summary. Each enum value maps to a bit
        ' index from 0 to 7, and the bit is tested with a mask of 2^index, so this method does not
        ' need the string padding used by the older method.
        Dim GetCPUStatBitsHex As String = "84"

        'Get CPU Status Bits
        Dim GetCPURawReply As String = String.Empty
        GetCPURawReply = GetDebugRegister(HWComp.CPU, GetCPUStatBitsHex)

        Dim DSAValGetConvertedRawReply As Decimal = ConvertHex(GetCPURawReply)
        ' Convert.ToInt64 rounds a fractional Decimal and throws OverflowException when the value
        ' is outside the Long range.
        Dim lngDSAVal As Long = System.Convert.ToInt64(DSAValGetConvertedRawReply)

        'CPUStatBits Convert to Binary for 
        CPUStatusBitsString = System.Convert.ToString(CLng(DSAValGetConvertedRawReply), 2)

        'CheckBit Setup 
        Dim returnTrueFalse As Boolean
        ' Holds the bit index for the And test below; an enum value not listed leaves it at 0, so
        ' bit 0 is tested.
        Dim setBitAnd As Integer = 0

        ''# CPUStatusBits
        Select Case statusBit
            Case CPUStatusBitsAt0x154.EXT10MHzDetectActiveLow
                setBitAnd = 0

            Case CPUStatusBitsAt0x154.RFUnleveledBit1
                setBitAnd = 1

            Case CPUStatusBitsAt0x154.Lock100MHzPLL
                setBitAnd = 2

            Case CPUStatusBitsAt0x154.Lock100MHzPLLFrqModule
                setBitAnd = 3

            Case CPUStatusBitsAt0x154.Lock10MHz
                setBitAnd = 4

            Case CPUStatusBitsAt0x154.Det1600MHzFromRef
                setBitAnd = 5

            Case CPUStatusBitsAt0x154.Det100MHzFromRef
                setBitAnd = 6

            Case CPUStatusBitsAt0x154.RFUnleveledBit7
                setBitAnd = 7

        End Select

        '## And Check 
        Dim powOf2 As Integer = CInt(2 ^ setBitAnd)
        ' A reply worth 0x50 (80) asked for Lock10MHz uses index 4 and mask 16; 80 And 16 = 16
        ' equals the mask, so the result is True. Det1600MHzFromRef uses mask 32; 80 And 32 = 0,
        ' so the result is False.
        Dim resultOfAND As Integer = CInt(lngDSAVal And powOf2)
        If resultOfAND = powOf2 Then
            returnTrueFalse = True
        Else
            returnTrueFalse = False
        End If

        'CPU 0x154 'Lock 100MHzPLL 'True = Bit Set 
        ''Return
        Return returnTrueFalse

    End Function

    ''' <summary>
    ''' Sends a single write; for example, LoopControl2 with _ON gives
    ''' ":DIAGnostic:DEBug:SYSTem:DRO:LCONtrol2 SET", and _OFF appends " CLEar" instead.
    ''' </summary>
    Public Overridable Sub SetDROLoopControl(ByVal eLControlNumber As DROLoopControl, ByVal stateSET As InstrumentObject.State)

        'TD-2017 :DIAGnostic:DEBug:SYSTem:DRO:LCONtrol1 SET / Clear
        Dim DebugSetLoopControlCmd As String = ":DIAGnostic:DEBug:SYSTem:DRO:LCONtrol"
        Dim LoopNum As Integer = 0
        Select Case eLControlNumber
            Case DROLoopControl.LoopControl1
                LoopNum = 1
            Case DROLoopControl.LoopControl2
                LoopNum = 2
        End Select

        Select Case stateSET
            Case InstrumentObject.State._ON
                DebugSetLoopControlCmd &= LoopNum.ToString & " SET"
            Case InstrumentObject.State._OFF
                DebugSetLoopControlCmd &= LoopNum.ToString & " CLEar"
        End Select

        Write(DebugSetLoopControlCmd)

    End Sub

    Public Overridable Sub SetDROAuxiliaryLoopDAC(ByVal eLDACNumber As DROAuxLDAC, ByVal DACValue As Integer)

        ' Accepts 0 to 255 inclusive and throws before anything is sent otherwise; LDAC1 with 100
        ' writes ":DIAGnostic:DEBug:SYSTem:DRO:LDAC1 100". SweepDROLoopDAC calls this once per
        ' step.
        If DACValue < 0 Or DACValue > 255 Then
            Throw New InstrumentException("DAC Value out of range.")
        End If

        'TD-2017 :DIAGnostic:DEBug:SYSTem:DRO:LDAC1 = 100
        Dim DebugSetLoopControlCmd As String
        Dim LoopNum As Integer = 0
        Select Case eLDACNumber
            Case DROAuxLDAC.LDAC1
                LoopNum = 1
            Case DROAuxLDAC.LDAC2
                LoopNum = 2
        End Select

        DebugSetLoopControlCmd = ":DIAGnostic:DEBug:SYSTem:DRO:LDAC" & LoopNum.ToString & " " & DACValue.ToString

        Write(DebugSetLoopControlCmd)

    End Sub

    ''' <summary>
    ''' Reads the selected LDAC back; QueryInteger fills DROLDACVal through its ByRef argument.
    ''' </summary>
    Public Overridable Function GetDROAuxiliaryLoopDAC(ByVal eLDACNumber As DROAuxLDAC) As Integer

        'TD-2017 :DIAGnostic:DEBug:SYSTem:DRO:LDAC1?
        Dim DebugGetLoopControlCmd As String
        Dim LoopNum As Integer = 0
        Select Case eLDACNumber
            Case DROAuxLDAC.LDAC1
                LoopNum = 1
            Case DROAuxLDAC.LDAC2
                LoopNum = 2
        End Select

        DebugGetLoopControlCmd = ":DIAGnostic:DEBug:SYSTem:DRO:LDAC" & LoopNum.ToString & "?"
        Dim DROLDACVal As Integer
        QueryInteger(DebugGetLoopControlCmd, DROLDACVal)
        Return DROLDACVal
    End Function

    ''' <summary>
    ''' Returns the integer QueryInteger parses from the status query, without decoding what it
    ''' means.
    ''' </summary>
    Public Overridable Function GetDROStatus() As Integer
        'TD-2017 :DIAGnostic:DEBug:SYSTem:DRO:STATus? 
        Dim DebugGetStatusCmd As String = ":DIAGnostic:DEBug:SYSTem:DRO:STATus?"

        Dim DROStatVal As Integer
        QueryInteger(DebugGetStatusCmd, DROStatVal)
        Return DROStatVal

    End Function

    ''' <summary>
    ''' Performs one ADC read; SweepDROLoopDAC averages three of these for each DAC step.
    ''' </summary>
    Public Overridable Function GetDROADC() As Integer
        'TD-2017 :DIAGnostic:DEBug:SYSTem:DRO:ADC? 
        Dim DebugGetADCValCmd As String = ":DIAGnostic:DEBug:SYSTem:DRO:ADC?"

        Dim DROADCVal As Integer
        QueryInteger(DebugGetADCValCmd, DROADCVal)
        Return DROADCVal

    End Function

    ''' <summary>
    ''' Steps the chosen LDAC from MinDACValue to MaxDACValue by 1 and records a (DAC, averaged ADC)
    ''' pair at each step. Both bounds must lie between 0 and 255. If Min is greater than Max, the
    ''' loop body never runs and an empty list is returned; otherwise the list has Max - Min + 1
    ''' entries, so 10 to 12 gives three.
    ''' </summary>
    Public Overridable Function SweepDROLoopDAC(ByVal eLDACNumber As DROAuxLDAC,
                                                ByVal MinDACValue As Integer, ByVal MaxDACValue As Integer) As List(Of Tuple(Of Integer, Integer))
        If MinDACValue < 0 Or MinDACValue > 255 Or MaxDACValue < 0 Or MaxDACValue > 255 Then
            Throw New InstrumentException("DAC Value out of range.")
        End If

        Dim SweepDROLDACValues As New List(Of Tuple(Of Integer, Integer))
        Dim DROADC As Integer = 0
        Dim ADC1 As Integer = 0
        Dim ADC2 As Integer = 0
        Dim ADC3 As Integer = 0

        For DACval As Integer = MinDACValue To MaxDACValue

            SetDROAuxiliaryLoopDAC(eLDACNumber, DACval)
            ' Each step waits EMPIRICAL_DELAY ms after the DAC write and 50 ms between reads, so
            ' one step takes at least EMPIRICAL_DELAY + 100 ms plus three query round trips.
            Thread.Sleep(EMPIRICAL_DELAY)

            'Read ADC
            ADC1 = GetDROADC()
            Thread.Sleep(50)
            ADC2 = GetDROADC()
            Thread.Sleep(50)
            ADC3 = GetDROADC()

            ' The division is done in floating point and CInt rounds to the nearest integer, so
            ' readings of 100, 101 and 101 average 100.67 and are stored as 101.
            DROADC = CInt((ADC1 + ADC2 + ADC3) / 3)

            SweepDROLDACValues.Add(Tuple.Create(DACval, DROADC))
        Next

        Return SweepDROLDACValues
    End Function


    Public Overridable Sub SetYTOCwFilter(ByVal state As InstrumentObject.State)

        'TD-2017

        Dim DebugYTOCwFilterCmd As String = "DIAGnostic:DEBug:YTO:CWFilter"
        ' _ON appends " 1" and _OFF appends " 0". The write is followed by a LONG_EMPIRICAL_DELAY
        ' ms sleep, so the caller resumes only after that wait.
        Select Case state
            Case InstrumentObject.State._ON
                DebugYTOCwFilterCmd &= " 1"
            Case InstrumentObject.State._OFF
                DebugYTOCwFilterCmd &= " 0"
        End Select

        'Set YTO-then-Delay-wait
        Write(DebugYTOCwFilterCmd)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Reads MISC register 0x0140, drops the first two characters of the reply (the "#H" prefix)
    ''' and parses the rest as hexadecimal. _16bit keeps the low 16 bits and any other type keeps
    ''' the low 14, so "#HC123" gives 49443 for _16bit and 0x0123 = 291 otherwise. A reply shorter
    ''' than two characters makes Substring throw.
    ''' </summary>
    Public Overridable Function GetALCDAC(ByVal dacType As Rendalor_MG36200x.ALCDACType) As Integer

        'TD-2017
        ':DIAGnostic:DEBug:REGister? MISC,#H0140 
        Dim alcHWComp As HWComp = HWComp.MISCellaneous
        Dim HexAddress As String = "#H0140" 'Shift Register 
        Dim rawReply As String = String.Empty
        rawReply = GetDebugRegister(alcHWComp, HexAddress)


        ' Remove #H 
        Dim trimedREply As String = rawReply.Substring(2, rawReply.Length - 2)

        'String Hex 2 Interger 
        Dim intAns As Integer = Integer.Parse(trimedREply, Globalization.NumberStyles.HexNumber)

        If dacType = ALCDACType._16bit Then
            Return (intAns And &HFFFF)
        Else
            Return (intAns And &H3FFF)
        End If

    End Function

    Public Overridable Sub SetLevelDetectOverride(ByVal state As InstrumentObject.State)

        ' state.ToString gives the enum member's name, and Remove(0, 1) drops its leading
        ' underscore, so _ON sends "... OVERride ON". WriteOPC receives 60 as its second argument.
        Me.WriteOPC(":DIAGnostic:DEBug:LEVel:OVERride " & state.ToString.Remove(0, 1), 60)

    End Sub

    Public Overridable Function QueryHousekeeping() As Boolean
        Dim cmd As String = ":debug:service:periodic?"
        Dim ReturnVal As Boolean
        ' QueryBoolean fills ReturnVal through its ByRef argument.
        Me.QueryBoolean(cmd, ReturnVal)

        Return ReturnVal
    End Function

    Public Overridable Sub ToggleHousekeeping(ByVal housekeepingState As Short)

        Dim cmd As String = ":debug:service:periodic "
        ' The Short is sent as decimal text without a range check, so 0 writes
        ' ":debug:service:periodic 0".
        cmd &= housekeepingState.ToString
        Me.Write(cmd)

    End Sub
#End Region


#Region "DRO Initialization specific code"
    ''' <summary>
    ''' 2718-REQ-11008F
    ''' This command is used to query the state of the DRO initialization algorithm 
    ''' </summary>
    ''' <returns>Returns DRO initialization status</returns>
    ''' <remarks>
    ''' Cmd: :SOUR:ROSC:LNO:INIT:STAT?
    ''' MG369xC Programming manual says response can be Idle,ERR,LOCK,ACQ, 
    ''' <para>"Tuning" prefix attached to "11 numbers" and</para> "Closing Loops" prefix attached to "5 numbers". 
    ''' </remarks>
    Public Overridable Function GetDROInitializationStatus() As Short
        ' Maps the reply to a code: ERR -1, Idle 0, LOCK 1, ACQ 2, then the pattern matches give 3
        ' to 5. Any other reply throws InstrumentException carrying the reply and the command. The
        ' four exact words are tested first, with case-sensitive Equals.
        Dim cmd As String = "sour:rosc:lno:init:stat?"
        ' In each pattern, the * repeats only the last letter, and IsMatch is not anchored. A
        ' reply that contains the phrase anywhere therefore matches; for example, "Tuning 3 4 5"
        ' returns 3. Only the closing-loops pattern ignores case.
        Dim tuningPattern As String = "Tuning*"
        Dim closingLoopPattern As String = "Closing loops*"
        Dim ctrlLoopPattern As String = "Control loops open*"
        Dim tuningFormat As New Regex(tuningPattern)
        Dim closingLoopFormat As New Regex(closingLoopPattern, RegexOptions.IgnoreCase)
        Dim ctrlLoopFormat As New Regex(ctrlLoopPattern)
        Dim responseMsg As String = String.Empty
        Query(cmd, responseMsg)
        If responseMsg.Equals("ERR") Then
            Return -1 'Failure Value
        ElseIf responseMsg.Equals("Idle") Then
            Return 0
        ElseIf responseMsg.Equals("LOCK") Then
            Return 1
        ElseIf responseMsg.Equals("ACQ") Then
            Return 2
        ElseIf tuningFormat.IsMatch(responseMsg) Then
            Return 3
        ElseIf closingLoopFormat.IsMatch(responseMsg) Then
            Return 4
        ElseIf ctrlLoopFormat.IsMatch(responseMsg) Then
            Return 5
        Else
            Throw New InstrumentException(("Rendalor_MG36200x.vb:GetDROInitializationStatus() Unknown response received!" & Environment.NewLine & "(Response = " & responseMsg & ")"), cmd)
        End If
    End Function

    'REMOTE CMD: :SOUR:ROSC:LNO:INIT:STAT? (Checks the state of DRO initialization)
    Public Overridable Function GetRefOscLNoiseInitStatus() As String
        ' Sends the same query as GetDROInitializationStatus but returns the trimmed reply text,
        ' with no mapping or validation.
        Dim initState As String = String.Empty
        Query(":SOUR:ROSC:LNO:INIT:STAT?", initState)
        initState = initState.Trim

        'TD-2044 - Return DRO initialization state
        Return initState

    End Function

    'REMOTE COMMAND: :SOURCe:ROSCillator:LNOise:LOCK?
    Public Overridable Function GetRefOscLNoiseLockStatus() As Rendalor_MG36200x.DROLockStatus
        Dim response As String = String.Empty
        Dim notification As String = String.Empty
        Dim initState As New DROLockStatus

        ' After trimming, only the exact upper-case words ACQ, LOCK and ERR are accepted; any
        ' other reply throws InstrumentException with the command attached.
        Query(":SOUR:ROSC:LNO:LOCK?", response)
        response = response.Trim

        Select Case response
            Case "ACQ"
                notification = "The DRO is currently being initialized."
                initState = DROLockStatus.ACQ
            Case "LOCK"
                notification = "The DRO's two control loops are locked."
                initState = DROLockStatus.LOCK
            Case "ERR"
                notification = "One or both DRO control loops failed to lock."
                initState = DROLockStatus.ERR
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetRefOscLNoiseLockStatus' method (Response = " & response & ")", ":SOUR:ROSC:LNO:LOCK?")
        End Select

        Return initState

    End Function
#End Region

#Region "CLASS Method specific to MG3695"
    ''' <summary>
    ''' Compares the active reference, read as INT or EXT in any letter case, with the requested
    ''' type. It returns _ON on a match and _OFF otherwise, so the reply "ext" with INTernal
    ''' requested returns _OFF. Any other reply throws.
    ''' </summary>
    Public Overridable Function GetReferenceState(ByVal RefTypeRequest As Rendalor_MG36200x.ReferenceType) As InstrumentObject.State

        Dim response As String = String.Empty
        Query(":DIAGnostic:DEBug:CPU:REFerence:STATe?", response)

        ' INT , OFF,  LOCK
        'TD-1999

        ''Return INT vs EXT 
        Dim ReturnVal As InstrumentObject.State = InstrumentObject.State._OFF
        Dim actualRefType As Rendalor_MG36200x.ReferenceType = Rendalor_MG36200x.ReferenceType.INTernal

        Select Case response.ToUpper
            Case "INT"
                actualRefType = Rendalor_MG36200x.ReferenceType.INTernal

            Case "EXT"
                actualRefType = Rendalor_MG36200x.ReferenceType.EXTernal

            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceState' method (Response = " & response & ")", ":DIAGnostic:DEBug:CPU:REFerence:STATe?")

        End Select
        If actualRefType = RefTypeRequest Then
            ReturnVal = InstrumentObject.State._ON
        Else
            ReturnVal = InstrumentObject.State._OFF
        End If

        Return ReturnVal

    End Function

    ''' <summary>
    ''' Sends ON or OFF through WriteOPC with 60 as its second argument, then also sleeps
    ''' EMPIRICAL_DELAY ms.
    ''' </summary>
    Public Overridable Sub Set100MHzPllState(ByVal state As InstrumentObject.State)

        'TD-1999

        Dim DebugYTOCwFilterCmd As String = ":DIAG:DEB:REF:PLL:STATE"
        Select Case state
            Case InstrumentObject.State._ON
                DebugYTOCwFilterCmd &= " ON"
            Case InstrumentObject.State._OFF
                DebugYTOCwFilterCmd &= " OFF"
        End Select

        WriteOPC(DebugYTOCwFilterCmd, 60)
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Follows the same sequence as Set100MHzPllState, using the reference calibration command.
    ''' </summary>
    Public Overridable Sub SetReferenceCalibrationState(ByVal state As InstrumentObject.State)

        'TD-1999

        Dim DebugYTOCwFilterCmd As String = ":DIAG:DEB:REF:CAL:STATE"
        Select Case state
            Case InstrumentObject.State._ON
                DebugYTOCwFilterCmd &= " ON"
            Case InstrumentObject.State._OFF
                DebugYTOCwFilterCmd &= " OFF"
        End Select

        WriteOPC(DebugYTOCwFilterCmd, 60)
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' The getter queries the output state of the oscillator named by selectRefOsc and returns it
    ''' paired with that selection; it throws first when IsLowPhaseNoiseOption is False. The setter
    ''' makes no such check, and it takes the command from the tuple's Item1 rather than from the
    ''' index argument.
    ''' </summary>
    Public Property ReferenceOscState(ByVal selectRefOsc As RefOscState) As Tuple(Of RefOscState, InstrumentObject.State)
        Get
            Dim msg As String = String.Empty

            If Not Me.IsLowPhaseNoiseOption() Then
                Throw New InstrumentException("Missing Low Phase Noise option 0003.")
            End If

            Select Case selectRefOsc
                Case RefOscState.Ref1PPS
                    msg = ":OUTPut:ROSCillator:PPSecond:STATe?"

                Case RefOscState.Ref10MHz
                    msg = ":OUTPut:ROSCillator:STATe?"

                Case RefOscState.Ref100MHz
                    msg = ":OUTPut:ROSCillator:HFRequency:STATe?"

                Case RefOscState.Ref1600MHz
                    msg = ":OUTPut:ROSCillator:MULTiplied:STATe?"

            End Select

            Dim response As String = String.Empty
            Query(msg, response)
            response = response.Trim

            ' The reply is trimmed and upper-cased, so "on", "ON" and "1" all give _ON; any other
            ' text throws with the query attached.
            Select Case response.ToUpper
                Case "ON", "1"
                    Return Tuple.Create(selectRefOsc, InstrumentObject.State._ON)

                Case "OFF", "0"
                    Return Tuple.Create(selectRefOsc, InstrumentObject.State._OFF)

                Case Else
                    Throw New InstrumentException("Invalid response received from 'GetReferenceOscState' method (Response = " & response & ")", msg)

            End Select

        End Get

        Set(ByVal selectedRefOsc As Tuple(Of RefOscState, InstrumentObject.State))
            Dim msg As String = String.Empty

            Select Case selectedRefOsc.Item1
                Case RefOscState.Ref1PPS
                    msg = ":OUTPut:ROSCillator:PPSecond:STATe"

                Case RefOscState.Ref10MHz

                Case RefOscState.Ref100MHz
                    msg = ":OUTPut:ROSCillator:HFRequency:STATe"

                Case RefOscState.Ref1600MHz
                    msg = ":OUTPut:ROSCillator:MULTiplied:STATe"

            End Select

            ' A write happens only when a selection above set msg; when msg is empty, the setter
            ' sends nothing and skips the delay.
            If Not String.IsNullOrEmpty(msg) Then
                Select Case selectedRefOsc.Item2
                    Case InstrumentObject.State._ON
                        msg &= " ON"

                    Case InstrumentObject.State._OFF
                        msg &= " OFF"

                End Select

                Write(msg)
                Thread.Sleep(EMPIRICAL_DELAY)
            End If

        End Set

    End Property

    ''' <summary>
    ''' Maps the trimmed, case-sensitive lock reply to RefOscLoopLockState. For LEXT, FREE and EEXT,
    ''' the low phase noise option selects the 10 MHz variant and its absence selects the 100 MHz
    ''' one. The other words map to one value each, and unknown replies throw.
    ''' </summary>
    Public Overridable Function GetReferenceLoopLockState() As Rendalor_MG36200x.RefOscLoopLockState

        Dim response As String = String.Empty
        Dim hasLowPhaseNoiseOption As Boolean
        Query(":SOURce:ROSCillator:LOCK?", response)
        response = response.Trim
        ' IsLowPhaseNoiseOption is called on every call, whatever the reply.
        hasLowPhaseNoiseOption = Me.IsLowPhaseNoiseOption()

        Select Case response
            Case "ACQ"
                Return RefOscLoopLockState.ACQ

            Case "LEXT"
                If hasLowPhaseNoiseOption Then
                    Return RefOscLoopLockState.LEXTernal_10MHz
                Else
                    Return RefOscLoopLockState.LEXTernal_100MHz
                End If

            Case "LRUB"
                Return RefOscLoopLockState.LRUBidium_10MHz

            Case "LGPS"
                Return RefOscLoopLockState.LGPS_10MHz

            Case "FREE"
                If hasLowPhaseNoiseOption Then
                    Return RefOscLoopLockState.FREE_10MHz
                Else
                    Return RefOscLoopLockState.FREE_100MHz
                End If

            Case "EEXT"
                If hasLowPhaseNoiseOption Then
                    Return RefOscLoopLockState.EEXTernalNotLocked_10MHz
                Else
                    Return RefOscLoopLockState.EEXTernalNotLocked_100MHz
                End If

            Case "ERUB"
                Return RefOscLoopLockState.ERUBidium_10MHz

            Case "EGPS"
                Return RefOscLoopLockState.EGPS_10MHz

            Case "ECOL"
                Return RefOscLoopLockState.ECOL

            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceLoopLockState' method (Response = " & response & ")", ":SOURce:ROSCillator:LOCK?")

        End Select

    End Function

    ''' <summary>
    ''' Accepts short or long forms in any letter case after trimming, so "Locked" maps to LOCK;
    ''' unknown text throws.
    ''' </summary>
    Public Overridable Function GetReferenceHighFreqLoopLockState() As Rendalor_MG36200x.RefHighFreqOscLoopLockState

        Dim response As String = String.Empty
        Query(":SOURce:ROSCillator:HFRequency:LOCK?", response)
        response = response.Trim

        Select Case response.ToUpper
            Case "LOCK", "LOCKED"
                Return RefHighFreqOscLoopLockState.LOCK

            Case "FREE"
                Return RefHighFreqOscLoopLockState.FREE

            Case "ACQ", "ACQUIRING"
                Return RefHighFreqOscLoopLockState.ACQUIRING

            Case "ERR", "ERROR"
                Return RefHighFreqOscLoopLockState.ERR

            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceHighFreqLoopLockState' method (Response = " & response & ")", ":SOURce:ROSCillator:HFRequency:LOCK?")

        End Select

    End Function

    ''' <summary>
    ''' Sends "ON" or "OFF", made from the enum name without its underscore, then sleeps
    ''' EMPIRICAL_DELAY ms.
    ''' </summary>
    Public Overridable Sub SetReferenceRubidiumState(ByVal state As InstrumentObject.State)

        Write(":SOURce:ROSCillator:RUBidium:STATe " & state.ToString.Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Trimmed, case-insensitive ON or 1 and OFF or 0 map to the two states; anything else throws.
    ''' </summary>
    Public Overridable Function GetReferenceRubidiumOscState() As InstrumentObject.State

        Dim response As String = String.Empty
        Query(":SOURce:ROSCillator:RUBidium:STATe?", response)
        response = response.Trim

        Select Case response.ToUpper
            Case "ON", "1"
                Return InstrumentObject.State._ON

            Case "OFF", "0"
                Return InstrumentObject.State._OFF

            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceRubidiumState' method (Response = " & response & ")", ":SOURce:ROSCillator:RUBidium:STATe?")

        End Select

    End Function

    ''' <summary>
    ''' Shares its result enum with the high-frequency loop reader but recognizes OFF in place of
    ''' FREE; a FREE reply is not accepted here and throws.
    ''' </summary>
    Public Overridable Function GetReferenceRubidiumLockState() As Rendalor_MG36200x.RefHighFreqOscLoopLockState

        Dim response As String = String.Empty
        Query(":SOURce:ROSCillator:RUBidium:LOCK?", response)
        response = response.Trim

        Select Case response.ToUpper
            Case "LOCK", "LOCKED"
                Return RefHighFreqOscLoopLockState.LOCK

            Case "OFF"
                Return RefHighFreqOscLoopLockState.OFF

            Case "ACQ", "ACQUIRING"
                Return RefHighFreqOscLoopLockState.ACQUIRING

            Case "ERR", "ERROR"
                Return RefHighFreqOscLoopLockState.ERR

            Case Else
                Throw New InstrumentException("Invalid response received from 'GetReferenceRubidiumLockState' method (Response = " & response & ")", ":SOURce:ROSCillator:RUBidium:LOCK?")

        End Select

    End Function

    ''' <summary>
    ''' Follows the same pattern as SetReferenceRubidiumState: it sends the enum name without its
    ''' underscore, then sleeps EMPIRICAL_DELAY ms.
    ''' </summary>
    Public Overridable Sub SetGPSState(ByVal state As InstrumentObject.State)

        ''Set GPS-then-Delay-wait
        Write(":SYSTem:GPS:STATe " & state.ToString.Remove(0, 1))
        Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

#End Region

End Class
