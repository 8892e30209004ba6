' Drives a vector network analyzer over text commands. Each public method builds one SCPI-style
' command string from a channel, port, trace or segment number and a typed value. It then sends
' the string with the base class's WriteOPC or Write, or sends a query with QueryOPC or Query and
' turns the reply back into an enum, number, state or raw text. The nested enums supply most
' command tokens, either by member name through ToString and Enum.Parse or through hand-written
' Select Case mappings. The bulk readers first switch the data format to ASCII with enhancement
' off and header FDH1. They then read a '#'-prefixed block until its declared length has arrived
' and split it on commas. Many setters pause for delays inherited from the base, and the checked
' discrete-frequency-list routines read back channel 1's sweep type and point count to confirm the
' change.
Imports Rendalor.Instrument

''' <summary>
''' Adds this analyzer's command set on top of VectorNetworkAnalyzer_Base, whose WriteOPC, QueryOPC,
''' Write, Query, Read and string-conversion helpers the methods below rely on.
''' </summary>
<global.System.Serializable()> _
Public Class Rendalor_MS46000x
    Inherits VectorNetworkAnalyzer_Base

#Region "Constants"
    ''' <summary>
    ''' Returned by GetSoftwareVersion and GetFirmwareVersion in simulation mode, where no query is
    ''' sent.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_VERSION As String = "0.00"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Both constructors only forward to the base, one with an interface type plus address and one
    ''' with a single resource name; this class adds no setup of its own.
    ''' </summary>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "VNA Commands"
    ''' <summary>
    ''' Maps each SweepType to its short token (LIN, LOG, FSEGM, ISEGM, POW). The aliases Segment
    ''' and FSEGM share FSEGMent's value, and LinearFrequency shares LINear's, so they take the same
    ''' branches. A value outside the five cases leaves the token empty and the command goes out
    ''' with nothing after TYP. Example: channel 1 with POWer gives ':SENSe1:SWEep:TYP POW'.
    ''' </summary>
    Public Sub SetSweepType(ByVal channel As Integer, ByVal sweepType As SweepType)
        Dim mappedSweepType As String = String.Empty

        Select Case sweepType
            Case SweepType.LINear
                mappedSweepType = "LIN"
            Case SweepType.LOGarithmic
                mappedSweepType = "LOG"
            Case SweepType.FSEGMent
                mappedSweepType = "FSEGM"
            Case SweepType.ISEGMent
                mappedSweepType = "ISEGM"
            Case SweepType.POWer
                mappedSweepType = "POW"
        End Select

        WriteOPC(":SENSe" & channel.ToString & ":SWEep:TYP " & mappedSweepType, 60)
    End Sub
    ''' <summary>
    ''' Reverse of SetSweepType. The reply is compared exactly, with no trimming or case folding, so
    ''' only the five bare tokens are accepted. Any other reply raises InstrumentException carrying
    ''' the reply text. The checked discrete-frequency-list overloads call this on channel 1 to
    ''' confirm FSEGM mode.
    ''' </summary>
    Public Function GetSweepType(ByVal channel As Integer) As SweepType
        Dim result As String = ""

        QueryOPC(":SENSe" & channel.ToString & ":SWEep:TYP?", result, 20)

        Select Case result
            Case "LIN"
                Return SweepType.LINear
            Case "LOG"
                Return SweepType.LOGarithmic
            Case "FSEGM"
                Return SweepType.FSEGMent
            Case "ISEGM"
                Return SweepType.ISEGMent
            Case "POW"
                Return SweepType.POWer
            Case Else
                Throw New InstrumentException("Invalid sweep type was returned. Valid types are LIN, LOG, FSEGM, ISEGM, and POW. The VNA returned: " & result)
        End Select
    End Function

    ''' <summary>
    ''' The IFBandwidth value is concatenated into the command with &amp;; the Long overload below
    ''' sends a raw hertz number instead.
    ''' </summary>
    Public Overloads Sub SetIFBW(ByVal channel As Integer, ByVal iFBW As IFBandwidth)
        WriteOPC(":SENSe" & channel & ":BWIDth " & iFBW, 60)
    End Sub

    ''' <summary>
    ''' Example: channel 1 and 1000 give ':SENSe1:BWIDth 1000'.
    ''' </summary>
    Public Overloads Sub SetIFBW(ByVal channel As Integer, ByVal iFBWInHz As Long)
        WriteOPC(":SENSe" & channel & ":BWIDth " & iFBWInHz.ToString(), 60)
    End Sub

    ''' <summary>
    ''' Channel-wide bandwidth, parsed with the base's ConvertStringToLong; the two-argument
    ''' overload further down reads a single FSEGMent's bandwidth.
    ''' </summary>
    Public Overloads Function GetIFBW(ByVal channel As Integer) As Long
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":BWIDth?", result, 20)

        Return ConvertStringToLong(result)
    End Function

    ''' <summary>
    ''' Only Standard sends STAN; every other value, MultiSource included, sends MSOUR. The base's
    ''' EMPIRICAL_DELAY pause follows the write.
    ''' </summary>
    Public Sub SetReceiverConfiguration(ByVal channel As Integer, ByVal receiverConfig As ReceiverConfiguration)
        If receiverConfig = Rendalor_MS46000x.ReceiverConfiguration.Standard Then
            WriteOPC(":SENSe" & channel & ":RECEiver:CONFiguration STAN", 60)
        Else
            WriteOPC(":SENSe" & channel & ":RECEiver:CONFiguration MSOUR", 60)
        End If
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The reply must be exactly STAN or MSOUR, with no trimming; any other text throws
    ''' InstrumentException.
    ''' </summary>
    Public Function GetReceiverConfiguration(ByVal channel As Integer) As ReceiverConfiguration
        Dim result As String = ""
        Dim cmd As String = ":SENSe" & channel & ":RECEiver:CONFiguration?"

        QueryOPC(cmd, result, 20)

        If result = "STAN" Then
            Return Rendalor_MS46000x.ReceiverConfiguration.Standard
        ElseIf result = "MSOUR" Then
            Return Rendalor_MS46000x.ReceiverConfiguration.MultiSource
        Else
            Throw New InstrumentException("Invalid receiver configuration was returned")
        End If
    End Function

    ''' <summary>
    ''' The frequency is formatted with InvariantCulture so the decimal separator is a period
    ''' whatever the PC's locale, and the unit member name follows after a space. Example: 2.5 with
    ''' the default Hz on channel 1 gives ':SENSe1:FREQuency:STARt 2.5 Hz'.
    ''' </summary>
    Public Overloads Sub SetStartFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz)
        WriteOPC(":SENSe" & channel & ":FREQuency:STARt" & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
        ' The EMPIRICAL_DELAY pause from the base follows the write here, as it does in the stop
        ' and CW frequency setters.
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Same formatting and pause as SetStartFreq, applied to the stop edge.
    ''' </summary>
    Public Overloads Sub SetStopFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz)
        WriteOPC(":SENSe" & channel & ":FREQuency:STOP" & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' The reply is parsed with the base's ConvertStringToDecimal, and no unit scaling is applied
    ''' here.
    ''' </summary>
    Public Overloads Function GetStartFreq(ByVal channel As Integer) As Decimal
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FREQuency:STARt?", result, 20)

        Return ConvertStringToDecimal(result)
    End Function
    Public Overloads Function GetStopFreq(ByVal channel As Integer) As Decimal
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FREQuency:STOP?", result, 20)

        Return ConvertStringToDecimal(result)
    End Function
    ''' <summary>
    ''' Global setting with no channel number: Internal sends INT and every other value sends EXT.
    ''' </summary>
    Public Sub SetReferenceSource(ByVal refSource As ReferenceSource)
        If refSource = Rendalor_MS46000x.ReferenceSource.Internal Then
            WriteOPC(":SENS:FREQ:REF:SOUR INT", 60)
        Else
            WriteOPC(":SENS:FREQ:REF:SOUR EXT", 60)
        End If
    End Sub
    ''' <summary>
    ''' Only an exact INT reply maps to Internal; any other text, an empty reply included, comes
    ''' back as External instead of raising.
    ''' </summary>
    Public Function GetReferenceSource() As ReferenceSource
        Dim result As String = String.Empty
        QueryOPC(":SENS:FREQ:REF:SOUR?", result, 20)

        If result = "INT" Then
            Return Rendalor_MS46000x.ReferenceSource.Internal
        Else
            Return Rendalor_MS46000x.ReferenceSource.External
        End If
    End Function

    ''' <summary>
    ''' Overload without a channel, using the short ':SENS:FSEGM' form. Example: port 2 and -10 give
    ''' ':SENS:FSEGM:POW:PORT2 -10'.
    ''' </summary>
    Public Sub SetPowerLevelFSEGM(ByVal portNumber As Integer, ByVal powerLevel As Single)
        WriteOPC(":SENS:FSEGM:POW:PORT" & portNumber.ToString & " " & powerLevel.ToString, 60)
    End Sub
    Public Overloads Sub SetAverageCount(ByVal channel As Integer, ByVal avgCount As Integer)
        WriteOPC(":SENSe" & channel & ":AVERage:COUNt " & avgCount.ToString, 60)
    End Sub
    ''' <summary>
    ''' Convert.ToInt32 throws FormatException on non-numeric text, and nothing here catches it.
    ''' </summary>
    Public Function GetAverageCount(ByVal channel As Integer) As Integer
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":AVERage:COUNt?", result, 20)
        Return Convert.ToInt32(result)
    End Function

    ''' <summary>
    ''' state.ToString.Remove(0, 1) drops the first character of the State member's name and sends
    ''' the rest; many setters below reuse this idiom.
    ''' </summary>
    Public Overloads Sub SetAverageState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SENSe" & channel & ":AVERage " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' The reply is trimmed and upper-cased before matching, so '1', 'on' and ' ON ' all give
    ''' State.On. Anything else throws InstrumentException wrapping an ArgumentException that
    ''' carries the raw reply. Many State getters below repeat this pattern.
    ''' </summary>
    Public Function GetAverageState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":AVERage?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' The AverageType member name is sent unchanged, and GetAverageType depends on the reply
    ''' matching one of those names.
    ''' </summary>
    Public Overloads Sub SetAverageType(ByVal channel As Integer, ByVal avgType As AverageType)
        WriteOPC(":SENSe" & channel & ":AVERage:TYPe " & avgType.ToString, 60)
    End Sub

    ''' <summary>
    ''' Enum.Parse is case-sensitive here and throws ArgumentException when the reply names no
    ''' member. A purely numeric reply parses to that number even if no member has it. The other
    ''' Enum.Parse getters in this class behave the same way.
    ''' </summary>
    Public Function GetAverageType(ByVal channel As Integer) As AverageType
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":AVERage:TYPe?", result, 20)

        Return DirectCast([Enum].Parse(GetType(AverageType), result), AverageType)
    End Function

    Public Sub RestartAverageSweep(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":AVERage:CLEar", 60)
    End Sub


    ''' <summary>
    ''' Uses the same first-character-dropping idiom as SetAverageState, for the CW sweep switch.
    ''' </summary>
    Public Sub SetCwSweepModeState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SENSe" & channel & ":SWEep:CW " & state.ToString.Remove(0, 1), 60)
    End Sub
    Public Function GetCwSweepModeState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":SWEep:CW?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function
    ''' <summary>
    ''' Point count for CW mode, kept separate from the swept-mode count that SetSweepPoint sets.
    ''' </summary>
    Public Sub SetCwSweepPoint(ByVal channel As Integer, ByVal numOfDataPoint As Long)
        WriteOPC(":SENSe" & channel & ":SWEep:CW:POINt " & numOfDataPoint.ToString, 60)
    End Sub
    Public Function GetCwSweepPoint(ByVal channel As Integer) As Long
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":SWEep:CW:POINt?", result, 20)
        Return ConvertStringToLong(result)
    End Function
    ''' <summary>
    ''' Formatted like SetStartFreq, as an invariant decimal plus unit name, and followed by the
    ''' EMPIRICAL_DELAY pause.
    ''' </summary>
    Public Sub SetCwFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz)
        WriteOPC(":SENSe" & channel & ":FREQuency:CW" & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Function GetCwFreq(ByVal channel As Integer) As Decimal
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FREQuency:CW?", result, 20)

        Return ConvertStringToDecimal(result)
    End Function
    ''' <summary>
    ''' Point count for the normal sweep. The checked discrete-frequency-list overloads compare
    ''' GetSweepPoint(1) with their expected count.
    ''' </summary>
    Public Overloads Sub SetSweepPoint(ByVal channel As Integer, ByVal numOfDataPoint As Long)
        WriteOPC(":SENSe" & channel & ":SWEep:POINt " & numOfDataPoint.ToString, 60)
    End Sub
    Public Overloads Function GetSweepPoint(ByVal channel As Integer) As Long
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":SWEep:POINt?", result, 20)
        Return ConvertStringToLong(result)
    End Function
    ''' <summary>
    ''' Builds the token case by case. A HoldMode outside Hold, Single_Sweep and Continuous_Sweep
    ''' throws before anything is written.
    ''' </summary>
    Public Overloads Sub SetHoldFunction(ByVal channel As Integer, ByVal holdMode As HoldMode)
        Dim cmd As String = ":SENSe" & channel & ":HOLD:FUNCtion "
        Select Case holdMode
            Case HoldMode.Hold
                cmd += "HOLD"
            Case HoldMode.Single_Sweep
                cmd += "SING"
            Case HoldMode.Continuous_Sweep
                cmd += "CONT"
            Case Else
                Throw New InstrumentException("Hold Mode is invalid", _
                                              New ArgumentException("Hold Mode: " & holdMode.ToString(), "holdMode"))
        End Select

        WriteOPC(cmd, 60)
    End Sub

    ''' <summary>
    ''' Accepts either the word or a digit after trimming and upper-casing: CONT or 0, HOLD or 1,
    ''' SING or 2.
    ''' </summary>
    Public Function GetHoldFunction(ByVal channel As Integer) As HoldMode
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":HOLD:FUNCtion?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "CONT", "0"
                Return HoldMode.Continuous_Sweep
            Case "HOLD", "1"
                Return HoldMode.Hold
            Case "SING", "2"
                Return HoldMode.Single_Sweep
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "HoldMode"))
        End Select
    End Function

    ''' <summary>
    ''' Channel-qualified form of the port power setter. The overload that also takes a segment
    ''' number is further down.
    ''' </summary>
    Public Sub SetPowerLevelFSEGM(ByVal channel As Integer, ByVal portNumber As Integer, ByVal powerLevel As Single)
        WriteOPC(":SENSe" & channel & ":FSEGMent:POWer:PORT" & portNumber.ToString & " " & powerLevel.ToString, 60)
    End Sub

