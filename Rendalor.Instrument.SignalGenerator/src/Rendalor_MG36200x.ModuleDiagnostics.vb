' Reads and sets debug-level diagnostics on the signal generator's internal modules through text
' queries and writes. The ADC readers map a channel enum to the label the instrument expects and
' send it quoted after a DIAG:DEB query. Each one then strips the echoed "label = " prefix, cuts
' the reply at the first unit letter and parses the rest as a Double. GetYigType and GetModuleId
' turn text replies into an enum or a numeric ID. The setters write debug commands and then sleep
' for a fixed delay, so each call returns only after that pause.
Imports Rendalor.Instrument

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator

#Region "Constants"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the numeric reading for one standard-power switched-filter channel, parsed from the
    ''' instrument's reply text; any reply that cannot be parsed raises InstrumentException.
    ''' </summary>
    Public Overridable Function ReadSwitchFilterStdPwrADC(ByVal adcChannel As SF_STDPWR_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the STANDARD Power Switched Filter Assembly
        Const COMMAND = "DIAG:DEB:SWF:ADC?"
        ' The label chosen here is used twice: it is sent inside the query, and it is stripped
        ' from the reply afterwards. Both uses need the exact text, including the trailing "Cal".
        ' An enum value with no Case leaves channel unchanged and it is still sent.
        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_P2_5V
                channel = "+2.5V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_P3_3V
                channel = "+3.3V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_P5_0V
                channel = "+5.0V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_P8_0V
                channel = "+8.0V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_P10_0V
                channel = "+10.0V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_PD_Current
                channel = "PD current monitor Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_DA_Current
                channel = "DA current monitor Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_PA_Current
                channel = "PA current monitor Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_BOARD_ID
                channel = "Board Id Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_M2_5V
                channel = "-2.5V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_M3_3V
                channel = "-3.3V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_M5_0V
                channel = "-5.0V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_M32_0V
                channel = "-32.0V supply Cal"
            Case SF_STDPWR_ADC_Channel.SWF_STDPWR_M37_0V
                channel = "-37.0V supply Cal"
        End Select

        ' Send the query
        Dim response As String = String.Empty
        ' For SWF_STDPWR_P5_0V the line sent is DIAG:DEB:SWF:ADC? '+5.0V supply Cal'; the label is
        ' wrapped in single quotes.
        QueryOPC(COMMAND & " '" & channel & "'", response, 20)

        ' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        ' The label is removed before this search because labels such as "+2.5V" contain a V,
        ' which would otherwise end the number at the label.
        Dim tempArr(1) As Char
        tempArr(0) = Char.Parse("A")
        tempArr(1) = Char.Parse("V")
        ' ToUpper makes lowercase "a" or "v" stop the number too. The search stops at the first of
        ' either letter, so the text before it must be only the number.
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        ' If neither letter occurs, index is -1 and Substring throws ArgumentOutOfRangeException
        ' before the TryParse check is reached.
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        ' Worked example: the reply "+2.5V supply Cal = 2.498 V" becomes "2.498 V", then A/V is
        ' found at index 6 and "2.498 " is kept. TryParse accepts the trailing space and returns
        ' 2.498. Parsing uses the current culture's decimal separator.
        If Double.TryParse(tempString, temp) = False Then
            Throw New InstrumentException("Invalid response received from Everest Standard Power Switched Filter ADC Read Method (Response = " & response & ")", COMMAND & " " & channel)
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Works like the standard-power reader and sends the same command, but uses the high-power
    ''' channel set. Several labels carry "HP" (for example "+10.0V HP supply Cal"), while the
    ''' matching standard-power label does not, so the two label tables cannot be swapped.
    ''' </summary>
    Public Overridable Function ReadSwitchFilterHighPwrADC(ByVal adcChannel As SF_HIGHPWR_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the HIGH Power Switched Filter Assembly

        Const COMMAND = "DIAG:DEB:SWF:ADC?"
        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P2_5V
                channel = "+2.5V supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P3_3V
                channel = "+3.3V supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P5_0V
                channel = "+5.0V supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P8_0V
                channel = "+8.0V supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P10_0V
                channel = "+10.0V HP supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_P28_0V
                channel = "+28.0V supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_ALC1_MON
                channel = "ALC1 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_ALC2_MON
                channel = "ALC2 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_DA1_Current
                channel = "DA1 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_DA2_Current
                channel = "DA2 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_PA1_Current
                channel = "PA1 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_PA2_Current
                channel = "PA2 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_PA3_Current
                channel = "PA3 current monitor Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_M2_5V
                channel = "-2.5V HP supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_M3_3V
                channel = "-3.3V HP supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_M5_0V
                channel = "-5.0V HP supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_M32_0V
                channel = "-32.0V HP supply Cal"
            Case SF_HIGHPWR_ADC_Channel.SWF_HIGHPWR_M37_0V
                channel = "-37.0V HP supply Cal"

        End Select

        ' Send the query
        Dim response As String = String.Empty
        ' Replace is case-sensitive, so the instrument must echo the label exactly as written in
        ' the Select Case. Otherwise the label stays at the front of the reply and the A/V search
        ' runs over it.
        QueryOPC(COMMAND & " '" & channel & "'", response, 20)

        ' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        Dim tempArr(1) As Char
        tempArr(0) = Char.Parse("A")
        tempArr(1) = Char.Parse("V")
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        ' If the reply contains neither A nor V, Substring receives -1 and throws, as in the
        ' standard-power reader.
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        If Double.TryParse(tempString, temp) = False Then
            Throw New InstrumentException("Invalid response received from Everest High Power Switched Filter ADC Read Method (Response = " & response & ")", COMMAND & " " & channel)
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Sends DIAG:DEB:FEM:ADC? with the frequency-extension channel labels. These labels end in
    ''' lowercase "cal", and "Board Id" has no suffix. The reply is trimmed and parsed in the same
    ''' way as the switched-filter readers.
    ''' </summary>
    Public Overridable Function ReadFrequencyExtModuleStdPwrADC(ByVal adcChannel As FEM_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the Frequency Extension Module

        Const COMMAND = "DIAG:DEB:FEM:ADC?"
        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case FEM_ADC_Channel.P2_5V
                channel = "+2.5V supply cal"
            Case FEM_ADC_Channel.P3_3V
                channel = "+3.3V supply cal"
            Case FEM_ADC_Channel.P5_0V
                channel = "+5.0V supply cal"
            Case FEM_ADC_Channel.P5_0V_Mult
                channel = "+5.0VM supply cal"
            Case FEM_ADC_Channel.P5_0V_PA
                channel = "+5.0VPA supply cal"
            Case FEM_ADC_Channel.VGA1_Current
                channel = "A1 current monitor cal"
            Case FEM_ADC_Channel.VGA2_Current
                channel = "A2 current monitor cal"
            Case FEM_ADC_Channel.DA_Current
                channel = "DA current monitor cal"
            Case FEM_ADC_Channel.PA_Current
                channel = "PA current monitor cal"
            Case FEM_ADC_Channel.BOARD_ID_Voltage
                channel = "Board Id"
            Case FEM_ADC_Channel.M2_5V
                channel = "-2.5V supply cal"
            Case FEM_ADC_Channel.M5_0V
                channel = "-5.0V supply cal"
            Case FEM_ADC_Channel.M37_0V
                channel = "-37.0V supply cal"
            Case FEM_ADC_Channel.M3_3V
                channel = "-3.3V supply cal"
            Case FEM_ADC_Channel.P24_0V
                channel = "+24.0V supply cal"
        End Select

        ' Send the query
        Dim response As String = String.Empty
        ' The quoted label must match the case used here, because the same string is later removed
        ' from the reply with a case-sensitive Replace.
        QueryOPC(COMMAND & " '" & channel & "'", response, 20)

        ' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        Dim tempArr(1) As Char
        tempArr(0) = Char.Parse("A")
        tempArr(1) = Char.Parse("V")
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        If Double.TryParse(tempString, temp) = False Then
            Throw New InstrumentException("Invalid response received from Everest Standard Power Frequency Extension Module ADC Read Method (Response = " & response & ")", COMMAND & " " & channel)
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Sends the same FEM command as ReadFrequencyExtModuleStdPwrADC but uses a larger channel
    ''' table, including a Temperature channel. The only parsing difference is the extra stop letter
    ''' added below.
    ''' </summary>
    Public Overridable Function ReadFrequencyExtModule70GHzADC(ByVal adcChannel As FEM70_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the Frequency Extension Module

        Const COMMAND = "DIAG:DEB:FEM:ADC?"
        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case FEM70_ADC_Channel.P2_5V
                channel = "+2.5V supply cal"
            Case FEM70_ADC_Channel.P3_3V
                channel = "+3.3V supply cal"
            Case FEM70_ADC_Channel.P3_5V_PwrAmp2A
                channel = "+3.5VPA2A supply cal"
            Case FEM70_ADC_Channel.P3_5V_PwrAmp2B
                channel = "+3.5VPA2B supply cal"
            Case FEM70_ADC_Channel.P3_5V_PwrAmp2C
                channel = "+3.5VPA2C supply cal"
            Case FEM70_ADC_Channel.P3_5V_PwrAmp2D
                channel = "+3.5VPA2D supply cal"
            Case FEM70_ADC_Channel.P4_0V_A
                channel = "+4.0V supply cal"
            Case FEM70_ADC_Channel.P5_0V_AN
                channel = "+5.0VAN supply cal"
            Case FEM70_ADC_Channel.P5_0V_DA
                channel = "+5.0VDA supply cal"
            Case FEM70_ADC_Channel.P5_0V_DB
                channel = "+5.0VDB supply cal"
            Case FEM70_ADC_Channel.P5_0V_PwrAmp1A
                channel = "+5.0VPA1A supply cal"
            Case FEM70_ADC_Channel.P5_0V_PwrAmp1B
                channel = "+5.0VPA1B supply cal"
            Case FEM70_ADC_Channel.P24_0V
                channel = "+24.0V supply cal"
            Case FEM70_ADC_Channel.M2_5V
                channel = "-2.5V supply cal"
            Case FEM70_ADC_Channel.M3_3V
                channel = "-3.3V supply cal"
            Case FEM70_ADC_Channel.M5_0V
                channel = "-5.0V supply cal"
            Case FEM70_ADC_Channel.M37_0V
                channel = "-37.0V supply cal"

            ' The current-monitor labels below follow the supply labels. The Temperature and
            ' "Board Id" labels have no "cal" suffix.
            Case FEM70_ADC_Channel.VGA_1_Curr_Mon
                channel = "VGA1 current monitor cal"
            Case FEM70_ADC_Channel.VGA_2_Curr_Mon
                channel = "VGA2 current monitor cal"
            Case FEM70_ADC_Channel.BuffAmp_1_Curr_Mon
                channel = "B1 current monitor cal"
            Case FEM70_ADC_Channel.BuffAmp_2_Curr_Mon
                channel = "B2R2 current monitor cal"
            Case FEM70_ADC_Channel.BuffAmp_3_Curr_Mon
                channel = "B3 current monitor cal"
            Case FEM70_ADC_Channel.BuffAmp_4_Curr_Mon
                channel = "B4 current monitor cal"
            Case FEM70_ADC_Channel.DvrAmp_1_Curr_Mon
                channel = "D1 current monitor cal"
            Case FEM70_ADC_Channel.DvrAmp_2_Curr_Mon
                channel = "D2 current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_1A_Curr_Mon
                channel = "PA1A current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_HP_1B_Curr_Mon
                channel = "PA1B current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_2A_Curr_Mon
                channel = "PA2A current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_HP_2B_Curr_Mon
                channel = "PA2B current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_HP_2C_Curr_Mon
                channel = "PA2C current monitor cal"
            Case FEM70_ADC_Channel.PwrAmp_HP_2D_Curr_Mon
                channel = "PA2D current monitor cal"
            Case FEM70_ADC_Channel.BOARD_ID_Voltage
                channel = "Board Id"
            Case FEM70_ADC_Channel.Temperature
                channel = "Temperature"
        End Select

        ' Send the query
        Dim response As String = String.Empty
        QueryOPC(COMMAND & " '" & channel & "'", response, 20)

        ' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        ' The stop set here has three letters (A, V and C), so the number ends at whichever of
        ' them appears first after the label is stripped.
        Dim tempArr(2) As Char
        tempArr(0) = Char.Parse("A")
        tempArr(1) = Char.Parse("V")
        tempArr(2) = Char.Parse("C")
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        If Double.TryParse(tempString, temp) = False Then
            ' The original command and channel label travel with the exception so the failing
            ' query can be identified.
            Throw New InstrumentException("Invalid response received from Everest 'ReadFrequencyExtModule70GHzADC' Read Method (Response = " & response & ")", COMMAND & " " & channel)
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Reads the power regulator board ADC with DIAG:DEB:REG:ADC?. Its labels have no "Cal" suffix,
    ''' and supply, standby, fan and current channels are told apart only by the label text. The
    ''' reply is trimmed at the first A or V and parsed as in the other readers.
    ''' </summary>
    Public Overridable Function ReadRegulatorBoardADC(ByVal adcChannel As Regulator_Board_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the Power Regulator  Board.
        Const COMMAND = "DIAG:DEB:REG:ADC?"
        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case Regulator_Board_ADC_Channel.REG_BRD_BOARD_ID
                channel = "Board Id"
            Case Regulator_Board_ADC_Channel.REG_BRD_VFAN
                channel = "+V fan"
            Case Regulator_Board_ADC_Channel.REG_BRD_P1_5V
                channel = "+1.5V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P3_3V
                channel = "+3.3V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P3_9V
                channel = "+3.9V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P6_STDBY
                channel = "+6.0V standby"
            Case Regulator_Board_ADC_Channel.REG_BRD_P6_0V
                channel = "+6.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P9_0V
                channel = "+9.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P10_0V
                channel = "+10.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P13_0V
                channel = "+13V Main Voltage"
            Case Regulator_Board_ADC_Channel.REG_BRD_P13_CURRENT
                channel = "+13V Main current"
            Case Regulator_Board_ADC_Channel.REG_BRD_P15_0V
                channel = "+15.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P16_0V
                channel = "+16.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P24_0V
                channel = "+24.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P25_0V
                channel = "+25.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_P30_0V
                channel = "+30.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_M6_STDBY
                channel = "-6.0V standby"
            Case Regulator_Board_ADC_Channel.REG_BRD_M6_0V
                channel = "-6.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_M13_STDBY
                channel = "-13.0V standby"
            Case Regulator_Board_ADC_Channel.REG_BRD_M15_0V
                channel = "-15.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_M16_0V
                channel = "-16.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_M30_0V
                channel = "-30.0V supply"
            Case Regulator_Board_ADC_Channel.REG_BRD_M40_0V
                channel = "-40.0V supply"
        End Select

        ' Send the query
        Dim response As String = String.Empty
        QueryOPC(COMMAND & " '" & channel & "'", response, 20)

        ' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        Dim tempArr(1) As Char
        tempArr(0) = Char.Parse("A")
        tempArr(1) = Char.Parse("V")
        ' For "+13V Main current", the reply after stripping is expected to start with the number.
        ' The first A or V after it, in either case, ends the numeric text.
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        If Double.TryParse(tempString, temp) = False Then
            Throw New InstrumentException("Invalid response received from Everest Standard Power Switched Filter ADC Read Method (Response = " & response & ")", COMMAND & " " & channel)
        End If

        Return temp
    End Function

    ''' <summary>
    ''' Asks the instrument which YIG is fitted and maps the reply text to a YigType. The match is
    ''' case-insensitive because the reply is uppercased, and every alias listed must match the
    ''' whole reply exactly.
    ''' </summary>
    Public Overridable Function GetYigType() As YigType
        ' Reads the installed YIG type

        Const COMMAND = ":DIAGnostic:DEBug:YIG:DETect?"

        ' Send the command
        Dim response As String = String.Empty
        QueryOPC(COMMAND, response, 20)

        ' Process the response
        Select Case response.ToUpper
            ' Each Case accepts several spellings of the same source, so short and long forms of
            ' the reply map to one enum value.
            Case "ANR", "ANRI", "RENDALOR"
                Return YigType.RENDALOR
            Case "ESF", "ESFE", "ESFERA"
                Return YigType.ESFERA
            Case "MICR", "MICROLAMBDA", "ULAMBDA"
                Return YigType.ULAMBDA
            ' Any other reply, including surrounding whitespace or extra text, ends up here and
            ' raises InstrumentException with the raw reply and the command.
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetYigType' method (Response = " & response & ")", COMMAND)
        End Select

    End Function

    ''' <summary>
    ''' Reads the module information text once and extracts the ID for the requested module. It
    ''' finds the module's keyword, walks back to the preceding colon, reads forward to the next
    ''' comma and converts the text in between. The conversion is hexadecimal when the reply
    ''' mentions DIGITAL ID and decimal otherwise.
    ''' </summary>
    Public Overridable Function GetModuleId(ByVal moduleToRead As ModuleToRead) As Double

        Dim moduleID As Double = 0

        Try

            ' Send the command
            Dim response As String = String.Empty
            ' This uses plain Query with no OPC wait or timeout argument, unlike the ADC readers.
            Query(":DIAGnostic:module:information?", response)

            ' Uppercasing makes every later keyword search and the "X" removal independent of the
            ' reply's case.
            response = UCase(response)

            Dim digitalIdFlagIsPresent As Boolean = False

            ' A single flag for the whole reply decides the number format for whichever module is
            ' requested.
            If response.Contains("DIGITAL ID") Then
                digitalIdFlagIsPresent = True
            End If

            ' Process the response

            '' Determine the module requested
            Dim searchString As String = String.Empty
            Select Case moduleToRead
                Case ModuleToRead.REFERENCE_ID
                    ' InStr returns the 1-based position of the first occurrence, or 0 if the
                    ' keyword is absent. The position is stored as text and converted back to a
                    ' number below.
                    searchString = CStr(InStr(response, "REFERENCE"))
                Case ModuleToRead.DDC_ID
                    searchString = CStr(InStr(response, "DDC"))
                Case ModuleToRead.SYNTHESIZER_ID
                    searchString = CStr(InStr(response, "SYNTHESIZER"))
                Case ModuleToRead.ALC_ID
                    searchString = CStr(InStr(response, "ALC"))
                Case ModuleToRead.YIG_ID
                    searchString = CStr(InStr(response, "YIG"))
                Case ModuleToRead.SWITCHED_FILTER_ID
                    searchString = CStr(InStr(response, "SWITCHED FILTER"))
                Case ModuleToRead.FREQUENCY_EXTENSION_ID
                    searchString = CStr(InStr(response, "FREQUENCY EXTENSION"))
                ' This throw is inside the Try, so it is caught by the general handler below and
                ' wrapped in another InstrumentException.
                Case Else
                    Throw New InstrumentException("Invalid response received from 'Module-Information' method (response = " & response & ")", ":DIAGnostic:module:information?")
            End Select

            ' get the beginning
            Dim startOfModuleID As Integer = CInt(CDbl(searchString) - 16)
            Dim current_char As String = String.Empty

            ' The walk starts at 0-based index position minus 16, which is 15 characters left of
            ' the keyword's first character, and steps left one character at a time. It ends with
            ' startOfModuleID one below the colon's index. If the keyword is absent the start is
            ' -16, Substring throws, and the error is wrapped below.
            While current_char <> ":"
                current_char = response.Substring(startOfModuleID, 1)
                startOfModuleID -= 1
            End While

            ' escapes out first ":"
            Dim startOfID As Integer = startOfModuleID + 3
            ' Adding 3 moves from one below the colon to two past it, skipping the colon and the
            ' character that follows it. Example: a colon at index 10 gives startOfModuleID 9 and
            ' startOfID 12.
            Dim endOfModuleID As Integer = startOfID

            ' get the end
            While current_char <> ","
                ' current_char still holds ":" here, so the loop always runs at least once. It
                ' stops with endOfModuleID one past the comma's index.
                current_char = response.Substring(endOfModuleID, 1)
                endOfModuleID += 1
            End While

            ' escapes out the "," from the response
            Dim length As Integer = endOfModuleID - startOfID - 2

            ' length equals the comma index minus startOfID minus 1, so the slice leaves out both
            ' the comma and the character just before it. Example: colon at 10 and comma at 17
            ' give startOfID 12 and length 4, which takes indexes 12 to 15.
            Dim tempResponse As String = response.Substring(startOfID, length)

            ' convert the response to a double
            If digitalIdFlagIsPresent Then
                ' Because the reply was uppercased, an "0x" prefix appears as "0X"; every "X" is
                ' removed before the text is passed to ConvertHex.
                tempResponse = tempResponse.Replace("X", "")
                moduleID = Convert.ToDouble(ConvertHex(tempResponse))
            Else
                ' convert to double
                If Double.TryParse(tempResponse, moduleID) = False Then
                    ' This exception is itself caught by the general handler and becomes the inner
                    ' exception of the module-ID error.
                    Throw New InstrumentException("Not able to parse response received from Everest Synthesizer Read Module Information method (response = " & response & ")", ":DIAGnostic:module:information?")
                End If
            End If


        Catch ex As Threading.ThreadAbortException
            ' Thread aborts are rethrown unchanged, so they are not wrapped like other failures.
            Throw
        Catch ex As Exception
            ' The message identifies the module by its numeric enum value, and the original
            ' exception is kept as the inner exception.
            Throw New InstrumentException("Exception occurred when reading module ID: " & CInt(moduleToRead), ex)
        End Try

        ' Reached only on success; every failure path throws first.
        Return moduleID
    End Function

    ''' <summary>
    ''' Sets the YIG attenuator in debug mode. The caller's value is doubled before sending, so 5.5
    ''' goes out as "DIAGnostic:DEbug:SYNThesizer:YATT 11". The value is formatted with the current
    ''' culture.
    ''' </summary>
    Public Overridable Sub SetYTODSA(ByVal ytoDSAValue As Double)

        ' multiplies the ytoDSAValue by two to get the correct 'dbs'
        ytoDSAValue = 2 * ytoDSAValue

        Dim command As String = "DIAGnostic:DEbug:SYNThesizer:YATT "

        '' set the yig attenuator in debug mode
        WriteOPC(command & ytoDSAValue.ToString, 60)

        ' The fixed pause follows the OPC-synchronised write, so callers can issue the next
        ' command straight away.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Sends the integer DAC value as decimal text to the YTO YDAC debug command. This is the
    ''' implementation of the interface member of the same name.
    ''' </summary>
    Public Overridable Sub SetYTOCFDAC(ByVal dacValue As Integer) Implements IRendalorSignalGenerator.SetYTOCFDAC

        Dim command As String = ":DIAGnostic:DEBug:YTO:YDAC " & dacValue.ToString

        ' Send the command
        WriteOPC(command, 60)

        ' The same fixed pause is used as after the attenuator write.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Reads one of the two synthesizer-board ADC channels. The reply is trimmed at the first V
    ''' only, so an A in the reply does not end the number here.
    ''' </summary>
    Public Overridable Function ReadSynthesizerBoardADC(ByVal adcChannel As Synthesizer_Board_ADC_Channel) As Double
        ' Reads the "Diagnostic-Debug-Oscillator-DC Power Supply/General Information" category AD converter values for the Synthesizer Board

        ' Diag:Deb:Synt:ADC

        Dim channel As String = String.Empty

        ' Get the selected channel
        Select Case adcChannel
            Case Synthesizer_Board_ADC_Channel.YIG_LOOP_MON
                channel = "YL Monitor Cal"
            Case Synthesizer_Board_ADC_Channel.YIG_LOOP_MON_PHASE_DEVIATION
                channel = "Phase Deviation Cal"
        End Select


        ' Send the query
        Dim response As String = String.Empty
        ' Sent as, for example, :DIAG:DEB:SYNT:ADC? 'YL Monitor Cal'. The label is then stripped
        ' from the reply exactly as written.
        QueryOPC(":DIAG:DEB:SYNT:ADC? " & "'" & channel & "'", response, 20)

        '' Process the response
        response = response.Replace(channel & " = ", "")

        '' Attempt to find the end of the numeric characters
        Dim index As Integer = 0
        ' A one-element array holds only V. If the reply has no V, index is -1 and the Substring
        ' call below throws.
        Dim tempArr(0) As Char
        tempArr(0) = Char.Parse("V")
        index = response.ToUpper.IndexOfAny(tempArr)

        '' pull the numeric characters
        Dim tempString As String = String.Empty
        tempString = response.Substring(0, CInt(index))

        '' attempt the parse
        Dim temp As Double = 0.0
        If Double.TryParse(tempString, temp) = False Then
            Throw New InstrumentException("Invalid response received from Everest Synthesizer ADC Read Method (Response = " & response & ")", ":DIAG:DEB:SYNT:ADC? " & channel)
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Opens or closes the synthesizer PLL in debug mode using a plain Write without OPC. The pause
    ''' after it depends on the state: closing waits LONG_EMPIRICAL_DELAY and opening waits
    ''' EMPIRICAL_DELAY.
    ''' </summary>
    Public Overridable Sub SetLockLoopState(ByVal LockLoopState As LockLoopState)
        ' Configures the synthesizer Phase lock loop state in debug mode

        'Diag:Deb:Synt:PLL:STATe <mode>
        Dim strLockLoopState As String = ""
        ' Assigning Nothing to an Integer gives 0, so a state with no Case sleeps for zero
        ' milliseconds.
        Dim timeSleep As Integer = Nothing
        Select Case LockLoopState

            Case LockLoopState.OPEN
                strLockLoopState = ":DIAG:DEB:SYNT:PLL:STAT 0"
                timeSleep = EMPIRICAL_DELAY

            Case LockLoopState.CLOSED
                strLockLoopState = ":DIAG:DEB:SYNT:PLL:STAT 1"
                timeSleep = LONG_EMPIRICAL_DELAY

        End Select

        Write(strLockLoopState)
        ' The sleep runs after the write returns; it is the only wait, because Write is not
        ' OPC-synchronised.
        System.Threading.Thread.Sleep(timeSleep)
    End Sub

    ''' <summary>
    ''' Sends 1 only for State._ON; every other State value sends 0. A fixed pause follows the
    ''' write.
    ''' </summary>
    Public Overridable Sub SetDebugLockRetry(ByVal retryLock As InstrumentObject.State)
        ' Configures the synthesizer lock retry state in debug mode

        '' command string
        Dim command As String = "DEBug:RETry:SET "

        ' Any state other than _ON sends 0.
        If retryLock = State._ON Then
            command &= "1"
        Else
            command &= "0"
        End If

        '' send the command to the instrument
        Write(command)

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sets one of two DDC attenuators, choosing the DDC1 or DDC2 path from the register enum.
    ''' Unlike SetYTODSA, the value is sent unscaled, so 3.5 goes out as "DIAGnostic:DEbug:DDC1:DSA
    ''' 3.5".
    ''' </summary>
    Public Overridable Sub SetDDCDSA(ByVal digSA As DDC_DSA_ModuleRegister, ByVal DSAValue As Double)

        Dim command As String = "DIAGnostic:DEbug:"

        Select Case digSA

            Case DDC_DSA_ModuleRegister.DDC_DSA1
                command = command & "DDC1:DSA"

            Case DDC_DSA_ModuleRegister.DDC_DSA2
                command = command & "DDC2:DSA"

        End Select

        ' A register value with no Case leaves only the "DIAGnostic:DEbug:" prefix, and that is
        ' still written together with the value.
        WriteOPC(command & " " & DSAValue.ToString, 60)

        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

#End Region

End Class