#End Region

#Region "VNA Level commands"

    ''' <summary>
    ''' Lets the base fill the table first, then adds one row for the device reported on channel 1
    ''' when the model query succeeds. The table must already have Model, SN, Options and Version
    ''' columns. The first field is split on '-', so 'AB-12' puts AB in Model and 12 in Options. A
    ''' first field with no hyphen leaves tokens with one element, and tokens(1) then throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Overrides Sub GetAttachedDevice(ByRef tblDUTAttached As DataTable)
        MyBase.GetAttachedDevice(tblDUTAttached)

        Dim autobotModelConnectorOptionAndSerialNumber As String() = Nothing
        If GetAutobotModelConnectorOptionAndSerialNumber(1, autobotModelConnectorOptionAndSerialNumber) Then
            Dim tokens As String() = autobotModelConnectorOptionAndSerialNumber(0).Split("-"c)

            Dim row As DataRow = tblDUTAttached.NewRow()
            row("Model") = tokens(0)
            row("SN") = autobotModelConnectorOptionAndSerialNumber(1)
            row("Options") = tokens(1)
            ' Version is written as the fixed text '0'; no version query is made for the attached
            ' device.
            row("Version") = "0"
            tblDUTAttached.Rows.Add(row)
        End If
    End Sub

    ''' <summary>
    ''' Returns False, leaving the array argument as it was, when the reply lacks the model marker
    ''' text. Otherwise the reply is split on commas, and fields 0 and 1 each keep only the text
    ''' after their first colon, with CR-LF removed. Fields 'Label:AB-12' and 'SN:345' become AB-12
    ''' and 345. A field with no colon is kept whole, because IndexOf gives -1 and Substring(0)
    ''' returns the full text. A reply with fewer than two comma fields throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function GetAutobotModelConnectorOptionAndSerialNumber(ByVal channel As Integer, ByRef autobotModelConnectorOptionAndSerialNumber As String()) As Boolean
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:MODel?", result, 20)

        If result.IndexOf("SmartCal Model:") < 0 Then
            Return False
        End If
        autobotModelConnectorOptionAndSerialNumber = Split(result.ToString(), ",")
        autobotModelConnectorOptionAndSerialNumber(0) = autobotModelConnectorOptionAndSerialNumber(0).Substring(autobotModelConnectorOptionAndSerialNumber(0).IndexOf(":") + 1)
        autobotModelConnectorOptionAndSerialNumber(1) = autobotModelConnectorOptionAndSerialNumber(1).Substring(autobotModelConnectorOptionAndSerialNumber(1).IndexOf(":") + 1)

        ' Only the exact two-character CR-LF sequence is removed; a lone CR or LF stays in the
        ' text.
        autobotModelConnectorOptionAndSerialNumber(0) = autobotModelConnectorOptionAndSerialNumber(0).Replace(vbCrLf, "")
        autobotModelConnectorOptionAndSerialNumber(1) = autobotModelConnectorOptionAndSerialNumber(1).Replace(vbCrLf, "")

        Return True
    End Function

    ''' <summary>
    ''' Characterization, begin, abort and continue are separate commands. This class keeps no
    ''' record of which step a calibration has reached, so callers sequence the steps and can poll
    ''' GetCorrectionEcalStatus.
    ''' </summary>
    Public Sub SetCorrectionEcalBeginCharacterization(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:CHAR", 60)
    End Sub

    Public Sub SetCorrectionEcalBeginCal(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:BEGIN", 60)
    End Sub

    Public Sub SetCorrectionEcalAbortCal(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:ABORT", 60)
    End Sub

    Public Sub SetCorrectionEcalContinueCal(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:CONTINUE", 60)
    End Sub

    ''' <summary>
    ''' The trimmed reply goes through Convert.ToInt32, which throws on non-numeric text.
    ''' </summary>
    Public Function GetCorrectionEcalStatus(ByVal channel As Integer) As Integer
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:STATus?", result, 20)

        Return Convert.ToInt32(Trim(result))
    End Function

    ''' <summary>
    ''' Unlike most setters, this one waits LONG_EMPIRICAL_DELAY after the write, as both
    ''' orientation setters below also do.
    ''' </summary>
    Public Sub SetCorrectionEcalAutoOriUseState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:AUTO:ORI " & state.ToString.Remove(0, 1), 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Function GetCorrectionEcalAutoOriUseState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:AUTO:ORI?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Sends a single orientation name such as A2B1, followed by the long delay.
    ''' </summary>
    Public Sub SetCorrectionEcalPortOrientation2PortCal(ByVal channel As Integer, ByVal portOrientation As EcalPortOrientationType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:ORI " & portOrientation.ToString, 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Parses one orientation name. A reply holding two comma-joined names, as the 4-port setter
    ''' writes, matches no member and throws ArgumentException.
    ''' </summary>
    Public Function GetCorrectionEcalPortOrientation2PortCal(ByVal channel As Integer) As EcalPortOrientationType
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:ORI?", result, 20)

        Return DirectCast([Enum].Parse(GetType(EcalPortOrientationType), result), EcalPortOrientationType)
    End Function

    ''' <summary>
    ''' Joins the two names with a comma. Example: A1B2 and C3D4 on channel 1 give
    ''' ':SENSe1:CORRection:COLLect:ECAL:ORI A1B2,C3D4'.
    ''' </summary>
    Public Sub SetCorrectionEcalPortOrientation4PortCal(ByVal channel As Integer, ByVal portOrientationPrimary As EcalPortOrientationType, ByVal portOrientationSecondary As EcalPortOrientationType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:ORI " & portOrientationPrimary.ToString() & "," & portOrientationSecondary.ToString(), 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Returns the trimmed reply text instead of an enum, because a pair of names cannot be parsed
    ''' into one EcalPortOrientationType.
    ''' </summary>
    Public Function GetCorrectionEcalPortOrientation4PortCal(ByVal channel As Integer) As String
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:ORI?", result, 20)

        Return Trim(result)
    End Function

    ''' <summary>
    ''' portCombination is pasted between PORT and the colon without any check, so its format is up
    ''' to the caller. Example: '12' with FULL2 gives
    ''' ':SENSe1:CORRection:COLLect:ECAL:PORT12:FULL2'. A fixed 100 ms pause follows the write.
    ''' </summary>
    Public Sub SetCorrectionEcalCalibrationPortType4port(ByVal channel As Integer, ByVal portCombination As String, ByVal method As PortCalibrationType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:ECAL:PORT" & portCombination & ":" & method.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' A reply such as FULL2 must match a CalibrationType name exactly for the case-sensitive
    ''' Enum.Parse.
    ''' </summary>
    Public Function GetCorrectionCalibrationType(ByVal channel As Integer) As CalibrationType
        Dim result As String = String.Empty

        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:METHod:TYPE?", result, 20)

        Return DirectCast([Enum].Parse(GetType(CalibrationType), result), CalibrationType)
    End Function

    ''' <summary>
    ''' Channel-qualified read of FSEGMent port power. Convert.ToSingle throws FormatException on
    ''' non-numeric text.
    ''' </summary>
    Public Function GetPowerLevelFSEGM(ByVal channel As Integer, ByVal portNumber As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FSEGMent:POWer:PORT" & portNumber.ToString & "?", result, 20)

        Return Convert.ToSingle(result)
    End Function

    ''' <summary>
    ''' The CalibrationMethod name, for example SOLT, is sent as is, and
    ''' GetCorrectionCalibrationMethod parses it back by name.
    ''' </summary>
    Public Sub SetCorrectionCalibrationMethod(ByVal channel As Integer, ByVal method As CalibrationMethod)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:METHod " & method.ToString, 60)
    End Sub

    Public Function GetCorrectionCalibrationMethod(ByVal channel As Integer) As CalibrationMethod
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:METHod?", result, 20)

        Return DirectCast([Enum].Parse(GetType(CalibrationMethod), result), CalibrationMethod)
    End Function

    ''' <summary>
    ''' COAX, NONDDIS or WAVEGUIDE is sent by name and read back the same way.
    ''' </summary>
    Public Sub SetCorrectionCalibrationLineType(ByVal channel As Integer, ByVal line As CalibrationLineType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:LINE " & line.ToString, 60)
    End Sub

    Public Function GetCorrectionCalibrationLineType(ByVal channel As Integer) As CalibrationLineType
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:LINE?", result, 20)

        Return DirectCast([Enum].Parse(GetType(CalibrationLineType), result), CalibrationLineType)
    End Function

    ''' <summary>
    ''' Sends the TFR clear. ClearThruCalibrationCorrection below sends THR instead; the two method
    ''' names are close, so check the command before swapping one for the other.
    ''' </summary>
    Public Sub ClearCorrectionThruCalibrations(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:TFR:CLEar", 60)
    End Sub

    Public Sub ClearThruCalibrationCorrection(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:THR:CLEar", 60)
    End Sub

    ''' <summary>
    ''' FIXED or SLIDING is sent by name.
    ''' </summary>
    Public Sub SetCorrectionCalibrationLoadType(ByVal channel As Integer, ByVal load As CalibrationLoadType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:LOAD " & load.ToString, 60)
    End Sub

    ''' <summary>
    ''' Isolation coefficients are switched with the first-character-dropping State idiom.
    ''' </summary>
    Public Sub SetCorrectionIsolationCoeffUseState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SENSe" & channel & ":CORRection:ISOLation:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetCorrectionIsolationCoeffUseState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:ISOLation:STATe?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Uses the same pasted portCombination as the ECAL variant but without its pause. Example:
    ''' '12' with TFRB gives ':SENSe1:CORRection:COLLect:PORT12:TFRB'.
    ''' </summary>
    Public Sub SetCorrectionPortCalibrationType(ByVal channel As Integer, ByVal portCombination As String, ByVal calType As PortCalibrationType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":" & calType.ToString, 60)
    End Sub

    ''' <summary>
    ''' The type name itself becomes the last command node. Example: FULL3 gives
    ''' ':SENSe1:CORRection:COLLect:FULL3'.
    ''' </summary>
    Public Sub SetCorrectionCalibrationType(ByVal channel As Integer, ByVal calType As CalibrationType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:" & calType.ToString, 60)
    End Sub

    ''' <summary>
    ''' The length is appended through Double.ToString after THRu:LENGth for the pasted port
    ''' combination.
    ''' </summary>
    Public Sub SetCorrectionPortCalibrationThruLength(ByVal channel As Integer, ByVal portCombination As String, ByVal length As Double)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:LENGth " & length.ToString, 60)
    End Sub

    ''' <summary>
    ''' Reads through the base's QueryOPCDouble into a local that starts at 0 and is returned as
    ''' that call leaves it.
    ''' </summary>
    Public Function GetCorrectionPortCalibrationThruLength(ByVal channel As Integer, ByVal portCombination As String) As Double
        Dim length As Double = 0
        QueryOPCDouble(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:LENGth?", length, 10)
        Return length
    End Function

    ''' <summary>
    ''' Same pattern as the thru length setter, for the LOSS node.
    ''' </summary>
    Public Sub SetCorrectionPortCalibrationThruLoss(ByVal channel As Integer, ByVal portCombination As String, ByVal loss As Double)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:LOSS " & loss.ToString, 60)
    End Sub

    Public Function GetCorrectionPortCalibrationThruLoss(ByVal channel As Integer, ByVal portCombination As String) As Double
        Dim loss As Double = 0
        QueryOPCDouble(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:LOSS?", loss, 10)
        Return loss
    End Function

    ''' <summary>
    ''' The hertz value is sent through Decimal.ToString, and the getter reads it back as a Decimal
    ''' through QueryOPCDecimal.
    ''' </summary>
    Public Sub SetCorrectionPortCalibrationThruFrequencyHz(ByVal channel As Integer, ByVal portCombination As String, _
                                                           ByVal frequencyHz As Decimal)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:FREQuency " & frequencyHz.ToString, 60)
    End Sub

    Public Function GetCorrectionPortCalibrationThruFrequencyHz(ByVal channel As Integer, ByVal portCombination As String) As Decimal
        Dim loss As Decimal = 0
        QueryOPCDecimal(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRu:FREQuency?", loss, 10)
        Return loss
    End Function

    ''' <summary>
    ''' The kit text is sent unquoted, unlike the label setter below, which wraps its text in double
    ''' quotes.
    ''' </summary>
    Public Sub SetCorrectionWaveGuideKitType(ByVal channel As Integer, ByVal kitType As String)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:KIT " & kitType, 60)
    End Sub

    ''' <summary>
    ''' The local starts as '0' and holds whatever QueryOPC leaves in it; the reply is returned
    ''' untrimmed.
    ''' </summary>
    Public Function GetCorrectionWaveGuideKitType(ByVal channel As Integer) As String
        Dim loss As String = "0"
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:KIT?", loss, 20)
        Return loss
    End Function

    ''' <summary>
    ''' The label is wrapped in double quotes. Example: MyKit gives
    ''' ':SENSe1:CORRection:COLLect:WAVeguide:LABel "MyKit"'.
    ''' </summary>
    Public Sub SetCorrectionWaveGuideLabel(ByVal channel As Integer, ByVal kitLabel As String)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:LABel " & ControlChars.Quote & kitLabel & ControlChars.Quote, 60)
    End Sub

    Public Function GetCorrectionWaveGuideLabel(ByVal channel As Integer) As String
        Dim loss As String = "0"
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:LABel?", loss, 20)
        Return loss
    End Function

    ''' <summary>
    ''' No channel is used. The integer picks the CKIT number and the label goes in single quotes.
    ''' Example: 3 and MyKit give ':SENSe:CORRection:COLLect:SOLX:CKIT3:LABel 'MyKit''.
    ''' </summary>
    Public Sub SetCorrectionUserDefinedCalkitLabel(ByVal parameter As Integer, ByVal kitLabel As String)
        WriteOPC(":SENSe:CORRection:COLLect:SOLX:CKIT" & parameter.ToString() & ":LABel '" & kitLabel & "'", 60)
    End Sub

    Public Function GetCorrectionUserDefinedCalkitLabel(ByVal parameter As Integer) As String
        Dim loss As String = "0"
        QueryOPC(":SENSe:CORRection:COLLect:SOLX:CKIT" & parameter.ToString() & ":LABel?", loss, 20)
        Return loss
    End Function

    ''' <summary>
    ''' The cutoff frequency is sent through Double.ToString, and its getter reads it back through
    ''' QueryOPCDouble.
    ''' </summary>
    Public Sub SetCorrectionWaveGuideCutoffFrequency(ByVal channel As Integer, ByVal cutoffFreqHz As Double)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:FREQuency " & cutoffFreqHz.ToString, 60)
    End Sub

    Public Function GetCorrectionWaveGuideCutoffFrequency(ByVal channel As Integer) As Double
        Dim loss As Double = 0
        QueryOPCDouble(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:FREQuency?", loss, 10)
        Return loss
    End Function

    ''' <summary>
    ''' The dielectric constant uses the same Double write and QueryOPCDouble read pattern.
    ''' </summary>
    Public Sub SetCorrectionWaveGuideDielectricConstant(ByVal channel As Integer, ByVal dielectricConst As Double)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:DIELectric " & dielectricConst.ToString, 60)
    End Sub

    Public Function GetCorrectionWaveGuideDielectricConstant(ByVal channel As Integer) As Double
        Dim loss As Double = 0
        QueryOPCDouble(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:DIELectric?", loss, 10)
        Return loss
    End Function

    ''' <summary>
    ''' shortNumber is appended to SHORT, so 2 addresses the SHORT2:OFFSet node; the length is sent
    ''' through Double.ToString.
    ''' </summary>
    Public Sub SetCorrectionWaveGuideShortOffsetLength(ByVal channel As Integer, ByVal shortNumber As Integer, ByVal lenghtMeters As Double)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:SHORT" & shortNumber & ":OFFSet " & lenghtMeters.ToString, 60)
    End Sub

    Public Function GetCorrectionWaveGuideShortOffsetLength(ByVal channel As Integer, ByVal shortNumber As Integer) As Double
        Dim loss As Double = 0
        QueryOPCDouble(":SENSe" & channel & ":CORRection:COLLect:WAVeguide:SHORT" & shortNumber & ":OFFSet?", loss, 10)
        Return loss
    End Function


    ''' <summary>
    ''' Measures the thru standard for the pasted port combination; PerformPortIsolationCalibration
    ''' below does the same with ISOL.
    ''' </summary>
    Public Sub PerformPortThruCalibration(ByVal channel As Integer, ByVal portCombination As String)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":THRU", 60)
    End Sub

    Public Sub PerformPortIsolationCalibration(ByVal channel As Integer, ByVal portCombination As String)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":ISOL", 60)
    End Sub

    ''' <summary>
    ''' The connector name, such as CMK, is sent as is, and GetCorrectionPortConnectorType parses it
    ''' back by name.
    ''' </summary>
    Public Sub SetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer, ByVal connectorType As CalibrationConnectorType)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":CONNector " & connectorType.ToString, 60)
    End Sub

    ''' <summary>
    ''' portPair is appended right after THR. Example: 12 gives ':SENSe1:CORRection:COLLect:THRU:ADD
    ''' THR12'.
    ''' </summary>
    Public Sub SetCorrectionThruPortPairType(ByVal channel As Integer, ByVal portPair As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:THRU:ADD THR" & portPair.ToString(), 60)
    End Sub

    Public Function GetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer) As CalibrationConnectorType
        Dim result As String = ""
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":CONNector?", result, 20)
        Return DirectCast([Enum].Parse(GetType(CalibrationConnectorType), result), CalibrationConnectorType)
    End Function

    ''' <summary>
    ''' Open, short and load each have their own per-port method. The short overload that takes a
    ''' number targets numbered shorts, for example SHORT2.
    ''' </summary>
    Public Sub PerformMeasureOPENCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":OPEN", 60)
    End Sub

    Public Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":SHORT", 60)
    End Sub

    Public Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer, ByVal shortNumber As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":SHORT" & shortNumber.ToString(), 60)
    End Sub

    Public Sub PerformMeasureLOADCalibrationStandard(ByVal channel As Integer, ByVal port As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":LOAD", 60)
    End Sub

    Public Sub CalculateAndSaveCalibrationCoefficients(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:SAVE", 60)
    End Sub

    ''' <summary>
    ''' Reads the segment count through QueryOPCInteger into a local that starts at 0.
    ''' </summary>
    Public Function GetFrequencySegmentCount(ByVal channel As Integer) As Integer
        Dim result As Integer = 0
        QueryOPCInteger(":SENSe" & channel & ":FSEGMent:COUNt?", result, 10)
        Return result
    End Function

    ''' <summary>
    ''' Segment-specific power. Example: channel 1, port 2, segment 3 and -5 give
    ''' ':SENSe1:FSEGMent3:POWer:PORT2 -5'.
    ''' </summary>
    Public Sub SetPowerLevelFSEGM(ByVal channel As Integer, ByVal portNumber As Integer, ByVal segmentNo As Integer, _
                                  ByVal powerLevel As Single)
        WriteOPC(":SENSe" & channel & ":FSEGMent" & segmentNo & ":POWer:PORT" & portNumber.ToString & " " _
                & powerLevel.ToString, 60)
    End Sub

    ''' <summary>
    ''' Segment-specific read with the same node layout as the setter; Convert.ToSingle throws on
    ''' non-numeric text.
    ''' </summary>
    Public Function GetPowerLevelFSEGM(ByVal channel As Integer, ByVal portNumber As Integer, ByVal segmentNo As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FSEGMent" & segmentNo & ":POWer:PORT" & portNumber.ToString & "?", result, 20)

        Return Convert.ToSingle(result)
    End Function

    ''' <summary>
    ''' Segment-level bandwidth. Example: segment 3 at 1000 Hz gives ':SENSe1:FSEGMent3:BWIDth
    ''' 1000'; the channel-wide overloads are near the top.
    ''' </summary>
    Public Overloads Sub SetIFBW(ByVal channel As Integer, ByVal segmentNo As Integer, ByVal iFBWInHz As Long)
        WriteOPC(":SENSe" & channel & ":FSEGMent" & segmentNo & ":BWIDth " & iFBWInHz.ToString(), 60)
    End Sub

    Public Overloads Function GetIFBW(ByVal channel As Integer, ByVal segmentNo As Integer) As Long
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FSEGMent" & segmentNo & ":BWIDth?", result, 20)
        Return ConvertStringToLong(result)
    End Function

    ''' <summary>
    ''' Averaging count for frequency-segment mode, kept separate from the channel averaging count
    ''' that SetAverageCount sets.
    ''' </summary>
    Public Sub SetAverageCountFSEGM(ByVal channel As Integer, ByVal avgCount As Integer)
        WriteOPC(":SENSe" & channel & ":FSEGMent:AVERage:COUNt " & avgCount.ToString, 60)
    End Sub

    Public Function GetAverageCountFSEGM(ByVal channel As Integer) As Integer
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":FSEGMent:AVERage:COUNt?", result, 20)
        Return Convert.ToInt32(result)
    End Function

    ''' <summary>
    ''' First of the OFFSet methods for multi-source setups, which also cover start/stop, receiver
    ''' multiplier and divisor, internal source state and OFFSet:DONe.
    ''' </summary>
    Public Sub ClearMultipleSourceOffset(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:CLEar", 60)
    End Sub

    ''' <summary>
    ''' Formatted like SetStartFreq but with no pause afterwards. The getter returns a Double read
    ''' through QueryOPCDouble without unit scaling.
    ''' </summary>
    Public Sub SetMultipleSourceStartFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:STARt" & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
    End Sub

    Public Function GetMultipleSourceStartFreq(ByVal channel As Integer) As Double
        Dim result As Double = 0
        QueryOPCDouble(":SENSe" & channel.ToString & ":OFFSet:STARt?", result, 10)
        Return result
    End Function

    Public Sub SetMultipleSourceStopFreq(ByVal channel As Integer, ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:STOP" & " " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
    End Sub

    Public Function GetMultipleSourceStopFreq(ByVal channel As Integer) As Double
        Dim result As Double = 0
        QueryOPCDouble(":SENSe" & channel.ToString & ":OFFSet:STOP?", result, 10)
        Return result
    End Function

    ''' <summary>
    ''' Multiplier and divisor are set per receiver port with separate commands. Example: receiver 2
    ''' and multiplier 3 give ':SENSe1:OFFSet:RECEiver2:MULTiplier 3'.
    ''' </summary>
    Public Sub SetMultipleSourceReceiverMultiplier(ByVal channel As Integer, ByVal recvrPortNumber As Integer, ByVal receiverMultiplier As Integer)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:RECEiver" & recvrPortNumber.ToString & ":MULTiplier " & receiverMultiplier.ToString, 60)
    End Sub

    Public Sub SetMultipleSourceReceiverDivisor(ByVal channel As Integer, ByVal recvrPortNumber As Integer, ByVal receiverDivisor As Integer)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:RECEiver" & recvrPortNumber.ToString & ":DIVIsor " & receiverDivisor.ToString, 60)
    End Sub

    ''' <summary>
    ''' Sends the numerator name followed by ON or OFF spelled out. Example: B2 with On gives
    ''' ':SENSe1:REC:CAL:STAT B2,ON'. Any state other than On sends OFF.
    ''' </summary>
    Public Sub SetReceiverCalState(ByVal channel As Integer, ByVal state As State, ByVal userDefNumerator As UserDefNumerator)
        If state = State.On Then
            WriteOPC(":SENSe" & channel.ToString & ":REC:CAL:STAT " & userDefNumerator.ToString & ",ON", 60)
        Else
            WriteOPC(":SENSe" & channel.ToString & ":REC:CAL:STAT " & userDefNumerator.ToString & ",OFF", 60)
        End If
    End Sub

    ''' <summary>
    ''' The arguments follow the question mark directly with no space. Example: B1 and drive port
    ''' '1' give ':SENSe1:REC:CAL?B1,1'. The trimmed reply goes through Convert.ToInt32, which
    ''' throws on non-numeric text.
    ''' </summary>
    Public Function TriggerReceiverCal(ByVal channel As Integer, ByVal userDefNumerator As UserDefNumerator, ByVal userDefDrivePort As String) As Integer
        Dim result As String = String.Empty
        Dim calResult As Integer
        QueryOPC(":SENSe" & channel.ToString & ":REC:CAL?" & userDefNumerator.ToString & "," & userDefDrivePort, result, 20)
        calResult = 0
        calResult = Convert.ToInt32(result.Trim())
        Return calResult
    End Function

    ''' <summary>
    ''' The reply is parsed as a 16-bit integer before the Select, so non-numeric text throws
    ''' FormatException there rather than InstrumentException. Only 0 and 1 are accepted.
    ''' </summary>
    Public Function GetReceiverCalState(ByVal channel As Integer, ByVal userDefNumerator As UserDefNumerator) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel.ToString & ":REC:CAL:STAT?" & userDefNumerator.ToString, result, 20)
        Dim stateValue As Short = 0
        stateValue = Convert.ToInt16(result.Trim())

        Select Case stateValue
            Case 0
                Return State.Off
            Case 1
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    Public Sub SetMultipleSourceSetupDone(ByVal channel As Integer)
        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:DONe", 60)
    End Sub

    ''' <summary>
    ''' Queries the port count first, adding one round trip, and rejects source numbers outside 1 to
    ''' that count; 5 on a 4-port unit throws before any write. INACTIVE is sent as the short token
    ''' INAC, and a state outside the three cases leaves the suffix empty.
    ''' </summary>
    Public Sub SetInternalSourceState(ByVal channel As Integer, ByVal state As IntSourceState, ByVal sourceNumber As Integer)
        Dim portCount As Integer = GetPortCount()
        If sourceNumber < 1 Or sourceNumber > portCount Then
            Throw New InstrumentException("Source number is invalid", _
                                          New ArgumentException("Source: " & sourceNumber.ToString, "sourceNumber"))
        End If

        Dim stateCmd As String = String.Empty
        Select Case state
            Case IntSourceState.AUTO
                stateCmd = ":STAT AUTO"
            Case IntSourceState.ACTIVE
                stateCmd = ":STAT ACTIVE"
            Case IntSourceState.INACTIVE
                stateCmd = ":STAT INAC"
        End Select

        WriteOPC(":SENSe" & channel.ToString & ":OFFSet:INT" & sourceNumber.ToString & stateCmd, 60)
    End Sub

    ''' <summary>
    ''' Applies the same 1-to-port-count check as the setter. Any reply containing INAC is rewritten
    ''' to INACTIVE so Enum.Parse can match the member name; AUTO and ACTIVE replies must already
    ''' match exactly.
    ''' </summary>
    Public Function GetInternalSourceState(ByVal channel As Integer, ByVal sourceNumber As Integer) As IntSourceState
        Dim portCount As Integer = GetPortCount()
        If sourceNumber < 1 Or sourceNumber > portCount Then
            Throw New InstrumentException("Source number is invalid", _
                                          New ArgumentException("Source: " & sourceNumber.ToString, "sourceNumber"))
        End If

        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel.ToString & ":OFFSet:INT" & sourceNumber.ToString & ":STAT?", result, 20)

        If result.Contains("INAC") Then
            result = "INACTIVE"
        End If

        Return DirectCast([Enum].Parse(GetType(IntSourceState), result), IntSourceState)
    End Function

    ''' <summary>
    ''' Uses Integer.TryParse, so a reply that is not a plain integer returns 0 instead of throwing,
    ''' unlike the Convert-based getters.
    ''' </summary>
    Public Function GetAverageFillCount(ByVal channel As Integer) As Integer
        Dim fillCount As Integer
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel.ToString & ":AVER:SWE?", result, 20)
        fillCount = 0
        Integer.TryParse(result, fillCount)
        Return fillCount
    End Function

    ''' <summary>
    ''' The channel number is used as the window number. Like most display setters here, a 100 ms
    ''' pause follows.
    ''' </summary>
    Public Sub AutoScaleTrace(ByVal channel As Integer, ByVal traceNumber As Integer)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:AUTO", 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' The layout name is sent as is and parsed back by name with the case-sensitive Enum.Parse.
    ''' </summary>
    Public Sub SetTraceDisplayLayout(ByVal channel As Integer, ByVal displayType As DisplayLayout)
        WriteOPC(":DISPlay:WINDow" & channel & ":SPLit " & displayType.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTraceDisplayLayout(ByVal channel As Integer) As DisplayLayout
        Dim result As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":SPLit?", result, 20)
        Return DirectCast([Enum].Parse(GetType(DisplayLayout), result), DisplayLayout)
    End Function

    ''' <summary>
    ''' Per-division scale of the trace's y axis. The LowerOnDual methods below send the same
    ''' commands with a 2 suffix: PDIV2, RLEV2 and RPOS2.
    ''' </summary>
    Public Overloads Sub SetTracePerDivScale(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:PDIV " & yValue.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTracePerDivScale(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:PDIV?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    ''' <summary>
    ''' Unlike the neighbouring display setters, no pause follows this write.
    ''' </summary>
    Public Sub SetTraceReferenceLevel(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RLEV " & yValue.ToString, 60)
    End Sub

    Public Function GetTraceReferenceLevel(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RLEV?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    ''' <summary>
    ''' The reference position is an integer and is read back with Convert.ToInt32.
    ''' </summary>
    Public Sub SetTraceReferencePosition(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Integer)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RPOS " & yValue.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTraceReferencePosition(ByVal channel As Integer, ByVal traceNumber As Integer) As Integer
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RPOS?", result, 20)
        Return Convert.ToInt32(result)
    End Function

    ''' <summary>
    ''' Lower-half counterpart of SetTracePerDivScale, using the PDIV2 node and the same 100 ms
    ''' pause.
    ''' </summary>
    Public Sub SetTracePerDivScaleLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:PDIV2 " & yValue.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTracePerDivScaleLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:PDIV2?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    Public Sub SetTraceReferenceLevelLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RLEV2 " & yValue.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTraceReferenceLevelLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RLEV2?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    Public Sub SetTraceReferencePositionLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Integer)
        WriteOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RPOS2 " & yValue.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetTraceReferencePositionLowerOnDual(ByVal channel As Integer, ByVal traceNumber As Integer) As Integer
        Dim result As String = String.Empty
        QueryOPC(":DISP:WIND" & channel & ":TRAC" & traceNumber & ":Y:RPOS2?", result, 20)
        Return Convert.ToInt32(result)
    End Function

    ''' <summary>
    ''' The argument is named channel but is sent as the COUNt value. Example: 2 gives ':DISP:COUNt
    ''' 2'.
    ''' </summary>
    Public Sub SetDisplayCount(ByVal channel As Integer)
        WriteOPC(":DISP:COUNt " & channel, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetDisplayCount() As Integer
        Dim result As String = String.Empty
        QueryOPC(":DISP:COUNt?", result, 20)
        Return Convert.ToInt32(result)
    End Function

    ''' <summary>
    ''' The title text is sent unquoted after TITLe, followed by a 100 ms pause.
    ''' </summary>
    Public Sub SetUserTitle(ByVal channel As Integer, ByVal userTitle As String)
        WriteOPC(":DISP:WINDow" & channel.ToString & ":TITLe " & userTitle, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Removes CR and LF, then any 'S/N:' text, then trims. Example: 'S/N: 1234' plus CR-LF becomes
    ''' '1234'.
    ''' </summary>
    Public Function GetUserTitle(ByVal channel As Integer) As String
        Dim result As String = String.Empty
        QueryOPC(":DISP:WINDow" & channel.ToString & ":TITLe?", result, 20)
        Return result.Replace(vbCr, "").Replace(vbLf, "").Replace("S/N:", "").Trim()
    End Function

    ''' <summary>
    ''' Sets the trace count per channel, followed by the EMPIRICAL_DELAY pause. GetTraceCount reads
    ''' it back through QueryOPCInteger.
    ''' </summary>
    Public Overloads Sub SetTraceCount(ByVal channel As Integer, ByVal traceCount As Integer)
        WriteOPC(":CALCulate" & channel & ":PARameter:COUNt " & traceCount.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Function GetTraceCount(ByVal channel As Integer) As Integer
        Dim result As Integer = 0
        QueryOPCInteger(":CALCulate" & channel & ":PARameter:COUNt?", result, 10)
        Return result
    End Function

    ''' <summary>
    ''' The trace number sits between PARameter and SELect. Example: trace 3 on channel 1 gives
    ''' ':CALCulate1:PARameter3:SELect'.
    ''' </summary>
    Public Overloads Sub SetActiveTrace(ByVal channel As Integer, ByVal traceNumber As Integer)
        WriteOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":SELect", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Function GetActiveTrace(ByVal channel As Integer) As Integer
        Dim result As Integer = 0
        QueryOPCInteger(":CALCulate" & channel & ":PARameter:SELect?", result, 10)
        Return result
    End Function

    ''' <summary>
    ''' The format goes through DisplayTypeToSCPI rather than ToString, so the token sent can differ
    ''' from the member name.
    ''' </summary>
    Public Overloads Sub SetTraceFormat(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measFormat As DisplayType)
        WriteOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":FORMat " & DisplayTypeToSCPI(measFormat), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Setting goes through DisplayTypeToSCPI, and reading maps the reply back through it.
    ''' </summary>
    Public Function GetTraceFormat(ByVal channel As Integer, ByVal traceNumber As Integer) As DisplayType
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":FORMat?", result, 20)
        ' Tries each DisplayType in declaration order and returns the first whose token equals the
        ' trimmed, upper-cased reply. If two members map to the same token, the earlier one wins.
        For Each dt As DisplayType In [Enum].GetValues(GetType(DisplayType))
            If DisplayTypeToSCPI(dt) = result.Trim().ToUpper() Then
                Return dt
            End If
        Next
        ' Fallback when no token matched: the untrimmed reply is parsed as a member name, which
        ' throws ArgumentException if it names none.
        Return DirectCast([Enum].Parse(GetType(DisplayType), result), DisplayType)
    End Function

    ''' <summary>
    ''' Defines the trace by a single parameter name. Example: S21 on trace 1 gives
    ''' ':CALCulate1:PARameter1:DEFine S21'. A 100 ms pause follows.
    ''' </summary>
    Public Sub SetMeasurementParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As MeasurementParameter)
        WriteOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":DEFine " & measParam.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' The second argument is also a MeasurementParameter sent by its full name. Example: MIX with
    ''' PORT2 gives 'DEFine MIX,PORT2'.
    ''' </summary>
    Public Sub SetMeasurementParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As MeasurementParameter, _
                                       ByVal portNumber As MeasurementParameter)
        WriteOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":DEFine " & measParam.ToString & "," & portNumber.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' The numerator and denominator drop their first character, so underscore-prefixed receiver
    ''' members become bare names, while the first and last arguments keep their full names.
    ''' Example: USR, _B2, _A1, PORT1 on trace 2 gives ':CALCulate1:PARameter2:DEFine
    ''' USR,B2,A1,PORT1'. A member without the underscore loses a real character, so S21 becomes 21.
    ''' </summary>
    Public Sub SetMeasurementParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As MeasurementParameter, _
                                       ByVal numerator As MeasurementParameter, ByVal denominator As MeasurementParameter, _
                                       ByVal additionalParam As MeasurementParameter)
        WriteOPC(":CALCulate" & channel & ":PARameter" & traceNumber & ":DEFine " & measParam.ToString & "," & _
                 numerator.ToString.Remove(0, 1) & "," & denominator.ToString.Remove(0, 1) & "," & additionalParam.ToString, 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Channel-level smoothing. The overloads that take traceNo address CALCulate{n}:TRACe{m}
    ''' instead.
    ''' </summary>
    Public Overloads Sub SetSmoothingAperture(ByVal channel As Integer, ByVal smoothingPercent As Single)
        WriteOPC(":CALCulate" & channel & ":SMOothing:APERture " & smoothingPercent.ToString, 60)
    End Sub

    Public Function GetSmoothingAperture(ByVal channel As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":SMOothing:APERture?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    Public Overloads Sub SetSmoothingState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":CALCulate" & channel & ":SMOothing " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetSmoothingState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":SMOothing?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' The marker number follows MARKer directly and the stripped state name follows after a space.
    ''' </summary>
    Public Overloads Sub SetMarkerState(ByVal channel As Integer, ByVal markerNumber As Integer, ByVal state As State)
        WriteOPC(":CALCulate" & channel & ":MARKer" & markerNumber.ToString & " " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Sets the X position as a Decimal; GetMarkerX reads it back with ConvertStringToDecimal.
    ''' </summary>
    Public Sub SetMarkerX(ByVal channel As Integer, ByVal markerNumber As Integer, ByVal xValue As Decimal)
        WriteOPC(":CALCulate" & channel & ":MARKer" & markerNumber.ToString & ":X " & xValue.ToString, 60)
    End Sub

    Public Function GetMarkerX(ByVal channel As Integer, ByVal markerNumber As Integer) As Decimal
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":MARKer" & markerNumber.ToString & ":X?", result, 20)
        Return ConvertStringToDecimal(result)
    End Function

    Public Overloads Function GetMarkerY(ByVal channel As Integer, ByVal markerNumber As Integer) As Decimal
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":MARKer" & markerNumber.ToString & ":Y?", result, 20)
        Return ConvertStringToDecimal(result)
    End Function

    ''' <summary>
    ''' The search is channel-wide with no marker number: MAX here for the peak, and MIN in
    ''' SetMarkerToValley.
    ''' </summary>
    Public Sub SetMarkerToPeak(ByVal channel As Integer)
        WriteOPC(":CALCulate" & channel & ":MARKer:SEARch MAX", 60)
    End Sub

    Public Sub SetMarkerToValley(ByVal channel As Integer)
        WriteOPC(":CALCulate" & channel & ":MARKer:SEARch MIN", 60)
    End Sub

    ''' <summary>
    ''' Stores the current trace in memory, which the MATH function and display settings below work
    ''' on.
    ''' </summary>
    Public Sub StoreTraceToMemory(ByVal channel As Integer)
        WriteOPC(":CALCulate" & channel & ":MATH:MEMorize", 60)
    End Sub

    ''' <summary>
    ''' MathOperation names (ADD, SUBT, MULT, DIV) are sent as is and parsed back by name.
    ''' </summary>
    Public Sub SetTraceMemoryMathOperation(ByVal channel As Integer, ByVal operation As MathOperation)
        WriteOPC(":CALCulate" & channel & ":MATH:FUNCtion " & operation.ToString, 60)
    End Sub

    Public Function GetTraceMemoryMathOperation(ByVal channel As Integer) As MathOperation
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":MATH:FUNCtion?", result, 20)
        Return DirectCast([Enum].Parse(GetType(MathOperation), result), MathOperation)
    End Function

    ''' <summary>
    ''' TraceMemDisplayOp names are sent as is and parsed back by name.
    ''' </summary>
    Public Sub SetTraceMemoryDisplayOperation(ByVal channel As Integer, ByVal operation As TraceMemDisplayOp)
        WriteOPC(":CALCulate" & channel & ":MATH:DISPlay " & operation.ToString, 60)
    End Sub

    Public Function GetTraceMemoryDisplayOperation(ByVal channel As Integer) As TraceMemDisplayOp
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":MATH:DISPlay?", result, 20)
        Return DirectCast([Enum].Parse(GetType(TraceMemDisplayOp), result), TraceMemDisplayOp)
    End Function

    ''' <summary>
    ''' Reads the channel's formatted trace as one ASCII block. The three format writes come first
    ''' because the parsing needs ASCII text with a '#' header, and every call repeats them. The
    ''' header is '#', one digit n, then n digits of byte count. For '#3120...', headerDigits is 3
    ''' and byteCount is 120, and the loop reads until 120 + 3 + 2 = 125 characters have arrived.
    ''' </summary>
    Public Function GetTraceDataLogMag(ByVal channel As Integer, ByVal numOfPoints As Integer, ByRef rawDataResponse As String) As Double()
        SetDataBlockFormat(DataBlockFormat.ASCII)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)

        Dim byteCount As Integer
        Dim traceValues As Double()
        Dim headerDigits As Integer
        Dim values As String()
        Dim response As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":DATA:FDATa?", response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop

        ' After splitting on commas, the field count must equal numOfPoints exactly, so a stale
        ' point count from the caller raises InstrumentException before any parsing.
        values = Split(response, ",")
        If values.Length <> numOfPoints Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            ' The header is glued to the first value, so it is cut off here. For '#3120-1.5' the
            ' offset is 2 + 3 = 5 and the last 4 characters, '-1.5', remain. Any conversion error
            ' is rewrapped as InstrumentException.
            Dim offset As Integer = 2 + CInt(Mid(values(0), 2, 1))
            Dim valueText As String = Right(values(0), values(0).Length - offset)
            Dim valueList As New List(Of Double)
            valueList.Add(ConvertStringToDouble(valueText))
            For index As Integer = 1 To numOfPoints - 1
                valueText = values(index)
                valueList.Add(ConvertStringToDouble(valueText))
            Next
            traceValues = valueList.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        ' The raw text is handed out only when parsing succeeded; after an exception the ByRef
        ' argument is left as it was.
        rawDataResponse = response
        Return traceValues
    End Function

    ''' <summary>
    ''' Goes through the same steps as GetTraceDataLogMag: format setup, header-driven read loop,
    ''' comma split, count check and header strip on the first value.
    ''' </summary>
    Public Function GetTraceData(ByVal channel As Integer, ByVal numOfPoints As Integer, ByRef rawDataResponse As String) As Double()
        SetDataBlockFormat(DataBlockFormat.ASCII)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)

        Dim byteCount, headerDigits As Integer
        Dim values As String()
        Dim response As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":DATA:FDATa?", response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim traceValues As Double()
        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop

        values = Split(response, ",")
        If values.Length <> numOfPoints Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            Dim offset As Integer = 2 + CInt(Mid(values(0), 2, 1))
            Dim valueText As String = Right(values(0), values(0).Length - offset)
            Dim valueList As New List(Of Double)
            valueList.Add(ConvertStringToDouble(valueText))
            For index As Integer = 1 To numOfPoints - 1
                valueText = values(index)
                valueList.Add(ConvertStringToDouble(valueText))
            Next
            traceValues = valueList.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        rawDataResponse = response
        Return traceValues
    End Function

    ''' <summary>
    ''' For dual-display formats the block interleaves two values per point, upper then lower, so
    ''' the split must give numOfPoints * 2 fields. Point i's upper value sits at index 2i and its
    ''' lower value at 2i + 1. With 3 points, fields 0, 2 and 4 go to the returned upper array and
    ''' fields 1, 3 and 5 go to lowerTraceResult. Only field 0 carries the block header.
    ''' </summary>
    Public Function GetTraceDataPairDualDisplayType(ByVal channel As Integer, ByVal numOfPoints As Integer, ByRef rawDataResponseBothPairs As String, _
                                                    ByRef lowerTraceResult As Double()) As Double()
        SetDataBlockFormat(DataBlockFormat.ASCII)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)

        Dim byteCount, headerDigits As Integer
        Dim values As String()
        Dim response As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":DATA:FDATa?", response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim upperTraceResult As Double()
        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop

        values = Split(response, ",")
        ' The check is against twice the point count, although the error text shows the single
        ' count.
        If values.Length <> numOfPoints * 2 Then
            Throw New InstrumentException("Trace point count not equal to " & numOfPoints)
        End If

        Try
            Dim offset As Integer = 2 + CInt(Mid(values(0), 2, 1))
            Dim upperList As New List(Of Double)
            Dim lowerList As New List(Of Double)
            upperList.Add(ConvertStringToDouble(Right(values(0), values(0).Length - offset)))
            lowerList.Add(ConvertStringToDouble(values(1)))
            For index As Integer = 1 To numOfPoints - 1
                upperList.Add(ConvertStringToDouble(values(2 * index)))
                lowerList.Add(ConvertStringToDouble(values(2 * index + 1)))
            Next
            upperTraceResult = upperList.ToArray()
            lowerTraceResult = lowerList.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data pairs", ex)
        End Try

        rawDataResponseBothPairs = response
        Return upperTraceResult
    End Function

    ''' <summary>
    ''' Handles calibration error terms with the same block logic. The coefficient name is appended
    ''' after '? ', and the reply interleaves real and imaginary parts per point, split like the
    ''' dual-display reader. Unlike the trace readers, the raw block is the return value and the
    ''' numbers come back through the two ByRef arrays.
    ''' </summary>
    Public Function GetCalErrorCoefficientsRealImag(ByVal channel As Integer, ByVal numOfPoints As Integer, ByVal calibrationErrorCoeff As String, _
                                                    ByRef realResult As Double(), ByRef imagResult As Double()) As String
        SetDataBlockFormat(DataBlockFormat.ASCII)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)

        Dim byteCount, headerDigits As Integer
        Dim values As String()
        Dim response As String = String.Empty
        QueryOPC(":SENS" & channel & ":CORR:COEF? " & calibrationErrorCoeff, response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop

        values = Split(response, ",")
        If values.Length <> numOfPoints * 2 Then
            Throw New InstrumentException("Calibration error coefficient point count not equal to " & numOfPoints)
        End If

        Try
            Dim offset As Integer = 2 + CInt(Mid(values(0), 2, 1))
            Dim realList As New List(Of Double)
            Dim imagList As New List(Of Double)
            realList.Add(ConvertStringToDouble(Right(values(0), values(0).Length - offset)))
            imagList.Add(ConvertStringToDouble(values(1)))
            For index As Integer = 1 To numOfPoints - 1
                realList.Add(ConvertStringToDouble(values(2 * index)))
                imagList.Add(ConvertStringToDouble(values(2 * index + 1)))
            Next
            realResult = realList.ToArray()
            imagResult = imagList.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing results for calibration error coefficient: " & calibrationErrorCoeff, ex)
        End Try

        Return response
    End Function

    ''' <summary>
    ''' Reads the stimulus frequency of each point and parses it like GetTraceData. The result has
    ''' exactly numOfPoints values, or the call throws.
    ''' </summary>
    Public Function GetSweepFrequencyValues(ByVal channel As Integer, ByVal numOfPoints As Integer) As Double()
        SetDataBlockFormat(DataBlockFormat.ASCII)
        SetDataBlockAsciiEnhancementState(State.Off)
        SetDataBlockHeaderType(DataBlockHeaderType.FDH1)

        Dim byteCount As Integer
        Dim values As String()
        Dim frequencies As Double()
        Dim headerDigits As Integer
        Dim response As String = String.Empty
        QueryOPC(":SENS" & channel & ":FREQ:DATA?", response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop

        values = Split(response, ",")
        If values.Length <> numOfPoints Then
            Throw New InstrumentException("Returned set of frequency points is not equal to expected " & numOfPoints)
        End If

        Try
            Dim offset As Integer = 2 + CInt(Mid(values(0), 2, 1))
            Dim valueText As String = Right(values(0), values(0).Length - offset)
            Dim valueList As New List(Of Double)
            valueList.Add(ConvertStringToDouble(valueText))
            For index As Integer = 1 To numOfPoints - 1
                valueText = values(index)
                valueList.Add(ConvertStringToDouble(valueText))
            Next
            frequencies = valueList.ToArray()
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace frequency values", ex)
        End Try

        Return frequencies
    End Function

    ''' <summary>
    ''' Limit-line display uses the first-character-dropping State idiom; pass/fail testing is
    ''' switched separately by SetLimitTestState.
    ''' </summary>
    Public Sub SetLimitDisplayState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":CALCulate" & channel & ":LIMit:DISPlay " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetLimitDisplayState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":LIMit:DISPlay?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    Public Sub SetLimitTestState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":CALCulate" & channel & ":LIMit " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetLimitTestState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":LIMit?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Clears the channel's limit segments; AddLimitSegmentUpper and AddLimitSegmentLower add
    ''' segments one at a time.
    ''' </summary>
    Public Sub ClearLimitsOnActiveTrace(ByVal channel As Integer)
        WriteOPC(":CALCulate" & channel & ":LIMit:SEGMent:CLEar", 60)
    End Sub

    ''' <summary>
    ''' Two writes in a fixed order: ADD sends the type and the frequency span, then DEFine sends
    ''' the start and stop y limits. Values are joined with &amp; and ', '. Example: 1000000000 and
    ''' 2000000000 with -3 and -3 give 'ADD UPPER, 1000000000, 2000000000' and then 'DEFine -3, -3'.
    ''' </summary>
    Public Sub AddLimitSegmentUpper(ByVal channel As Integer, ByVal startFreqHz As Decimal, ByVal stopFreqHz As Decimal, _
                                    ByVal yStartLimit As Double, ByVal yStopLimit As Double)
        WriteOPC(":CALCulate" & channel & ":LIMit:SEGMent:ADD UPPER, " & startFreqHz & ", " & stopFreqHz, 60)
        WriteOPC(":CALCulate" & channel & ":LIMit:SEGMent:DEFine " & yStartLimit & ", " & yStopLimit, 60)
    End Sub

    ''' <summary>
    ''' Same two-step form as the upper segment, with LOWER.
    ''' </summary>
    Public Sub AddLimitSegmentLower(ByVal channel As Integer, ByVal startFreqHz As Decimal, ByVal stopFreqHz As Decimal, _
                                    ByVal yStartLimit As Double, ByVal yStopLimit As Double)
        WriteOPC(":CALCulate" & channel & ":LIMit:SEGMent:ADD LOWER, " & startFreqHz & ", " & stopFreqHz, 60)
        WriteOPC(":CALCulate" & channel & ":LIMit:SEGMent:DEFine " & yStartLimit & ", " & yStopLimit, 60)
    End Sub

    ''' <summary>
    ''' Per-trace smoothing, addressed through CALCulate{n}:TRACe{m} rather than the channel-level
    ''' node.
    ''' </summary>
    Public Overloads Sub SetSmoothingAperture(ByVal channel As Integer, ByVal traceNo As Integer, ByVal smoothingPercent As Single)
        WriteOPC(":CALCulate" & channel & ":TRACe" & traceNo & ":SMOothing:APERture " & smoothingPercent.ToString, 60)
    End Sub

    Public Function GetSmoothingAperture(ByVal channel As Integer, ByVal traceNo As Integer) As Single
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":TRACe" & traceNo & ":SMOothing:APERture?", result, 20)
        Return Convert.ToSingle(result)
    End Function

    Public Overloads Sub SetSmoothingState(ByVal channel As Integer, ByVal traceNo As Integer, ByVal state As State)
        WriteOPC(":CALCulate" & channel & ":TRACe" & traceNo & ":SMOothing:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetSmoothingState(ByVal channel As Integer, ByVal traceNo As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":TRACe" & traceNo & ":SMOothing:STATe?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Each of the three members has its own command. NORMALLOW equals SETNORMALLOW and takes that
    ''' branch; any other value sends nothing.
    ''' </summary>
    Public Sub SetRfRangingState(ByVal state As RFRangingState)
        Select Case state
            Case RFRangingState.ENABLE
                WriteOPC(":CALC:RFRANGING:Enable", 60)
            Case RFRangingState.DISABLE
                WriteOPC(":CALC:RFRANGING:Disable", 60)
            Case RFRangingState.SETNORMALLOW
                WriteOPC(":CALC:RFRANGING:SETNORMALLOW", 60)
        End Select
    End Sub

    ''' <summary>
    ''' Sends the same single-sweep trigger as TriggerSweep but without TriggerSweep's
    ''' EMPIRICAL_DELAY pause afterwards.
    ''' </summary>
    Public Overrides Sub TriggerSweepAndWait()
        WriteOPC(":TRIGger:SING", 60)
    End Sub

    Public Overrides Sub TriggerSweep()
        WriteOPC(":TRIGger:SING", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Uses plain Write rather than WriteOPC, followed by the long delay.
    ''' </summary>
    Public Sub TriggerVCOCalibration()
        Write("SYSTem:VCOCalibration:TRIGger")
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The *TST? reply goes through CInt, and a non-numeric reply throws InvalidCastException.
    ''' </summary>
    Public Function SelfTest() As Integer
        Dim result As String = String.Empty
        QueryOPC("*TST?", result, 20)
        Return CInt(result)
    End Function

    ''' <summary>
    ''' INT or EXT is sent by name and parsed back by name.
    ''' </summary>
    Public Sub SetTriggerSource(ByVal triggerSource As TriggerSource)
        WriteOPC(":TRIGger:SOURce " & triggerSource.ToString, 60)
    End Sub

    Public Function GetTriggerSource() As TriggerSource
        Dim result As String = String.Empty
        QueryOPC(":TRIGger:SOURce?", result, 20)
        Return DirectCast([Enum].Parse(GetType(TriggerSource), result), TriggerSource)
    End Function

    ''' <summary>
    ''' The power is appended with &amp;. Example: port 1 at -10 on channel 1 gives
    ''' ':SOURce1:POWer:PORT1 -10'. The EMPIRICAL_DELAY pause follows.
    ''' </summary>
    Public Sub SetPortPower(ByVal channel As Integer, ByVal port As Integer, ByVal power As Double)
        WriteOPC(":SOURce" & channel & ":POWer:PORT" & port & " " & power, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Function GetPortPower(ByVal channel As Integer, ByVal port As Integer) As Double
        Dim result As String = String.Empty
        QueryOPC(":SOURce" & channel & ":POWer:PORT" & port & "?", result, 20)
        Return ConvertStringToDouble(result)
    End Function

    ''' <summary>
    ''' LOW or HIGH is sent by name, and the getter parses the reply back by name, case-sensitively.
    ''' </summary>
    Public Sub SetPortPowerState(ByVal channel As Integer, ByVal SourcePowerState As SourcePowerState)
        WriteOPC(":SOURce" & channel & ":POWer " & SourcePowerState.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Function GetPortPowerState(ByVal channel As Integer) As SourcePowerState
        Dim result As String = String.Empty
        QueryOPC(":SOURce" & channel & ":POWer?", result, 20)
        Return DirectCast([Enum].Parse(GetType(SourcePowerState), result), SourcePowerState)
    End Function

    ''' <summary>
    ''' High-fidelity mode is switched per source channel with the State idiom.
    ''' </summary>
    Public Sub SetHighFidelityModeState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SOURce" & channel & ":POWer:HFIDelity:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetHighFidelityModeState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SOURce" & channel & ":POWer:HFIDelity:STATe?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    Public Sub SetExternalSourceState(ByVal channel As Integer, ByVal source As Integer, ByVal state As State)
        Throw New NotImplementedException("Not Implemented: GetExternalSourceState")
    End Sub

    Public Function GetExternalSourceState(ByVal channel As Integer, ByVal source As Integer) As State
        Throw New NotImplementedException("Not Implemented: GetExternalSourceState")
    End Function

    Public Sub SetExternalSourcePower(ByVal source As Integer, ByVal powerLevel As Double)
        Throw New NotImplementedException("Not Implemented: SetExternalSourcePower")
    End Sub

    Public Function GetExternalSourcePower(ByVal source As Integer) As Double
        Throw New NotImplementedException("Not Implemented: GetExternalSourcePower")
    End Function

    ''' <summary>
    ''' System-wide setting with no channel number.
    ''' </summary>
    Public Sub SetHoldModeRfState(ByVal state As State)
        WriteOPC(":SYSTem:HOLD:RF " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Uses plain Write rather than WriteOPC, as the time-base calibration start and abort do.
    ''' </summary>
    Public Sub ClearError()
        Write(":SYSTem:ERRor:CLEar")
    End Sub

    ''' <summary>
    ''' Start and abort each follow their Write with the long delay.
    ''' </summary>
    Public Sub InitiateTimeBaseCalibration()
        Write(":SYSTem:TBCalibration:INITiate")
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Sub AbortTimeBaseCalibration()
        Write(":SYSTem:TBCalibration:ABORt")
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The path goes in single quotes, and a 100 ms pause follows.
    ''' </summary>
    Public Sub SaveALCCal(ByVal fullPathAndFileNameVNA As String)
        WriteOPC(":SYSTem:ALCCal:SAVe '" & fullPathAndFileNameVNA & "'", 60)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Uses Query rather than QueryOPC, with the frequency appended after a space. CInt throws
    ''' InvalidCastException on a non-numeric reply.
    ''' </summary>
    Public Function SetFrequencyForTimeBaseCalibration(ByRef frequencyInHz As Double) As Integer
        Dim result As String = String.Empty
        Query(":SYSTem:TBCalibration:TRIGger? " & frequencyInHz, result)
        Return CInt(result)
    End Function

    ''' <summary>
    ''' Reads the next error-queue entry with plain Query and returns it untrimmed.
    ''' </summary>
    Public Function GetSystemError() As String
        Dim result As String = String.Empty
        Query(":SYSTem:ERRor:NEXt?", result)
        Return result
    End Function

    Public Function GetHoldModeRfState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SYSTem:HOLD:RF?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' In simulation mode this returns SIMULATION_DEFAULT_VERSION without sending anything;
    ''' otherwise the HVER reply is returned untrimmed. GetFirmwareVersion does the same with
    ''' DSPVER.
    ''' </summary>
    Public Function GetSoftwareVersion() As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If
        Dim result As String = String.Empty
        QueryOPC("HVER", result, 20)
        Return result
    End Function

    Public Function GetFirmwareVersion() As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If
        Dim result As String = String.Empty
        QueryOPC("DSPVER", result, 20)
        Return result
    End Function

    Public Sub ReturnToLocalControl()
        Write("RTL")
    End Sub

    ''' <summary>
    ''' Returns the reply untrimmed; nothing here splits off the option part.
    ''' </summary>
    Public Function GetModelFreqOption() As String
        Dim result As String = String.Empty
        QueryOPC(":SYST:MOLLY:MODEL?", result, 20)
        Return result
    End Function

    ''' <summary>
    ''' Writes the frequency option that GetModelFreqOption reads back after the hyphen. The option
    ''' must be unlocked first (UnlockFreqOption).
    ''' </summary>
    Public Sub SetFreqOption(ByVal freqOption As String)
        WriteOPC(":SYST:MOLLY:MODEL " & ControlChars.Quote & freqOption & ControlChars.Quote, 60)
    End Sub

    Public Sub UnlockFreqOption()
        WriteOPC(":SYST:MOLLY:UNLock", 60)
    End Sub

    ''' <summary>
    ''' Returns the raw *OPT? reply; GetOptions returns only its second hyphen-separated field.
    ''' </summary>
    Public Function GetOption() As String
        Dim result As String = String.Empty
        Query("*OPT?", result)
        Return result
    End Function

    ''' <summary>
    ''' HC1 for On and HC0 for any other state.
    ''' </summary>
    Public Sub SetIfCalState(ByVal state As State)
        If state = State.On Then
            WriteOPC("HC1", 60)
        Else
            WriteOPC("HC0", 60)
        End If
    End Sub

    ''' <summary>
    ''' The member name itself is the command, so FDH1 is sent alone with no prefix. The bulk
    ''' readers call this with FDH1 before each read.
    ''' </summary>
    Public Sub SetDataBlockHeaderType(ByVal headerType As DataBlockHeaderType)
        WriteOPC(headerType.ToString, 60)
    End Sub

    ''' <summary>
    ''' The reply must name a member exactly (FDH0, FDH1 or FDH2).
    ''' </summary>
    Public Function GetDataBlockHeaderType(ByVal channel As Integer) As DataBlockHeaderType
        Dim result As String = String.Empty
        QueryOPC("FDHX?", result, 20)
        Return DirectCast([Enum].Parse(GetType(DataBlockHeaderType), result), DataBlockHeaderType)
    End Function

    ''' <summary>
    ''' ASCII sends FMA and BIN_32Bit sends FMC; every other value, BIN_64Bit included, sends FMB.
    ''' </summary>
    Public Sub SetDataBlockFormat(ByVal blockFormat As DataBlockFormat)
        If blockFormat = DataBlockFormat.ASCII Then
            WriteOPC("FMA", 60)
        ElseIf blockFormat = DataBlockFormat.BIN_32Bit Then
            WriteOPC("FMC", 60)
        Else
            WriteOPC("FMB", 60)
        End If
    End Sub

    ''' <summary>
    ''' Uses exact comparisons only, so an unmatched reply falls through to the throw.
    ''' </summary>
    Public Function GetDataBlockFormat() As DataBlockFormat
        Dim result As String = String.Empty
        QueryOPC("FMX?", result, 20)

        If result = "FMA" Then
            Return DataBlockFormat.ASCII
        ElseIf result = "FMC" Then
            Return DataBlockFormat.BIN_32Bit
        ElseIf result = "FMB" Then
            Return DataBlockFormat.BIN_64Bit
        End If
        Throw New InstrumentException("Query response is invalid", _
                                      New ArgumentException("Response: " & result, "DataBlockFormat"))
    End Function

    ''' <summary>
    ''' FMT1 for On and FMT0 otherwise; the bulk readers turn this off before reading.
    ''' </summary>
    Public Sub SetDataBlockAsciiEnhancementState(ByVal state As State)
        If state = State.On Then
            WriteOPC("FMT1", 60)
        Else
            WriteOPC("FMT0", 60)
        End If
    End Sub

    ''' <summary>
    ''' Expects the token form FMT0 or FMT1, not 0/1 or ON/OFF.
    ''' </summary>
    Public Function GetDataBlockAsciiEnhancementState() As State
        Dim result As String = String.Empty
        QueryOPC("FMTX?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "FMT0"
                Return State.Off
            Case "FMT1"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Factory receiver and RF calibration switches both use the first-character-dropping State
    ''' idiom on short commands.
    ''' </summary>
    Public Sub SetFactoryReceiverCalState(ByVal state As State)
        WriteOPC("FRCVCALON " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Sub SetFactoryRFCalState(ByVal state As State)
        WriteOPC("FRFCALON " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Unchecked bulk entry of a discrete list: FRC first, then one DFQ line per value in MHz with
    ''' 10 ms between writes, then DFD. Values are neither checked nor read back; the overloads
    ''' below add range, order and count checks.
    ''' </summary>
    Public Sub SetDiscreteFrequencyListMHz(ByVal freqList As List(Of Decimal))
        WriteOPC("FRC", 60)
        For Each freq As Decimal In freqList
            Write("DFQ " & freq & " MHZ")
            System.Threading.Thread.Sleep(10)
        Next
        WriteOPC("DFD", 60)
    End Sub

    ''' <summary>
    ''' Checked variant. Start and stop come from the base's argument-less GetStartFreq and
    ''' GetStopFreq and are divided by 1,000,000, so 10,000,000 becomes 10 MHz. Each value must
    ''' exceed the previous one and lie within start and stop inclusive. With a 10 to 20 MHz span,
    ''' [10, 15, 15] throws at the second 15 and [5] throws as out of range. A throw leaves FRC and
    ''' any earlier DFQ lines sent, with no DFD.
    ''' </summary>
    Public Sub SetDiscreteFrequencyListMHz(ByVal freqList As List(Of Decimal), ByVal sweepPointsCountExpected As Integer)
        Dim reportedPoints As Long
        Dim pointCount As Integer
        Dim startFreqMHz As Decimal = GetStartFreq() / 1000000D
        Dim stopFreqMHz As Decimal = GetStopFreq() / 1000000D
        WriteOPC("FRC", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        pointCount = 0

        Dim reportedSweepType As SweepType
        Dim previousFreq As Decimal = 0D
        For Each freq As Decimal In freqList
            If pointCount > 0 AndAlso previousFreq >= freq Then
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency point is not greater than previous.")
            End If
            If startFreqMHz <= freq And stopFreqMHz >= freq Then
                Write("DFQ " & freq & " MHZ")
                System.Threading.Thread.Sleep(1)
            Else
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency is not within range of DUT start or stop frequency")
            End If
            previousFreq = freq
            pointCount += 1
        Next

        WriteOPC("DFD", 60)
        ' Waits KHZ milliseconds plus 2 ms per point before checking, which adds 200 ms on top of
        ' KHZ for 100 points.
        System.Threading.Thread.Sleep(KHZ + 2 * pointCount)

        ' Both checks read channel 1 whatever the list: the sweep type must be FSEGMent, and the
        ' point count must equal sweepPointsCountExpected. The expected count is compared with the
        ' instrument's count, not with freqList.Count.
        reportedSweepType = GetSweepType(1)
        If reportedSweepType <> SweepType.FSEGMent Then
            Throw New InstrumentException("Error setting discrete frequency list mode. DUT did not enter discrete frequency list mode sweep expected 'FSEGM' mode DUT reported: " & reportedSweepType)
        End If

        reportedPoints = GetSweepPoint(1)
        If sweepPointsCountExpected <> reportedPoints Then
            Throw New InstrumentException("Error setting discrete frequency list mode. Incorrect number of sweep points reported, expected: " & sweepPointsCountExpected & " DUT returned  " & reportedPoints)
        End If
    End Sub

    ''' <summary>
    ''' Same as the two-argument overload, except that the wait is the caller's
    ''' minTimeToRecalculateTableInMs plus 2 ms per point, so 500 with 100 points gives 700 ms.
    ''' </summary>
    Public Sub SetDiscreteFrequencyListMHz(ByVal freqList As List(Of Decimal), ByVal sweepPointsCountExpected As Integer, ByVal minTimeToRecalculateTableInMs As Integer)
        Dim reportedPoints As Long
        Dim pointCount As Integer
        Dim startFreqMHz As Decimal = GetStartFreq() / 1000000D
        Dim stopFreqMHz As Decimal = GetStopFreq() / 1000000D
        WriteOPC("FRC", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        pointCount = 0

        Dim reportedSweepType As SweepType
        Dim previousFreq As Decimal = 0D
        For Each freq As Decimal In freqList
            If pointCount > 0 AndAlso previousFreq >= freq Then
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency point is not greater than previous.")
            End If
            If startFreqMHz <= freq And stopFreqMHz >= freq Then
                Write("DFQ " & freq & " MHZ")
                System.Threading.Thread.Sleep(1)
            Else
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency is not within range of DUT start or stop frequency")
            End If
            previousFreq = freq
            pointCount += 1
        Next

        WriteOPC("DFD", 60)
        System.Threading.Thread.Sleep(minTimeToRecalculateTableInMs + 2 * pointCount)

        reportedSweepType = GetSweepType(1)
        If reportedSweepType <> SweepType.FSEGMent Then
            Throw New InstrumentException("Error setting discrete frequency list mode. DUT did not enter discrete frequency list mode sweep expected 'FSEGM' mode DUT reported: " & reportedSweepType)
        End If

        reportedPoints = GetSweepPoint(1)
        If sweepPointsCountExpected <> reportedPoints Then
            Throw New InstrumentException("Error setting discrete frequency list mode. Incorrect number of sweep points reported, expected: " & sweepPointsCountExpected & " DUT returned  " & reportedPoints)
        End If
    End Sub

    ''' <summary>
    ''' Reads the internal temperature through QueryOPCDouble into a local that starts at 0.
    ''' </summary>
    Public Function GetInternalTemperature() As Double
        Dim result As Double = 0
        QueryOPCDouble(":SYSTem:INTernal:TEMperature?", result, 10)
        Return result
    End Function

    Public Sub PerformIfGainCal()
        WriteOPC(":SYSTem:IFCalibration:TRIGger", 60)
    End Sub

    ''' <summary>
    ''' presetZero selects the ZERo variant; either way the long delay follows.
    ''' </summary>
    Public Sub Preset(Optional ByVal presetZero As Boolean = False)
        If presetZero Then
            WriteOPC(":SYSTem:PRESet:ZERo", 60)
        Else
            WriteOPC(":SYSTem:PRESet", 60)
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Reads the port count through QueryOPCInteger. SetInternalSourceState and
    ''' GetInternalSourceState call it to bound sourceNumber.
    ''' </summary>
    Public Function GetPortCount() As Integer
        Dim result As Integer = 0
        QueryOPCInteger(":SYST:PORT:COUN?", result, 10)
        Return result
    End Function

    ''' <summary>
    ''' IsNumeric must pass before any write, so '00123' is sent while '12A' throws
    ''' InstrumentException. The value is put in double quotes under the KRAK module number.
    ''' </summary>
    Public Overridable Sub SetInternalSN(ByVal moduleNumber As Integer, ByVal intSN As String)
        If Not IsNumeric(intSN) Then
            Throw New InstrumentException("Internal serial number is invalid", _
                                          New ArgumentException("Internal serial number is not numeric: " & intSN, "intSN"))
        End If
        WriteOPC(":SYST:KRAK" & moduleNumber.ToString & ":SERial " & ControlChars.Quote & intSN & ControlChars.Quote, 60)
    End Sub

    ''' <summary>
    ''' Returns the reply with surrounding whitespace trimmed.
    ''' </summary>
    Public Overridable Function GetInternalSN(ByVal moduleNumber As Integer) As String
        Dim result As String = String.Empty
        QueryOPC(":SYST:KRAK" & moduleNumber.ToString & ":SERial?", result, 20)
        Return result.Trim()
    End Function

    Public Sub ClearServiceLog()
        WriteOPC("CSL", 60)
    End Sub

    ''' <summary>
    ''' Uses plain Write with the path in double quotes, whereas DeleteDirectory uses WriteOPC and
    ''' single quotes.
    ''' </summary>
    Public Sub DeleteFile(ByVal fullPathAndFileName As String)
        Write("MMEM:DEL " & ControlChars.Quote & fullPathAndFileName & ControlChars.Quote)
    End Sub

    ''' <summary>
    ''' The S1PLoadParameter name loses its leading underscore. Example: _OPEN on port 2 gives
    ''' ':SENSe1:CORRection:COLLect:PORT2:OPEN:S1P:PATH' followed by the quoted path. Sent with
    ''' plain Write; SetLoadS1PFileState builds the same prefix ending in STATe.
    ''' </summary>
    Public Sub LoadS1PFile(ByVal channel As Integer, ByVal port As Integer, ByVal parameter As S1PLoadParameter, ByVal fullPathAndFileName As String)
        Write(":SENSe" & channel.ToString & ":CORRection:COLLect:PORT" & port.ToString & ":" & parameter.ToString.Remove(0, 1) & _
              ":S1P:PATH '" & fullPathAndFileName & "'")
    End Sub

    Public Sub SetLoadS1PFileState(ByVal channel As Integer, ByVal port As Integer, ByVal parameter As S1PLoadParameter, ByVal state As State)
        Write(":SENSe" & channel.ToString & ":CORRection:COLLect:PORT" & port.ToString & ":" & parameter.ToString.Remove(0, 1) & _
              ":S1P:STATe " & state.ToString.Remove(0, 1))
    End Sub

    ''' <summary>
    ''' Switches the channel's correction on or off with the State idiom, and the getter accepts 0/1
    ''' or OFF/ON.
    ''' </summary>
    Public Sub SetCorrectionsCalibrationState(ByVal channel As Integer, ByVal state As State)
        WriteOPC(":SENSe" & channel & ":CORRection:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetCorrectionsCalibrationState(ByVal channel As Integer) As State
        Dim result As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:STATe?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Query response is invalid", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    ''' <summary>
    ''' Creates each directory level in turn, issuing one MDIRectory call per path segment. A drive
    ''' root such as 'D:' gets a backslash appended so that Path.Combine yields 'D:\a' rather than
    ''' 'D:a'. For 'D:\a\b\f.txt' with containsFileName True, skipCount 2 stops before the file name
    ''' and sends D:\a and then D:\a\b. With False, the last segment is also created as a directory.
    ''' </summary>
    Public Sub MakeDirectory(ByVal directoryName As String, ByVal containsFileName As Boolean)
        Dim currentPath As String
        Dim parts As String()
        Dim skipCount As Integer = 1
        If containsFileName Then
            skipCount = 2
        End If

        parts = Split(directoryName, "\")
        currentPath = parts(0)
        If currentPath.EndsWith(":") Then
            currentPath &= "\"
        End If
        For index As Integer = 1 To parts.Length - skipCount
            currentPath = System.IO.Path.Combine(currentPath, parts(index))
            WriteOPC(":MMEMory:MDIRectory '" & currentPath & "'", 60)
        Next
    End Sub

    Public Sub DeleteDirectory(ByVal directoryName As String)
        WriteOPC(":MMEMory:RDIRectory '" & directoryName & "'", 60)
    End Sub

    ''' <summary>
    ''' Reads a '#'-headered catalog block like the trace readers but returns the text unparsed,
    ''' header included. The loop stops one character short of the full length: for '#3120' it reads
    ''' until 124 characters have arrived rather than 125.
    ''' </summary>
    Public Function GetDirectoryCatalog(ByVal path As String) As String
        Dim byteCount, headerDigits As Integer
        Dim response As String = String.Empty
        QueryOPC(":MMEMory:CATalog? '" & path & "'", response, 20)
        headerDigits = CInt(Mid(response, 2, 1))
        byteCount = CInt(Mid(response, 3, headerDigits))

        Dim expectedLength As Integer = byteCount + headerDigits + 2
        Do While response.Length < expectedLength - 1
            Dim chunk As String = String.Empty
            Read(chunk)
            response &= chunk
        Loop
        Return response
    End Function

    ''' <summary>
    ''' Talks to the device argument, not this instance, through its SendWriteCommand and
    ''' SendReadCommand. With parseHeaderInfo the '#' header is stripped and its length becomes the
    ''' target. An unparsable header leaves both numbers at 0, so only the first read is written.
    ''' Without parseHeaderInfo the first read's length is the target, so the loop adds nothing. The
    ''' PC file is created or overwritten, and the writer is closed in Finally even when a read
    ''' throws.
    ''' </summary>
    Public Sub GetFileTransfer(ByVal device As Rendalor_MS46000x, ByVal vnaPathAndFileName As String, ByVal pcPathFileName As String, _
                               Optional ByVal parseHeaderInfo As Boolean = True)
        Dim expectedLength, receivedLength As Integer
        Dim response As String = String.Empty
        expectedLength = 0
        device.SendWriteCommand(":MMEMory:TRANsfer? '" & vnaPathAndFileName & "'")
        device.SendReadCommand(response)

        Dim writer As System.IO.BinaryWriter
        If parseHeaderInfo Then
            Dim headerDigits As Integer = 0
            Integer.TryParse(response.Substring(1, 1).ToString(), headerDigits)
            Integer.TryParse(response.Substring(2, headerDigits).ToString(), expectedLength)
            Dim headerLength As Integer = headerDigits + 2
            response = response.Substring(headerLength, response.Length - headerLength)
            ' For a header "#48000", headerDigits is 4 and the block length is 8000. The 6 header
            ' characters are cut from the reply and the target stays at 8000 characters.
        Else
            expectedLength = response.Length
        End If

        writer = New System.IO.BinaryWriter(System.IO.File.Open(pcPathFileName, System.IO.FileMode.Create))
        Try
            ' BinaryWriter.Write(Char()) writes each chunk's encoded text with no length prefix, so
            ' the file holds the chunks' text one after another, in the order read.
            writer.Write(response.ToCharArray())
            receivedLength = response.Length
            ' receivedLength counts only characters after the header, which keeps it comparable
            ' with the header's length value.
            Do While expectedLength > receivedLength
                response = String.Empty
                device.SendReadCommand(response)
                receivedLength = receivedLength + response.Length
                writer.Write(response.ToCharArray())
            Loop
        Finally
            writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the second hyphen-separated field, so 'A-B-C' gives B; a reply with no hyphen
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Overrides Function GetOptions() As String
        Dim result As String = String.Empty
        Query("*OPT?", result)
        result = Split(result, "-")(1)
        Return result
    End Function

    ''' <summary>
    ''' OTXT is sent with Query, and the same string is then passed to Read; whatever Read leaves in
    ''' it is returned.
    ''' </summary>
    Public Function GetTraceDataText() As String
        Dim result As String = String.Empty
        Query("OTXT", result)
        Read(result)
        Return result
    End Function

    ''' <summary>
    ''' Sends no command here; a derived class can override it to add one.
    ''' </summary>
    Public Overridable Sub SetHighIsolationState(ByVal state As State, Optional ByVal chNum As Integer = 1)
    End Sub

    ''' <summary>
    ''' Returns Off here unless a derived class overrides it.
    ''' </summary>
    Public Overridable Function GetHighIsolationState(Optional ByVal chNum As Integer = 1) As State
        Return State.Off
    End Function

    ''' <summary>
    ''' The phase-compensation commands sit under SOURce{ch}:M131, and the getter accepts 0/1 or
    ''' OFF/ON.
    ''' </summary>
    Public Sub SetPhaseCompensationState(ByVal ch As Integer, ByVal state As State)
        WriteOPC("SOURce" & ch & ":M131:PHASe:COMPensation:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetPhaseCompensationState(ByVal ch As Integer) As State
        Dim result As String = String.Empty
        QueryOPC("SOURce" & ch & ":M131:PHASe:COMPensation:STATe?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Invalid Response from 'GetPhaseCompensationState' ", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

    Public Sub TriggerPhaseCompensation(ByVal ch As Integer)
        WriteOPC(":SOURce" & ch & ":M131:PHASe:COMPensation:CORRection:TRIGger", 60)
    End Sub

    ''' <summary>
    ''' System-wide switch with no channel number, using the first-character-dropping State idiom.
    ''' </summary>
    Public Sub SetMinMaxPowerModeState(ByVal state As State)
        WriteOPC(":SYSTem:MINMax:POWer:MODE " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Function GetMinMaxPowerModeState() As State
        Dim result As String = String.Empty
        QueryOPC(":SYSTem:MINMax:POWer:MODE?", result, 20)

        Select Case result.Trim().ToUpper()
            Case "0", "OFF"
                Return State.Off
            Case "1", "ON"
                Return State.On
            Case Else
                Throw New InstrumentException("Invalid Response from 'GetMinMaxPowerModeState' ", _
                                              New ArgumentException("Response: " & result, "State"))
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Names are sent verbatim by SetCorrectionPortConnectorType and parsed back case-sensitively,
    ''' so renaming a member changes the command.
    ''' </summary>
    Public Enum CalibrationConnectorType
        CMN
        CFN
        CMK
        CFK
        CMV
        CFV
        CMNT
        CFNT
        CMKT
        CFKT
        WR12
        CMU1
        CFU1
    End Enum

    ''' <summary>
    ''' Sent by name to COLLect:LINE and parsed back by name.
    ''' </summary>
    Public Enum CalibrationLineType
        COAX
        NONDDIS
        WAVEGUIDE
    End Enum

    Public Enum CalibrationLoadType
        FIXED
        SLIDING
    End Enum

    ''' <summary>
    ''' Sent by name to COLLect:METHod and parsed back by name.
    ''' </summary>
    Public Enum CalibrationMethod
        AUTO
        ACLI
        LRL
        LRM
        SMAR
        SMAR1
        SMAR4
        SOLR
        SOLT
        SSLT
        SSST
    End Enum

    ''' <summary>
    ''' Used both as the COLLect:FULLn command node and to parse METHod:TYPE? replies.
    ''' </summary>
    Public Enum CalibrationType
        FULL1
        FULL2
        FULL3
        FULL4
    End Enum

    ''' <summary>
    ''' Not sent by name: SetDataBlockFormat maps these to FMA, FMB or FMC.
    ''' </summary>
    Public Enum DataBlockFormat
        ASCII
        BIN_64Bit
        BIN_32Bit
    End Enum

    ''' <summary>
    ''' Each name is a complete command written by SetDataBlockHeaderType.
    ''' </summary>
    Public Enum DataBlockHeaderType
        FDH0
        FDH1
        FDH2
    End Enum

    ''' <summary>
    ''' Single names for 2-port orientation; the 4-port setter joins two of them with a comma.
    ''' </summary>
    Public Enum EcalPortOrientationType
        A1B2
        A2B1
        C3D4
        D3C4
    End Enum

    ''' <summary>
    ''' INACTIVE is sent as INAC and mapped back from any reply containing INAC.
    ''' </summary>
    Public Enum IntSourceState
        AUTO
        ACTIVE
        INACTIVE
    End Enum

    Public Enum MathOperation
        ADD
        SUBT
        MULT
        DIV
    End Enum

    ''' <summary>
    ''' Members with a leading underscore serve the numerator/denominator overload of
    ''' SetMeasurementParameter, which strips the first character. _1 also needs the underscore
    ''' because an identifier cannot start with a digit.
    ''' </summary>
    Public Enum MeasurementParameter
        S11
        S12
        S21
        S22
        S13
        S23
        S33
        S31
        S32
        S14
        S24
        S34
        S41
        S42
        S43
        S44
        USR
        MIX
        MEA
        _A1
        _A2
        _A3
        _A4
        _B1
        _B2
        _B3
        _B4
        PORT1
        PORT2
        PORT3
        PORT4
        L1
        L2
        _1
    End Enum

    ''' <summary>
    ''' Appended after PORT{combination}: in the port calibration setters, for example PORT12:FULL2.
    ''' </summary>
    Public Enum PortCalibrationType
        FULL1
        RESP1
        TFRB
        TFRF
        TFRR
        FULL2
        FULL4
    End Enum

    ''' <summary>
    ''' NORMALLOW is an alias that shares SETNORMALLOW's value.
    ''' </summary>
    Public Enum RFRangingState
        DISABLE
        ENABLE
        SETNORMALLOW
        NORMALLOW = SETNORMALLOW
    End Enum

    ''' <summary>
    ''' Mapped by hand to STAN and MSOUR rather than sent by name.
    ''' </summary>
    Public Enum ReceiverConfiguration
        Standard
        MultiSource
    End Enum

    ''' <summary>
    ''' Mapped by hand to INT and EXT rather than sent by name.
    ''' </summary>
    Public Enum ReferenceSource
        Internal
        External
    End Enum

    ''' <summary>
    ''' The leading underscore is stripped by LoadS1PFile and SetLoadS1PFileState, so _LOAD1 is sent
    ''' as LOAD1.
    ''' </summary>
    Public Enum S1PLoadParameter
        _LOAD1
        _LOAD2
        _OPEN
        _SHORT
    End Enum

    ''' <summary>
    ''' Sent as LOW or HIGH after SOURce{n}:POWer.
    ''' </summary>
    Public Enum SourcePowerState
        LOW
        HIGH
    End Enum

    ''' <summary>
    ''' The last three members are aliases that share values with FSEGMent and LINear, so Select
    ''' Case branches and comparisons treat them as those members.
    ''' </summary>
    Public Enum SweepType
        LINear
        LOGarithmic
        FSEGMent
        ISEGMent
        POWer
        Segment = FSEGMent
        LinearFrequency = LINear
        FSEGM = FSEGMent
    End Enum

    ''' <summary>
    ''' Sent by name to CALCulate{n}:MATH:DISPlay and parsed back by name.
    ''' </summary>
    Public Enum TraceMemDisplayOp
        DATA
        MEM
        DTM
        DMM
        OFF
    End Enum

    ''' <summary>
    ''' INT or EXT, sent after TRIGger:SOURce.
    ''' </summary>
    Public Enum TriggerSource
        INT
        EXT
    End Enum
    ''' <summary>
    ''' Receiver names placed first in the REC:CAL commands, for example B2,ON.
    ''' </summary>
    Public Enum UserDefNumerator
        B1
        B2
        B3
        B4
    End Enum
End Class
