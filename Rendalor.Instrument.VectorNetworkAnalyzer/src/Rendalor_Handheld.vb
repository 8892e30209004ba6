' Drives a vector network analyzer over text commands, adding instrument-specific setters and
' getters to VectorNetworkAnalyzer_Base. Setters build a command from channel, trace and port
' numbers plus enum names or values, then send it through the base Write, WriteOPC or
' WriteUnchangedCommand. Getters Query a reply and map it to a number, enum or State, throwing
' InstrumentException when the text matches nothing expected. Block replies start with '#', a
' width digit and length digits; readers keep reading until the declared length arrives, then
' strip the header and parse comma fields. Mode changes go through SelectMode, which first
' switches the running application off.
Imports Rendalor.Instrument
Imports System.Web.Script.Serialization

<Serializable()> _
Public Class Rendalor_Handheld
    Inherits VectorNetworkAnalyzer_Base

#Region " Class Constants "
    'Version Numbers such as "T10.00.3210" are converted to numbers using this scheme:
    '
    'Example:
    '        T                 10               [.]                 00                .              3210
    'Add 100000000     Major Version Number     *10000        Minor Version Number      Patch Level Number
    'Equals 110100000              *1000000                        00                            003210

    Private Const TEST_VERSION_OFFSET As Double = 100000000
    ''' <summary>
    ''' FormatVersion divides by these place values after the test offset has been removed.
    ''' </summary>
    Private Const MAJOR_VERSION_OFFSET As Double = 1000000
    Private Const MINOR_VERSION_OFFSET As Double = 10000
    Private MUX_BOARD_RESPONSE_LENGTH As Integer = 64
    ''' <summary>
    ''' GetPackageVersion returns this in SimulationMode without sending anything.
    ''' GetCurrentApplicationNumber also returns it, converted to its Integer return type.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_VERSION As String = "0.00"
    ''' <summary>
    ''' GetCurrentApplicationName returns this in SimulationMode, converted from the enum to its
    ''' String return type.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_APPLICATION As ApplicationNumber = ApplicationNumber.VNA
#End Region

#Region " Enumerations "
    ''' <summary>
    ''' SelectMode writes these numbers after INSTrument:NSELect, and VerifyAndSelectMode compares
    ''' them with GetCurrentApplicationNumber. Every member has an explicit value, so reordering
    ''' them changes nothing that is sent. The values are not contiguous.
    ''' </summary>
    Public Enum ApplicationNumber
        BASE = 0
        SPA = 1
        VNA = 2
        HPPM = 3
        CAA = 4
        MWVNA = 26
        LTE = 29
        TDLTE = 39
        CPRI = 49
        OBSAI = 52
    End Enum

    ''' <summary>
    ''' Only SetRefSourceType_CAA uses this, and it maps INT and EXT to fixed command texts rather
    ''' than sending the number.
    ''' </summary>
    Public Enum RefSourceType
        INT = 0
        EXT = 1
    End Enum

    ''' <summary>
    ''' SetCalibrationCorrectionType sends FLEX as "FLEX" and STANDARD as "STAN".
    ''' GetCalibrationCorrectionType maps back by searching the upper-cased reply for those
    ''' substrings.
    ''' </summary>
    Public Enum VNACalibrationCorrectionType
        STANDARD = 0
        FLEX = 1
    End Enum

    ''' <summary>
    ''' GetCalibrationStepStatus(channel) casts the instrument's integer straight to this enum, so
    ''' the values 0 to 4 must stay as they are. An out-of-range reply becomes an undefined enum
    ''' value, because CType to an enum does not check membership.
    ''' </summary>
    Public Enum CalibrationStepStatus
        NONE = 0
        STARTED = 1
        ABORTED = 2
        CALCULATING = 3
        COMPLETED = 4
    End Enum

    ''' <summary>
    ''' The values are implicit, counting from 0 in declaration order. SetCalibrationType and
    ''' GetCalibrationType translate each member to and from a four-letter code by name, so the
    ''' numbers never reach the instrument. Inserting a member shifts the numbers of later members
    ''' without changing any command.
    ''' </summary>
    Public Enum MWVNACalibrationType
        'Full 2-Port
        FULL_2_PORT = 0
        'Full Single Port
        FULL_S11_PORT1
        FULL_S22_PORT2
        'Full One-Path Two-Port
        FULL_S11_S22
        'Frequency Response isolation Path
        S21_TRANSMISSION_PATH
        S12_TRANSMISSION_PATH
        S21_S12_TRANSMISSION_PATH
        'Frequency Response Reflection Path
        S11_REFLECTION_PATH
        S22_REFLECTION_PATH
        S11_S22_REFLECTION_PATH
        'Frequency Response Forward/Reverse Path
        S11_S21_FORWARD_PATH
        S22_S12_REVERSE_PATH
        S11_S21_EXT_SENSOR
        S21_EXT_SENSOR
        S11_INSTACAL
        'Frequency Response PowerSweeper
        S11_S21_INSTACAL_EXT_SENSOR
        S11_S21_INSTACAL
    End Enum

    ''' <summary>
    ''' DownloadLevelALCCalData and GetLevelALCCalData send the member name, FREQ or DAC, as text.
    ''' </summary>
    Public Enum ALCCalMode
        FREQ = 0
        DAC = 1
    End Enum

    ''' <summary>
    ''' The source power DAC methods call port.ToString(), so the text ALC1 or ALC2 is sent, not 0
    ''' or 1.
    ''' </summary>
    Public Enum ALCPort
        ALC1 = 0
        ALC2 = 1
    End Enum

    ''' <summary>
    ''' The port power range and sweep dynamic range commands receive LOW or HIGH by name.
    ''' </summary>
    Public Enum SourcePowerRange
        LOW
        HIGH
    End Enum

    ''' <summary>
    ''' SetTraceLayout appends the member name unchanged, so the mixed case of VDUal or HDUal is
    ''' exactly what reaches the instrument.
    ''' </summary>
    Public Enum DisplayLayout
        SING
        VDUal
        HDUal
        VTRI
        HTRI
        QUAD
    End Enum

    ''' <summary>
    ''' The level calibration factor and loop mode commands send FLAT or ALC by name.
    ''' SetPowerCalibrationMode instead turns the choice into ON or OFF, and GetPowerCalibrationMode
    ''' reads it back from "1" or "0".
    ''' </summary>
    Public Enum PowerCalMode
        FLAT
        ALC
    End Enum

    ''' <summary>
    ''' Two separate translations use this enum. DisplayTypeToSCPI gives the long forms sent when
    ''' setting, and GetTraceFormat recognises short replies when reading. A new member needs a case
    ''' in both.
    ''' </summary>
    Public Enum DisplayType
        LogMag
        SWR
        Phase
        Real
        Imaginary
        GroupDelay
        SmithChart
        LogMag_Over_2
        LinearPolar
        LogPolar
        RealImpedance
        ImaginaryImpedance
        ImaginarySmith
    End Enum

    ''' <summary>
    ''' SetTraceDomain sends the member name verbatim. GetTraceDomain parses the reply with
    ''' Enum.Parse, which is case-sensitive, so the reply must spell a member exactly as declared
    ''' here.
    ''' </summary>
    Public Enum DomainType
        FREQuency
        TIME
        DISTance
        FGT
    End Enum

    ''' <summary>
    ''' PerformCalibrationStep and the status query remove the leading underscore with Remove(0, 1),
    ''' so _OPEN is sent as OPEN and _LINE1 as LINE1.
    ''' </summary>
    Public Enum CalibrationSteps
        _OPEN
        _SHOR
        _SHT1
        _SHT2
        _SHT3
        _LOAD
        _THRU
        _ISOL
        _ZERO
        _REC
        _RDEV
        _LINE1
        _LINE2
        _MATC
        _INST
    End Enum

    ''' <summary>
    ''' The port connector commands send and parse these by name. GetCorrectionPortConnectorType
    ''' needs the reply to match a member's spelling and case.
    ''' </summary>
    Public Enum CalibrationConnectorType
        CMK
        CMN
        CMV
        CMS
        CMC
        CM716
        CFK
        CFN
        CFV
        CFS
        CFC
        CF716
        U1
        U2
        U3
        U4
        U5
        U6
        U7
        U8
        U9
        U10
        WG11
        WG12
        WG13
        WG14
        WG15
        WG16
        WG17
        WG18
        WG20
        WG22
    End Enum

    ''' <summary>
    ''' GetCalibrationCorrectionData appends errTerm.ToString() to the correction data query, so EDF
    ''' is sent as EDF.
    ''' </summary>
    Public Enum CalibrationErrorTerm
        EDF
        EDR
        ERF
        ERR
        ESF
        ESR
        ETF
        ETR
        ELF
        ELR
        EXF
        EXR
    End Enum

    ''' <summary>
    ''' As with CalibrationSteps, the leading underscore is dropped before the name is appended to
    ''' the information query, so _POINts is sent as POINts.
    ''' </summary>
    Public Enum CalibrationInfoParameter
        _DATE
        _TIME
        _TEMP
        _VCWRange
        _TYPE
        _MEDium
        _METHod
        _POINts
        _STARt
        _STOP
        _SPARams
        _STATe
        _FLEX
        _DUTSetup
    End Enum

    ''' <summary>
    ''' The correction method commands send this by name and parse it back with Enum.Parse.
    ''' </summary>
    Public Enum CalibrationMethod
        SOLT
        SSLT
        SSST
    End Enum

    ''' <summary>
    ''' The name is sent after SPARams. USR is the value that goes with the SPARams:USR commands
    ''' built by the numerator, denominator and port setters.
    ''' </summary>
    Public Enum MeasurementParameter
        S11
        S12
        S21
        S22
        USR
    End Enum

    ''' <summary>
    ''' SetMeasurementParameterCAA sends the name after the CALCulate MEASurement command.
    ''' </summary>
    Public Enum MeasurementParameterCAA
        RLOS
        DTFR
        VSWR
        DTFV
        CLOS
        TRES
        SMIT
        PHAS
        TRAN
    End Enum

    ''' <summary>
    ''' These names are sent as the numerator or denominator of the SPARams:USR commands.
    ''' </summary>
    Public Enum UserDefinedParameter
        A1
        A2
        B1
        B2
        ONE
    End Enum

    ''' <summary>
    ''' The name is sent to MATH:FUNCtion, and GetTraceMemoryMathOperation parses the reply back
    ''' with Enum.Parse.
    ''' </summary>
    Public Enum MathOperation
        NORM
        ADD
        SUBT
        MULT
        DIV
        AVER
        FADD
        FSUB
    End Enum

    ''' <summary>
    ''' SetRFImmunity joins this enum into the command with &amp;, which in Visual Basic gives its
    ''' numeric value. High therefore sends 0 and Normal sends 1, and swapping the members would
    ''' change the command.
    ''' </summary>
    Public Enum RFImmunity
        High
        Normal
    End Enum

    ' TCXO Constants
    Public Enum TCXOParameter
        ''' <summary>
        ''' GetTCXOValue sends CInt(parameter), so these explicit numbers are the parameter indexes
        ''' on the wire, e.g. FIELD_TCXO sends 4.
        ''' </summary>
        FACTORY_TCXO = 1
        FACTORY_TEMPERATURE = 2
        FACTORY_TUNING_SENSITIVITY = 3
        FIELD_TCXO = 4
        FIELD_TEMPERATURE = 5
        FIELD_TUNING_SENSITIVITY = 6
        FIELD_FIX_TIME = 7
        FIX_DECAY_TIME = 8
        REF_SOURCE_DISPLAY = 9
    End Enum

    ''' <summary>
    ''' This Rendalor Analyzer has the following levels of password protection, which prevent access
    ''' to various systems used during service procedures.  Level 0 allows access to most service 
    ''' related commands, level 1 is a password protected (but visible menu in the display, level 2
    ''' is a hidden menu that requires a special procedure access.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SystemLockLevel
        Normal_Locked
        Unlocked_Service
        Unlocked_Debug
    End Enum

#End Region

    ''' <summary>
    ''' Both constructors pass their arguments straight to the base class; nothing is sent to the
    ''' instrument until a method here is called.
    ''' </summary>
    Sub New(ByVal interfaceType As Instrument.InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#Region " Accessory Functions "
    ''' <summary>
    ''' The result is a fixed '#' header followed by numOfPoints values from GenerateRandomNumber,
    ''' with -160 and 20 passed as bounds. Each value is followed by a comma, so the string ends
    ''' with one. A new Random is created on each call.
    ''' </summary>
    Private Function GenerateRandomTraceData(ByVal numOfPoints As Integer) As String
        Dim traceData As String = "#46000"
        Dim randomGenerator As New Random()
        Dim temp As Double
        For i As Integer = 1 To numOfPoints
            temp = GenerateRandomNumber(-160, 20, randomGenerator)
            traceData = traceData & temp.ToString() & ","
        Next
        Return traceData
    End Function

    ''' <summary>
    ''' Replaces common text-based escape sequences with their special character representations.
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks>If string contains a \n at the end, it is replaced with the escape char \&hA; (&#A;);if string contains 
    ''' a \r at the end, it is replaced with the escape character \&hD; (&#D;); if string contains neither a \n or a \r at the end,
    ''' then \&hA; is concatenated to the string and returned.</remarks>
    Private Function ReplaceCommonEscapeSequences(ByVal s As String) As String
        ' Only the last two characters choose the branch. "*RST\n", with a literal backslash and
        ' n, becomes "*RST" plus a line feed. "*RST" gets a line feed appended. In a string ending
        ' in \r, any earlier \n stays as literal text.
        If Right(s, 2) = "\r" Then
            Return s.Replace("\r", ControlChars.Cr)
        ElseIf Right(s, 2) = "\n" Then
            Return s.Replace("\n", ControlChars.Lf).Replace("\r", ControlChars.Cr)
        Else
            Return s & ControlChars.Lf
        End If
    End Function

    ''' <summary>
    ''' Removes common text-based escape sequences.
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StripCommonEscapeSequences(ByVal s As String) As String
        ' These are the two-character texts backslash-n and backslash-r, not control characters,
        ' so a string that already holds real carriage returns or line feeds comes back unchanged.
        Return s.Replace("\n", String.Empty).Replace("\r", String.Empty)
    End Function

#End Region

#Region " Instrument Control Functions "

    ''' <summary>
    ''' Preset Instrument
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Preset()
        ' After the preset, the identity is queried again through the base class; the returned
        ' string is discarded.
        Write(":SYSTem:PRESet")
        Dim identityString As String = String.Empty
        Me.IdentityQuery(identityString)
    End Sub

    ''' <summary>
    ''' Clears Fail Counters
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ClearFailCounters()
        Write(":DIAGnostic:CLRCounters")
        ' A fixed 100 ms pause follows the plain Write before control returns to the caller.
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' ON = Internal.  OFF = External
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Overridable Function IsGPSLocked() As Boolean
        Dim response As String = ""
        ' The result is True only when the trimmed reply is exactly "GPS", case-sensitive.
        ' IsLockedToExtRef reads the same query looking for "EXT", so one reply satisfies at most
        ' one of the two.
        Query(":FREQuency:REFerence:SOURce?", response)
        Dim response_upper As String = response.Trim()
        If response_upper = "GPS" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ON = Internal.  OFF = VCO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Public Overridable Function IsGPSLocked_CAA() As Boolean
        Dim response As String = ""
        ' Same pattern as IsGPSLocked on a different query; only the exact trimmed text "GFIX"
        ' gives True.
        Query(":SYSTem:SERVice:GPS:STATus?", response)
        Dim response_upper As String = response.Trim()
        If response_upper = "GFIX" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Function GetGPSLocation(ByRef Latitude As Double, ByRef longitude As Double) As Boolean
        Dim result As String = String.Empty
        Query(":FETCh:GPS?", result)
        Dim GPSResponse() As String
        ' Field 0 holds the status. Otherwise fields 2 and 3 are parsed as latitude and longitude,
        ' so a reply with fewer than four comma fields raises an index error. On "NO FIX" the
        ' ByRef arguments are left untouched, so callers must check the return value before using
        ' them.
        GPSResponse = Split(result, ",")
        'The query will return "NO FIX" if we don't have a lock, so send information back saying that we don't
        'have a lock.
        If GPSResponse(0) = "NO FIX" Then
            Return False
        Else
            'If we do have a lock, go through and parse the information.
            Latitude = CType(GPSResponse(2), Double)
            longitude = CType(GPSResponse(3), Double)
            Return True
        End If
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="gpsState"></param>
    ''' <remarks>.</remarks>
    Public Overridable Sub ToggleGPS(ByVal gpsState As State)
        ' The State member's name loses its first character before it is sent.
        ' LONG_EMPIRICAL_DELAY is then waited out after the plain Write.
        Write(":SENSe:GPS " & gpsState.ToString().Substring(1))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetPackageVersion() As String

        ' In SimulationMode the constant is returned with no query. Otherwise the raw reply is
        ' returned untrimmed.
        If Me.SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        Else

            Dim result As String = String.Empty

            Me.Query("SYSTem:FIRMware:VERSion?", result)

            Return result

        End If

    End Function

    Public Overridable Sub SetTraceFormat(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal displayType As DisplayType)
        Dim writeString As String
        ' Example: channel 1, trace 2 and DisplayType.SmithChart produce ":CALC1:PAR2:FORM SMITh".
        writeString = ":CALC" & channel.ToString() & ":PAR" & traceNumber.ToString() & ":FORM " & DisplayTypeToSCPI(displayType)
        WriteOPC(writeString, 60)
    End Sub

    Public Sub SetTraceCount(ByVal channel As Integer, ByVal traceCount As Integer)
        WriteOPC(":SENSe" & channel & ":TRACe:TOTal " & traceCount.ToString(), 60)
    End Sub

    Public Function GetTraceCount(ByVal channel As Integer) As Integer
        Dim returnStr As String = String.Empty
        Query(":SENSe" & channel & ":TRACe:TOTal?", returnStr)
        ' The reply string is converted implicitly to the Integer return type, so a non-numeric
        ' reply throws InvalidCastException.
        Return returnStr
    End Function

    Public Overridable Sub RecallSetup(ByVal fileNameWithOutExtension As String, ByVal device As String)
        ' Example: "cfg1" on device "dev" sends :MMEMory:LOAD:STATe 0,"/cfg1","dev". The leading
        ' slash is added here, so callers pass a bare name. SaveSetup builds the same form with
        ' STORe.
        WriteOPC(":MMEMory:LOAD:STATe 0,""/" & fileNameWithOutExtension & """,""" & device & """", 60)
    End Sub

    Public Overridable Sub SaveSetup(ByVal fileNameWithOutExtension As String, ByVal device As String)
        WriteOPC(":MMEMory:STORe:STATe 0,""/" & fileNameWithOutExtension & """,""" & device & """", 60)
    End Sub

    Public Overridable Sub SetSourcePowerDACValue(ByVal port As ALCPort, ByVal dacValue As Long)

        ' Both bounds are inclusive: 0 and 65535 are accepted, while -1 or 65536 throw before
        ' anything is sent. The port goes out as its enum name.
        If dacValue < 0 Or dacValue > 65535 Then
            Throw New InstrumentException("Invalid source power DAC value", New ArgumentException("DAC value must be between 0 and 65535", "dacValue"))
        End If

        WriteOPC(":DIAGnostic:SOURce:POWer:DAC " & port.ToString() & "," & dacValue.ToString(), 60)

    End Sub

    Public Overridable Sub SetLowFreqSourcePowerDAC(ByVal port As ALCPort, ByVal dacValue As Long)
        ' The accepted range here is 0 to 1023 inclusive, narrower than the main source power DAC.
        If dacValue < 0 Or dacValue > 1023 Then
            Throw New InstrumentException("Invalid source power DAC value", New ArgumentException("DAC value must be between 0 and 1023", "dacValue"))
        End If

        Try
            WriteOPC(":DIAGnostic:SOURce:POWer:DAC:LOWFrequency " & port.ToString() & "," & dacValue.ToString(), 60)
        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting Low frequency Power DAC.", ex)
        End Try
    End Sub

    Public Overridable Function GetLowFreqSourcePowerDAC(ByVal port As ALCPort) As Long
        Dim result As String = String.Empty

        Try
            Query(":DIAGnostic:SOURce:POWer:DAC:LOWFrequency? " & port.ToString(), result)
        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error getting Low frequency Power DAC.", ex)
        End Try

        ' CType parses the reply as a Long outside the Try, so non-numeric text throws
        ' InvalidCastException rather than InstrumentException.
        Return CType(result, Long)
    End Function

    Public Overridable Sub SetReferenceFrequencyDac_CAA(ByVal dacValue As Long)

        ' Same 0 to 1023 inclusive check as the low-frequency DAC, but the command carries no
        ' port.
        If dacValue < 0 Or dacValue > 1023 Then
            Throw New InstrumentException("Invalid reference Frequency DAC value", New ArgumentException("DAC value must be between 0 and 1023", "dacValue"))
        End If

        Try

            WriteOPC(":DIAGnostic:REFerence:DAC " & dacValue.ToString(), 60)

        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting CAA frequency DAC.", ex)
        End Try

    End Sub

    Public Overridable Function GetReferenceFrequencyDac_CAA(ByVal port As ALCPort) As Long

        Dim result As String = String.Empty

        Try

            ' The reply is converted with CType after the Try, so a non-numeric reply surfaces as
            ' InvalidCastException, not InstrumentException.
            Query(":DIAGnostic:REFerence:DAC?", result)

        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error getting Low frequency Power DAC.", ex)
        End Try

        Return CType(result, Long)

    End Function

    Public Overridable Sub SaveEEPromRefFreqDac_CAA()

        Try
            ' As with the other _CAA DAC methods, any failure other than a thread abort is wrapped
            ' in InstrumentException.
            WriteOPC(":DIAGnostic:REFerence:DAC:SAVE", 60)
        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error saving CAA frequency DAC to EEPROM.", ex)
        End Try

    End Sub

    Public Overridable Sub DownloadRefLevelCalData(ByVal port As Integer, ByVal calType As PowerCalMode, ByVal calData As String)
        ' calData is appended exactly as given, so it must already be in the comma-separated form
        ' the instrument expects. A fixed 5000 ms sleep follows before returning.
        ' GetRefLevelCalData reads the same table back.
        WriteUnchangedCommand(":DIAGnostic:CALibration:LEVel:FACTors " & port & "," & calType.ToString() & "," & calData)
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Sub SetRefSourceType_CAA(ByVal sourceType As RefSourceType)
        Dim tmpString As String = ""
        ' Any value other than INT or EXT leaves tmpString empty, so nothing is written, no delay
        ' occurs and no exception is raised.
        Select Case sourceType
            Case RefSourceType.INT
                tmpString = ":DIAGnostic:REFerence:SOURce INT"
            Case RefSourceType.EXT
                tmpString = ":DIAGnostic:REFerence:SOURce EXT"
        End Select
        If tmpString <> "" Then
            WriteOPC(tmpString, 60)
            System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        End If
    End Sub

    Public Overridable Sub SetCalibrationCorrectionType(ByVal channel As Integer, ByVal calType As VNACalibrationCorrectionType)
        Dim writeString As String = ""

        Select Case calType
            Case VNACalibrationCorrectionType.FLEX
                writeString = ":SENS" & channel.ToString() & ":CORR:TYPE FLEX"
            Case VNACalibrationCorrectionType.STANDARD
                writeString = ":SENS" & channel.ToString() & ":CORR:TYPE STAN"
            Case Else
                ' This branch is reached only for an integer cast to the enum that matches no
                ' member. CStr of an enum gives its number, which Int32.Parse turns back into an
                ' integer for the message.
                Throw New InstrumentException("Calibration type is invalid", New ArgumentException("VNA Calibration Type: " & Int32.Parse(CStr(calType)), "calType"))
        End Select

        WriteOPC(writeString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetCalibrationCorrectionType(ByVal channel As Integer) As VNACalibrationCorrectionType
        Dim returnValue As String
        Dim queryString = ":SENS" & channel.ToString() & ":CORR:TYPE?"
        returnValue = String.Empty
        Query(queryString, returnValue)
        returnValue = returnValue.ToUpper()

        ' FLEX is tested first, so a reply containing both texts is reported as FLEX. Matching is
        ' by substring, so "STANDARD" and "STAN" both count as STANDARD.
        If InStr(returnValue, "FLEX") > 0 Then
            Return VNACalibrationCorrectionType.FLEX
        ElseIf InStr(returnValue, "STAN") > 0 Then
            Return VNACalibrationCorrectionType.STANDARD
        Else
            'no match, therefore unknown calibration type
            Throw New InstrumentException("Unrecognized 'Calibration Type' received (" & returnValue & ")", returnValue)
        End If
    End Function

    Public Overridable Function GetActiveVNACalType(ByVal channel As Integer) As String
        Dim result As String = String.Empty
        Query(":SENSe" & channel.ToString() & ":CORRection:COLLect:ACTive:TYPE?", result)
        Return result
    End Function

    Public Overridable Function VNASelfTest(ByRef selfTestData As String) As Boolean
        Dim testPassed As Boolean = True
        Dim returnString As String = String.Empty
        Dim dataReturned = False
        ' The raw reply goes back through selfTestData before parsing, so callers still have it
        ' when the parsing below throws.
        Query(":INITiate:VNA:SELFtest?", returnString)
        selfTestData = returnString

        Dim ser As New JavaScriptSerializer
        Dim colselftest() As Object

        ' The reply must be a JSON array of objects, each deserialised by JavaScriptSerializer
        ' into a Dictionary. Anything else makes DirectCast throw InvalidCastException, which is
        ' not wrapped.
        colselftest = DirectCast(ser.DeserializeObject(returnString), Object())
        Dim k As Integer

        Dim dic As Dictionary(Of String, Object)
        Dim propName As String = String.Empty
        Dim propValue As String = String.Empty
        ' Entries without a "name" key are skipped. Every entry whose name contains "OVERALL
        ' STATUS" counts as returned data, and any such entry whose value contains "FAIL" fails
        ' the test, both case-insensitive. Example: [{"name":"Overall Status","value":"Pass"}]
        ' gives True, and "value":"Fail" gives False. An overall entry with no "value" key throws
        ' KeyNotFoundException.
        For k = 0 To colselftest.Length - 1
            ' Parse out each individual object into a dictionary
            dic = DirectCast(colselftest(k), Dictionary(Of String, Object))
            ' Get the name of the property; check the value of the overall status entry
            If dic.ContainsKey("name") Then
                propName = dic("name").ToString()
                If (InStr(propName.ToUpper(), "OVERALL STATUS") > 0) Then
                    dataReturned = True
                    propValue = dic("value").ToString()
                    If (InStr(propValue.ToUpper(), "FAIL") > 0) Then
                        testPassed = False
                    End If
                End If
            End If

        Next k

        ' No overall status entry means the reply held no verdict, so the method throws rather
        ' than reporting a pass.
        If Not dataReturned Then
            Throw New InstrumentException("Self-Test data was not returned from unit! (" & returnString & ")")
        End If

        Return testPassed
    End Function


    Public Overridable Function GetRefLevelCalData(ByVal port As Integer, ByVal calType As PowerCalMode) As String
        Dim result As String = String.Empty
        ' The port goes out as a number and calType by name, e.g. port 1 with FLAT sends
        ' ":DIAGnostic:CALibration:LEVel:FACTors? 1,FLAT".
        Query(":DIAGnostic:CALibration:LEVel:FACTors? " & port & "," & calType.ToString(), result)
        Return result
    End Function

    Public Overridable Sub DownloadLevelFlatnessCalData(ByVal port As Integer, ByVal calData As String)
        ' Same raw append and 5000 ms wait as DownloadRefLevelCalData, without a mode argument.
        WriteUnchangedCommand(":DIAGnostic:CALibration:LEVel:FLATness " & port & "," & calData)
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Function GetLevelFlatnessCalData(ByVal port As Integer) As String
        Dim result As String = String.Empty
        Query(":DIAGnostic:CALibration:LEVel:FLATness? " & port, result)
        Return result
    End Function

    Public Overridable Sub DownloadLevelALCCalData(ByVal port As Integer, ByVal calMode As ALCCalMode, ByVal calData As String)
        ' Example: port 0, DAC and "a,b" send ":DIAGnostic:CALibration:LEVel:ALC 0,DAC,a,b". The
        ' data is appended unchanged, and the same 5000 ms wait follows.
        WriteUnchangedCommand(":DIAGnostic:CALibration:LEVel:ALC " & port & "," & calMode.ToString() & "," & calData)

        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Function GetLevelALCCalData(ByVal port As Integer, ByVal calMode As ALCCalMode) As String
        Dim result As String = String.Empty
        Query(":DIAGnostic:CALibration:LEVel:ALC? " & port & "," & calMode.ToString(), result)
        Return result
    End Function

    Public Overridable Sub SetPowerCalibrationState(ByVal port As Integer, ByVal calState As State)

        ' The method sends 1 or 0, reads the state back through GetPowerCalibrationState, and
        ' throws if it differs. The read-back itself throws on any reply other than exactly "1" or
        ' "0".
        If (calState = State.ON) Then
            Write(":DIAGnostic:CALibration:LEVel:STATe " & port & ",1")
        Else
            Write(":DIAGnostic:CALibration:LEVel:STATe " & port & ",0")
        End If

        ' Check the state matches the state requested.
        If (calState <> GetPowerCalibrationState(port)) Then
            Throw New InstrumentException("Failed to set power calibration state to " + calState.ToString())
        End If
    End Sub

    Public Overridable Function GetPowerCalibrationState(ByVal port As Integer) As State
        Dim response As String = String.Empty

        Query(":DIAGnostic:CALibration:LEVel:STATe? " & port, response)

        ' The comparison is exact and untrimmed, so a reply such as "1 " with trailing whitespace
        ' is rejected as unexpected.
        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (Power calibration state: " + response.ToString() + ").")
        End If
    End Function


    Public Overridable Sub SetVCOCalibrationState(ByVal calState As State)
        ' Same write-then-verify pattern as SetPowerCalibrationState, with no port argument.
        If (calState = State.ON) Then
            Write(":DIAGnostic:CALibration:VCO:STATe 1")
        Else
            Write(":DIAGnostic:CALibration:VCO:STATe 0")
        End If

        If (calState <> GetVCOCalibrationState()) Then
            Throw New InstrumentException("Failed to set VCO calibration state to " + calState.ToString())
        End If
    End Sub

    Public Overridable Sub SetIFGainCalState(ByVal port As Integer, ByVal calState As State)
        ' Same write-then-verify pattern, checked through GetIFGainCalState for the same port.
        If (calState = State.ON) Then
            Write(":DIAGnostic:CALibration:IFGain:STATe " & port & ",1")
        Else
            Write(":DIAGnostic:CALibration:IFGain:STATe " & port & ",0")
        End If

        If (calState <> GetIFGainCalState(port)) Then
            Throw New InstrumentException("Failed to set IF Gain calibration state to " + calState.ToString())
        End If
    End Sub

    Public Overridable Function GetXADCValues(ByVal registerOffsetValue As Integer) As Double
        Dim response As String = String.Empty

        Dim SCPICommand = ":DIAGnostic:DEBug:REGister? XADC," & registerOffsetValue

        Query(SCPICommand, response)

        ' Val reads the leading numeric part of the reply and gives 0 for text that does not start
        ' with a number, so a malformed reply yields 0 rather than an error. The result is divided
        ' by 1000, e.g. "1250" gives 1.25.
        Return (Val(response) / 1000)

    End Function

    Public Overridable Function GetADCMonitorValue(ByVal registerOffsetValue As Integer) As Double
        Dim response As String = String.Empty

        Dim SCPICommand = ":DEBug:SYSTem:ADCVoltage? " & registerOffsetValue

        Query(SCPICommand, response)

        ' Same Val-and-divide-by-1000 conversion as GetXADCValues, on a different command.
        Return (Val(response) / 1000)

    End Function

    Public Overridable Sub GetCalibrationCorrectionData(ByVal errTerm As CalibrationErrorTerm, ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), ByRef real As List(Of Double), ByRef imaginary As List(Of Double), ByRef phase As List(Of Double))
        Dim strResult As String = ""
        ' The query always targets SENSe1, whatever channel is otherwise in use.
        Dim writeString As String = "SENSe1:CORRection:DATA? " & errTerm.ToString()
        Query(writeString, strResult)
        Dim tempArr() As String = Split(strResult, ",")

        If String.IsNullOrEmpty(strResult) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid correction data received", writeString)
        End If

        ' The first comma field must begin with the '#' block header, which
        ' ParseDataAsComplexNumbers strips before reading values.
        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", writeString)
        End If

        Try
            ' Parser failures are wrapped in InstrumentException carrying the command text. These
            ' include fewer than 2*numDatapoints values or non-numeric text.
            ParseDataAsComplexNumbers(tempArr, numDatapoints, traceData, real, imaginary, phase)

        Catch ex As Exception
            Throw New InstrumentException("Error processing data", writeString, ex)
        End Try
    End Sub

    Public Overridable Sub GetFrequencyList(ByVal channel As Integer, ByRef freqList As List(Of Double))
        Dim strResult As String = ""
        Dim writeString As String = ":SENSe" & channel.ToString() & ":DFRequency:DATA?"
        Query(writeString, strResult)
        Dim tempArr() As String = Split(strResult, ",")

        If String.IsNullOrEmpty(strResult) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid frequency list data received", writeString)
        End If

        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", writeString)
        End If

        Try
            ' The digit after '#' gives the width of the length field, so the values start at that
            ' digit plus 2. For a first field "#3024123.4", the width is 3 and the value "123.4"
            ' begins at index 5. Only the header is stripped; the declared length is not checked
            ' here.
            Dim startOfValues As Integer = Integer.Parse(tempArr(0).Substring(1, 1)) + 2
            tempArr(0) = tempArr(0).Substring(startOfValues)

            freqList = New List(Of Double)

            For Each value As String In tempArr
                ' Empty fields, such as the one after a trailing comma, are skipped rather than
                ' parsed.
                If String.IsNullOrEmpty(value) Then Continue For
                freqList.Add(Double.Parse(value))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error processing frequency list", writeString, ex)
        End Try
    End Sub

    Public Overridable Sub GetFrequencyListCAA(ByVal channel As Integer, ByRef freqList As List(Of Double))
        Dim strResult As String = ""
        ' This command carries no channel number; the rest of the parsing matches
        ' GetFrequencyList.
        Dim writeString As String = ":DIAGnostic:SWEep:FREQuency:DATA?"
        Query(writeString, strResult)
        Dim tempArr() As String = Split(strResult, ",")

        If String.IsNullOrEmpty(strResult) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid frequency list data received", writeString)
        End If

        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", writeString)
        End If

        Try
            Dim startOfValues As Integer = Integer.Parse(tempArr(0).Substring(1, 1)) + 2
            tempArr(0) = tempArr(0).Substring(startOfValues)

            freqList = New List(Of Double)

            For Each value As String In tempArr
                If String.IsNullOrEmpty(value) Then Continue For
                freqList.Add(Double.Parse(value))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error processing frequency list", writeString, ex)
        End Try
    End Sub

    Public Overridable Function GetVCOCalibrationState() As State
        Dim response As String = String.Empty

        Query(":DIAGnostic:CALibration:VCO:STATe?", response)

        ' Only the exact replies "1" and "0" are accepted, as with the other state getters.
        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (VCO calibration state: " + response.ToString() + ").")
        End If

    End Function

    Public Overridable Sub SetPowerRegisterValues(ByVal registerOffsetValue As Integer, ByVal registerNewValue As Integer)
        ' Example: offset 4 and value 10 give ":DIAGnostic:DEBug:REGister PWR,4,10", with both
        ' numbers in decimal.
        Dim SCPICommand = ":DIAGnostic:DEBug:REGister PWR," & registerOffsetValue & "," & registerNewValue

        WriteOPC(SCPICommand, 60)

    End Sub

    Public Overridable Function GetPowerRegisterValues(ByVal registerOffsetValue As Integer) As Double
        Dim response As String = String.Empty

        Dim SCPICommand = ":DIAGnostic:DEBug:REGister? PWR," & registerOffsetValue

        Query(SCPICommand, response)

        ' Val is used without the division by 1000 that GetXADCValues applies, and it returns 0
        ' for a non-numeric reply.
        Return Val(response)

    End Function

    Public Overridable Function GetIFGainCalState(ByVal port As Integer) As State
        Dim response As String = String.Empty

        Query(":DIAGnostic:CALibration:IFGain:STATe? " & port, response)

        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (IF Gain calibration state: " + response.ToString() + ").")
        End If

    End Function

    Public Overridable Sub SetCalibrationLoopMode(ByVal port As Integer, ByVal calType As PowerCalMode, ByVal calState As State)
        Dim writeString As String = ":DIAGnostic:CALibration:LEVel:MODE "
        ' ON or OFF is sent as the third field, after the port and the calType name.
        If (calState = State.ON) Then
            WriteOPC(writeString & port & "," & calType.ToString() & ",ON", 60)
        Else
            WriteOPC(writeString & port & "," & calType.ToString() & ",OFF", 60)
        End If
    End Sub

    ''' <summary>
    ''' Sets Power Calibration Mode
    ''' </summary>
    ''' <param name="port">CH1 = 0 CH2 = 1 CH3 = 2 CH4 = 3</param>
    ''' <param name="calType">ALC = 0 FLAT = 1</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetPowerCalibrationMode(ByVal port As Integer, ByVal calType As PowerCalMode)
        Dim writeString As String = ":DIAGnostic:CALibration:LEVel:LOOP:STATe "
        ' The names map opposite to the switch: ALC sends OFF to LOOP:STATe and FLAT sends ON.
        ' Reading back uses the separate LEVel:MODE? query in GetPowerCalibrationMode.
        If calType = PowerCalMode.ALC Then
            WriteOPC(writeString & port & ",OFF", 60)
        Else
            WriteOPC(writeString & port & ",ON", 60)
        End If
    End Sub

    ''' <summary>
    ''' Gets Power Calibration Mode
    ''' </summary>
    ''' <param name="port">CH1 = 0 CH2 = 1 CH3 = 2 CH4 = 3</param>
    ''' <returns>ALC = 0 FLAT = 1 </returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPowerCalibrationMode(ByVal port As Integer) As PowerCalMode
        Dim response As String = String.Empty
        Query(":DIAGnostic:CALibration:LEVel:MODE? " & port, response)

        ' "0" maps to ALC and "1" to FLAT. Anything else, including a digit with whitespace around
        ' it, throws a plain Exception rather than InstrumentException.
        If response = "0" Then
            Return PowerCalMode.ALC
        ElseIf response = "1" Then
            Return PowerCalMode.FLAT
        Else
            Throw New Exception("Invalid response 'GetPowerCalibrationMode' : " & response)
        End If

    End Function

    Public Overridable Function PerformVCOCalibration() As Integer
        Dim response As String = String.Empty
        Query(":DIAGnostic:CALibration:VCO?", response)
        ' The trimmed reply is converted with CInt, so the result is whatever integer the
        ' calibration query reports; non-numeric text throws.
        Return CInt(response.Trim())
    End Function
    Public Overridable Function GetVCOCalibrationData() As String
        Dim result As String = String.Empty

        Query(":DIAGnostic:CALibration:VCO:DATA?", result)

        Return result
    End Function
    Public Overridable Function PerformIFGainCal(ByVal port As Integer) As Integer
        Dim response As String = String.Empty
        Query(":DIAGnostic:CALibration:IFGain? " & port, response)
        ' Same as PerformVCOCalibration, with the port appended to the query.
        Return CInt(response.Trim())
    End Function

    ''' <summary>
    ''' Returns the IF gain calibration data array for the specified port.  The port is zero based; Port 1 is Zero, Port 2 is 1.
    ''' </summary>
    ''' <param name="port"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetIFGainCalData(ByVal port As Integer) As String
        Dim result As String = String.Empty
        Dim queryString As String = ":DIAGnostic:CALibration:IFGain:DATA? " & port

        Query(queryString, result)

        Dim bracketIndex As Integer

        Dim tempArr() As String = Split(result, ",")

        If String.IsNullOrEmpty(result) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", queryString)
        End If

        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", queryString)
        End If
        ' A header "#43000" has width 4 and length 3000, so the complete response should be 3000 +
        ' 4 + 2 = 3006 characters.
        bracketIndex = CInt(Mid(result, 2, 1)) 'get length of length field
        Dim Length As Integer
        Length = CInt(Mid(result, 3, bracketIndex)) 'get length value

        Dim expectedlength As Integer
        expectedlength = Length + bracketIndex + 2

        ' When the first Read delivered only part of the block, further Reads are appended until
        ' the string reaches at least the expected length.
        If result.Length < (expectedlength) Then
            Do
                Dim _newRead As String = String.Empty
                Me.Read(_newRead)
                result = result & _newRead
            Loop Until result.Length >= expectedlength

        End If

        ' Unlike the trace readers, this method does not strip the header, so callers receive '#',
        ' the length digits and the data.
        Return result

    End Function

    Public Overridable Function GetSourcePowerDAC(ByVal port As ALCPort) As Long
        Dim result As String = String.Empty
        Query(":DIAGnostic:SOURce:POWer:DAC? " & port.ToString(), result)

        ' CType parses the reply as a Long, and non-numeric text throws InvalidCastException. The
        ' port is sent as ALC1 or ALC2.
        Return CType(result, Long)
    End Function

    Public Overridable Sub GetFormattedTraceData(ByVal channel As Integer, ByVal traceNumber As Integer, ByRef traceData As List(Of Double))
        Dim strResult As String = String.Empty
        Dim writeString As String = ":CALC" & channel & ":TRACe" & traceNumber & ":DATA? FDAT"
        Query(writeString, strResult)
        Dim index As Integer
        Dim bracketIndex As Integer


        Dim tempArr() As String = Split(strResult, ",")

        If String.IsNullOrEmpty(strResult) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", writeString)
        End If

        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", writeString)
        End If
        bracketIndex = CInt(Mid(strResult, 2, 1)) 'get length of length field
        Dim Length As Integer
        Length = CInt(Mid(strResult, 3, bracketIndex)) 'get length value

        Dim expectedlength As Integer
        expectedlength = Length + bracketIndex + 2

        If strResult.Length < (expectedlength) Then
            Do
                Dim _newRead As String = String.Empty
                Me.Read(_newRead)
                strResult = strResult & _newRead
            Loop Until strResult.Length >= expectedlength

        End If

        ' The completed string is split again so that values from the extra Reads are included in
        ' the parse.
        tempArr = Split(strResult, ",")

        Try
            ' The header is stripped as in GetFrequencyList. Each remaining field then becomes one
            ' Double, with no pairing into real and imaginary parts.
            index = CInt(tempArr(0).Substring(1, 1)) + 2
            tempArr(0) = tempArr(0).Substring(index)


            traceData = New List(Of Double)

            For Each value As String In tempArr
                If String.IsNullOrEmpty(value) Then Continue For
                traceData.Add(Double.Parse(value))
            Next


        Catch ex As Exception
            Throw New InstrumentException("Error processing trace data", writeString, ex)
        End Try

    End Sub

    Public Sub SetPortPowerRange(ByVal channel As Integer, ByVal port As Integer, ByVal powerLevelSetting As SourcePowerRange)
    End Sub

    Public Overridable Sub SetPowerLevel(ByVal channel As Integer, ByVal port As Integer, ByVal powerLevelSetting As SourcePowerRange)
        Try
            ' Example: channel 1, port 2 and HIGH send ":SOURce1:POWer:PORT2:RANGe HIGH".
            WriteOPC(":SOURce" & channel & ":POWer:PORT" & port & ":RANGe " & powerLevelSetting.ToString(), 60)
        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting Power Level.", ex)
        End Try
    End Sub

    Public Overridable Sub SetSweepDynamicRange(ByVal channel As Integer, ByVal powerLevelSetting As SourcePowerRange)
        Try
            ' Example: channel 1 with LOW sends ":SENSe1:SWEep:DYNamic:RANGe LOW". Failures other
            ' than thread aborts are wrapped like the other range setters.
            WriteOPC(":SENSe" & channel & ":SWEep:DYNamic:RANGe " & powerLevelSetting.ToString(), 60)
        Catch exThread As Threading.ThreadAbortException
            ' Just eat this exception, "Suspend" just causes it.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting Sweep Dynamic Range.", ex)
        End Try
    End Sub

    Public Overridable Function GetSourcePower() As Double
        Dim resultStr As String = String.Empty
        QueryOPC(":SOURce:POWer?", resultStr, 20)
        Return Convert.ToDouble(resultStr)
    End Function

    Public Overridable Sub SetPortPowerValue(ByVal channel As Integer, ByVal port As Integer, ByVal powerValue As Double)
        ' powerValue.ToString() also follows the current culture. Under a culture using '.', -10.5
        ' on channel 1 port 1 sends ":SOURce1:POWer:PORT1 -10.5".
        WriteOPC(":SOURce" & channel & ":POWer:PORT" & port & " " & powerValue.ToString(), 60)
    End Sub


#End Region


#Region " Calibration Functions "

    Public Overridable Sub PerformCalibrationStep(ByVal channel As Integer, ByVal calSteps As CalibrationSteps, ByVal portNumber As Integer)
        ' Example: channel 1, _SHOR and port 2 send ":SENSe1:CORRection:COLLect SHOR,2".
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect " & calSteps.ToString().Remove(0, 1) & "," & portNumber, 60)
    End Sub

    Public Overridable Function GetCalibrationStepStatus(ByVal channel As Integer, ByVal calSteps As CalibrationSteps, ByVal portNumber As Integer) As Boolean
        Dim response As String = "0"
        Query(":SENSe" & channel & ":CORRection:COLLect:ACQUire:STATus? " & calSteps.ToString().Remove(0, 1) & "," & portNumber.ToString(), response)
        ' CBool accepts numeric text, so "0" gives False and any other number gives True. Text
        ' that is neither a number nor True or False throws InvalidCastException.
        Return CBool(response)
    End Function

    Public Overloads Sub SetCalibrationCorrectionState(ByVal channel As Integer, ByVal state As State)
        ' The State member's name loses its first character before sending, the same trimming used
        ' by ToggleGPS.
        WriteOPC(":SENSe" & channel & ":CORRection:STATe " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overrides Function GetCalibrationCorrectionState() As State
        Dim response As String = "0"

        ' The method always reads channel 1, whatever channel SetCalibrationCorrectionState was
        ' given.
        QueryOPC("SENSe1:CORRection:STATe?", response, 20)

        ' "1" and "0" are compared after trimming, but "ON" and "OFF" are only upper-cased, so
        ' "ON" with trailing whitespace throws.
        If (response.Trim() = "1") Or (response.ToUpper() = "ON") Then
            Return State.ON
        ElseIf (response.Trim() = "0") Or (response.ToUpper() = "OFF") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (calibration state: " + response.ToString() + ").")
        End If
    End Function

    Public Overridable Function IsLockedToExtRef() As Boolean
        Dim response As String = String.Empty

        Query(":FREQuency:REFerence:SOURce?", response)

        Dim response_upper As String = response.Trim()

        ' The match is exact and case-sensitive on the trimmed reply, so any other source text
        ' gives False.
        If response_upper = "EXT" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Sub SetReferenceFrequencyDac(ByVal dacValue As Long)

        ' Same 0 to 65535 inclusive check as SetSourcePowerDACValue. SetReferenceDac sends the
        ' same command with a plain Write and no range check.
        If dacValue < 0 Or dacValue > 65535 Then
            Throw New InstrumentException("Invalid reference Frequency DAC value", New ArgumentException("DAC value must be between 0 and 65535", "dacValue"))
        End If

        WriteOPC(":SYSTem:REFerence:DAC " & dacValue.ToString(), 60)
    End Sub

    ''' <summary>
    ''' This function shall return the current reference circuit temperature.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetRefCircuitTemperature() As Double
        Dim result As String = String.Empty
        Query("syst:temp:ref?", result)
        ' The reply is parsed with the current culture, then Math.Round to two decimals, which by
        ' default rounds halves to even.
        Return Math.Round(Convert.ToDouble(result), 2)
    End Function

    ''' <summary>
    ''' This function is used to set the Reference DAC value.
    ''' </summary>
    ''' <param name="dac">Reference DAC value.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetReferenceDac(ByVal dac As Integer)

        ' There is no range check here, and LONG_EMPIRICAL_DELAY follows the plain Write.
        Write(":SYSTem:REFerence:DAC " & dac)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetTCXOValue(ByVal parameter As TCXOParameter) As Decimal

        ' This uses Write, an EMPIRICAL_DELAY pause, then Read, rather than Query. CInt(parameter)
        ' sends the enum's explicit number.
        Write(":DEBug:CALibration:XOCal:PARameter? " & CInt(parameter))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Dim result As String = String.Empty
        Read(result)
        Return ConvertStringToDecimal(result)

    End Function

    ''' <summary>
    ''' This function shall return the current CPU temperature.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCpuTemperature() As Double

        Dim result As String = ""
        Query("syst:temp?", result)
        ' Same culture-dependent parse and two-decimal rounding as GetRefCircuitTemperature, on
        ' the CPU temperature query.
        Return Math.Round(Convert.ToDouble(result), 2)

    End Function

    Public Overridable Sub SaveTCXOCalValues(ByVal tcxoDac As Integer, ByVal refTemperature As Double, ByVal tuningSensitivity As Double)

        ' The three values are joined with commas using default formatting, so the Double
        ' arguments follow the current culture's decimal separator.
        WriteOPC(":DEBug:CALibration:XOCal:PARameter " & tcxoDac & "," & refTemperature & "," & tuningSensitivity, 60)

    End Sub
#End Region

#Region " Acquisition Functions "

    ''' <summary>
    ''' Get Calibration Step Status
    ''' </summary>
    ''' <param name="channel">Channel Number</param>
    ''' <returns>0: "Acquisition not started" 1: "Acquisition started" 2: "Acquisition canceled", 3: "Calculation started" 4: "Acquisition completed"</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCalibrationStepStatus(ByVal channel As Integer) As CalibrationStepStatus
        Dim response As String = "0"
        Query(":SENSe" & channel & ":CORRection:COLLect:STATus?", response)
        ' CInt throws on non-numeric text; a number outside 0 to 4 passes through as an undefined
        ' CalibrationStepStatus.
        Return CType(CInt(response), CalibrationStepStatus)
    End Function

    Public Overridable Function GetCalibrationInformation(ByVal channel As Integer, ByVal parameter As CalibrationInfoParameter) As String
        Dim response As String = String.Empty
        ' Example: channel 1 with _POINts queries ":SENSe1:CORRection:COLLect:INFormation?
        ' POINts". The raw reply is returned.
        Query(":SENSe" & channel & ":CORRection:COLLect:INFormation? " & parameter.ToString().Remove(0, 1), response)

        Return response
    End Function

    Public Overridable Function GetCalibrationType(ByVal channel As Integer) As MWVNACalibrationType
        Dim response As String = String.Empty
        Query(":SENSe" & channel & ":CORRection:COLLect:TYPE?", response)

        ' The reply is upper-cased and trimmed before matching, so " rf2p " maps to FULL_2_PORT.
        ' Each code must match the one SetCalibrationType sends for the same member.
        Select Case Trim(UCase(response))
            Case "RF2P"
                Return MWVNACalibrationType.FULL_2_PORT
            Case "RFP1"
                Return MWVNACalibrationType.FULL_S11_PORT1
            Case "RFP2"
                Return MWVNACalibrationType.FULL_S22_PORT2
            Case "RFBP"
                Return MWVNACalibrationType.FULL_S11_S22
            Case "TRFP"
                Return MWVNACalibrationType.S21_TRANSMISSION_PATH
            Case "TRRP"
                Return MWVNACalibrationType.S12_TRANSMISSION_PATH
            Case "TRBP"
                Return MWVNACalibrationType.S21_S12_TRANSMISSION_PATH
            Case "RRP1"
                Return MWVNACalibrationType.S11_REFLECTION_PATH
            Case "RRP2"
                Return MWVNACalibrationType.S22_REFLECTION_PATH
            Case "RRBP"
                Return MWVNACalibrationType.S11_S22_REFLECTION_PATH
            Case "FP2P"
                Return MWVNACalibrationType.S11_S21_FORWARD_PATH
            Case "RP2P"
                Return MWVNACalibrationType.S22_S12_REVERSE_PATH
            Case "ES2P"
                Return MWVNACalibrationType.S11_S21_EXT_SENSOR
            Case "TRES"
                Return MWVNACalibrationType.S21_EXT_SENSOR
            Case "IRP1"
                Return MWVNACalibrationType.S11_INSTACAL
            Case "IS2P"
                Return MWVNACalibrationType.S11_S21_INSTACAL_EXT_SENSOR
            Case "IF2P"
                Return MWVNACalibrationType.S11_S21_INSTACAL
            Case Else
                Throw New InstrumentException("Calibration type is invalid", New ArgumentException("MWVNA Calibration Type: " & response, "calType"))
        End Select

    End Function

    Public Overridable Sub CalculateCalibrationData(ByVal channel As Integer)
        ' This issues the COLLect:SAVe command for the channel once the steps from
        ' PerformCalibrationStep have been collected.
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:SAVe", 60)
    End Sub

    Public Overloads Sub SetCalibrationType(ByVal channel As Integer, ByVal calType As MWVNACalibrationType)
        'Set the Calibration Type.
        Dim writeString As String = ":SENSe" & channel & ":CORRection:COLLect:TYPE"
        Dim COMMAND_STRING As String = String.Empty

        ' Each member maps to one four-letter code. Case Else catches only integers cast to this
        ' enum that match no member.
        Select Case calType

            Case MWVNACalibrationType.FULL_2_PORT
                COMMAND_STRING = writeString & " " & "RF2P"
            Case MWVNACalibrationType.FULL_S11_PORT1
                COMMAND_STRING = writeString & " " & "RFP1"
            Case MWVNACalibrationType.FULL_S22_PORT2
                COMMAND_STRING = writeString & " " & "RFP2"
            Case MWVNACalibrationType.FULL_S11_S22
                COMMAND_STRING = writeString & " " & "RFBP"
            Case MWVNACalibrationType.S21_TRANSMISSION_PATH
                COMMAND_STRING = writeString & " " & "TRFP"
            Case MWVNACalibrationType.S12_TRANSMISSION_PATH
                COMMAND_STRING = writeString & " " & "TRRP"
            Case MWVNACalibrationType.S21_S12_TRANSMISSION_PATH
                COMMAND_STRING = writeString & " " & "TRBP"
            Case MWVNACalibrationType.S11_REFLECTION_PATH
                COMMAND_STRING = writeString & " " & "RRP1"
            Case MWVNACalibrationType.S22_REFLECTION_PATH
                COMMAND_STRING = writeString & " " & "RRP2"
            Case MWVNACalibrationType.S11_S22_REFLECTION_PATH
                COMMAND_STRING = writeString & " " & "RRBP"
            Case MWVNACalibrationType.S11_S21_FORWARD_PATH
                COMMAND_STRING = writeString & " " & "FP2P"
            Case MWVNACalibrationType.S22_S12_REVERSE_PATH
                COMMAND_STRING = writeString & " " & "RP2P"
            Case MWVNACalibrationType.S11_S21_EXT_SENSOR
                COMMAND_STRING = writeString & " " & "ES2P"
            Case MWVNACalibrationType.S21_EXT_SENSOR
                COMMAND_STRING = writeString & " " & "TRES"
            Case MWVNACalibrationType.S11_INSTACAL
                COMMAND_STRING = writeString & " " & "IRP1"
            Case MWVNACalibrationType.S11_S21_INSTACAL_EXT_SENSOR
                COMMAND_STRING = writeString & " " & "IS2P"
            Case MWVNACalibrationType.S11_S21_INSTACAL
                COMMAND_STRING = writeString & " " & "IF2P"
            Case Else
                Throw New InstrumentException("Calibration type is invalid", New ArgumentException("MWVNA Calibration Type: " & Int32.Parse(CStr(calType)), "calType"))
        End Select

        WriteOPC(COMMAND_STRING, 60)
    End Sub

    Public Sub SetActiveTrace(ByVal channel As Integer, ByVal traceNumber As Integer)
        ' The trace number is sent as text, e.g. channel 2 trace 3 gives ":SENSe2:TRACe:SELect 3".
        ' GetActiveTrace converts the reply with Convert.ToInt32.
        WriteOPC(":SENSe" & channel & ":TRACe:SELect " & traceNumber.ToString(), 60)
    End Sub

    Public Function GetActiveTrace(ByVal channel As Integer) As Integer
        Dim returnStr As String = String.Empty
        Query(":SENSe" & channel & ":TRACe:SELect?", returnStr)
        Return Convert.ToInt32(returnStr)
    End Function

    Public Sub SetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer, ByVal connectorType As CalibrationConnectorType)
        ' The connector name is sent as declared, e.g. port 1 with CFN gives
        ' ":SENSe1:CORRection:COLLect:PORT1:CONNector CFN" on channel 1.
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":CONNector " & connectorType.ToString(), 60)
    End Sub

    Public Function GetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer) As CalibrationConnectorType
        Dim returnStr As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":CONNector?", returnStr, 20)
        ' Enum.Parse is case-sensitive, so the reply must spell a member exactly; other text
        ' throws ArgumentException unwrapped.
        Return DirectCast([Enum].Parse(GetType(CalibrationConnectorType), returnStr), CalibrationConnectorType)
    End Function

    Public Sub SetGroupDelayAperture(ByVal channel As Integer, ByVal aperturePercentage As Integer)
        WriteOPC(":CALCulate" & channel & ":GDELay:APERture " & aperturePercentage.ToString(), 60)
    End Sub

    Public Overridable Sub SetCalKitType(ByVal channel As Integer, ByVal port As Integer, ByVal calKit As String) 'Sets a specific calibration kit model to use for calibration on a specified port
        ' The kit name is placed between single quotes. Channel 1, port 2 and kit "K1" send
        ' ":SENSe1:CORRection:COLLect:CKIT:PORT2 'K1'".
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:CKIT:PORT" & port & " '" & calKit.ToString() & "'", 60)
    End Sub

    Public Overridable Function GetCalKitType(ByVal channel As Integer, ByVal port As Integer) As String
        Dim response As String = String.Empty
        Query(":SENSe" & channel & ":CORRection:COLLect:CKIT:PORT" & port & "?", response)
        Return response.Trim()   'Queries the currently selected calibration kit model for a specified port
    End Function

    Public Overridable Sub GetTraceData(ByVal traceNumber As Integer, ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), Optional ByRef real As List(Of Double) = Nothing, Optional ByRef imaginary As List(Of Double) = Nothing, Optional ByRef phase As List(Of Double) = Nothing)
        Dim strResult As String = ""
        ' The command carries only the trace number, no channel. It is sent with Write, then a 50
        ' ms pause, then Read, instead of Query.
        Dim writeString As String = ":TRACe:DATA? " & traceNumber
        Dim index As Integer
        Dim bracketIndex As Integer

        Write(writeString)
        System.Threading.Thread.Sleep(50)
        Read(strResult)
        Dim tempArr() As String = Split(strResult, ",")

        If String.IsNullOrEmpty(strResult) Or tempArr.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", writeString)
        End If

        If Not tempArr(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", writeString)
        End If
        bracketIndex = CInt(Mid(strResult, 2, 1)) 'get length of length field
        Dim Length As Integer
        Length = CInt(Mid(strResult, 3, bracketIndex)) 'get length value

        Dim expectedlength As Integer
        expectedlength = Length + bracketIndex + 2

        If strResult.Length < (expectedlength) Then
            Do
                Dim _newRead As String = String.Empty
                Me.Read(_newRead)
                strResult = strResult & _newRead
            Loop Until strResult.Length >= expectedlength

        End If

        tempArr = Split(strResult, ",")

        Try

            ' real, imaginary and phase are Optional ByRef. ParseDataAsComplexNumbers replaces all
            ' four lists with new ones, so anything the caller passed in is discarded.
            ParseDataAsComplexNumbers(tempArr, numDatapoints, traceData, real, imaginary, phase)

        Catch ex As Exception
            Throw New InstrumentException("Error processing data", writeString, ex)
        End Try

    End Sub


    ''' <summary>
    ''' After the header, values arrive as real,imaginary pairs: point i uses fields 2i and 2i+1.
    ''' numDatapoints points therefore need at least 2*numDatapoints fields, and extra fields are
    ''' ignored. data is ByRef, so its first element is rewritten in the caller's array.
    ''' </summary>
    Private Sub ParseDataAsComplexNumbers(ByRef data As String(), ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), ByRef real As List(Of Double), ByRef imaginary As List(Of Double), ByRef phase As List(Of Double))
        ' The header is removed here, so data(0) must still hold it on entry.
        Dim startOfValues As Integer = CInt(data(0).Substring(1, 1)) + 2
        data(0) = data(0).Substring(startOfValues)

        ' Each call creates fresh output lists, so earlier contents are never appended to.
        traceData = New List(Of Double)
        real = New List(Of Double)
        imaginary = New List(Of Double)
        phase = New List(Of Double)

        'Temporary variable to hold the magnitude of the complex number.  Used to calculate 0db point.
        Dim tempMag As Double

        For i As Integer = 0 To numDatapoints - 1

            real.Add(CType(data(i * 2), Double))
            imaginary.Add(CType(data((i * 2) + 1), Double))

            ' Worked example: real 0.6 and imaginary 0.8 give magnitude 1.0. That is 0 dB, with a
            ' phase of atan(0.8/0.6) = 53.13 degrees.
            tempMag = Math.Sqrt(CDbl(real(i) ^ 2 + imaginary(i) ^ 2))
            ' A zero magnitude would make the logarithm negative infinity; replacing it with 1e-9
            ' gives 20*log10(1e-9) = -180 dB instead.
            If tempMag = 0 Then
                tempMag = 0.000000001
            End If

            ' A zero real part is replaced in the real list itself, so the caller sees 1e-9 rather
            ' than 0. The ratio then becomes very large, and the phase comes out near +90 or -90
            ' degrees depending on the sign of the imaginary part.
            If real(i) = 0 Then
                real(i) = 0.000000001
            End If

            'traceData is equal to: 20*Log(magnitude)/Log(10)
            traceData.Add(20 * Math.Log(tempMag) / Math.Log(10.0))

            'phase is equal to Atan(imaginary/real) * 180/PI
            phase.Add(Math.Atan(imaginary(i) / real(i)) * 180 / Math.PI)

            'if real is less than 0, then phase += 180 if phase is negative, and phase -= 180 if phase is positive.
            If real(i) < 0 Then
                ' Atan only spans -90 to +90, so points with a negative real part are moved to the
                ' other half-plane. Real -0.6 and imaginary 0.8 give -53.13, which becomes 126.87;
                ' real -0.6 and imaginary -0.8 give 53.13, which becomes -126.87. A negative real
                ' with zero imaginary gives 0, which takes the Else branch and becomes -180.
                If (phase(i) < 0) Then
                    phase(i) += 180
                Else
                    phase(i) -= 180
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets Trace Data Domain
    ''' </summary>
    ''' <param name="channel">Channel Number</param>
    ''' <param name="traceNumber">Trace Number</param>
    ''' <param name="domain">Frequency = 0 Time = 1</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTraceDomain(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal domain As DomainType)
        ' Example: channel 1, trace 1 and TIME send ":SENSe1:TRACe1:DOMain TIME".
        WriteOPC(":SENSe" & channel & ":TRACe" & traceNumber & ":DOMain " & domain.ToString(), 60)
    End Sub

    ''' <summary>
    ''' Gets Trace Data Domain
    ''' </summary>
    ''' <param name="channel">Channel Number</param>
    ''' <param name="traceNumber">Trace Number</param>
    ''' <returns>"Frequency" = 0 "Time" = 1 "Distance" = 2</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTraceDomain(ByVal channel As Integer, ByVal traceNumber As Integer) As DomainType
        Dim response As String = String.Empty
        Query(":SENSe" & channel & ":TRACe" & traceNumber & ":DOMain?", response)
        ' Enum.Parse is case-sensitive: "TIME" parses, while "Time" throws ArgumentException.
        Return DirectCast([Enum].Parse(GetType(DomainType), response), DomainType)
    End Function

    Public Overridable Function GetTraceFormat(ByVal traceNumber As Integer) As DisplayType
        Dim response As String = String.Empty
        ' The method always reads channel 1, and it trims and upper-cases the reply before
        ' comparing. These short codes differ from the long forms DisplayTypeToSCPI sends.
        Query(":CALC1:PAR" & traceNumber.ToString() & ":FORM?", response)

        Dim RespStr As String = response.Trim().ToUpper()

        If RespStr = "LMAG" Then
            Return DisplayType.LogMag
        ElseIf RespStr = "SWR" Then
            Return DisplayType.SWR
        ElseIf RespStr = "PHAS" Then
            Return DisplayType.Phase
        ElseIf RespStr = "REAL" Then
            Return DisplayType.Real
        ElseIf RespStr = "IMAG" Then
            Return DisplayType.Imaginary
        ElseIf RespStr = "GDEL" Then
            Return DisplayType.GroupDelay
        ElseIf RespStr = "SMIT" Then
            Return DisplayType.SmithChart
        ElseIf RespStr = "LM/2" Then
            Return DisplayType.LogMag_Over_2
        ElseIf RespStr = "LINP" Then
            Return DisplayType.LinearPolar
        ElseIf RespStr = "LOGP" Then
            Return DisplayType.LogPolar
        ElseIf RespStr = "RIMP" Then
            Return DisplayType.RealImpedance
        ElseIf RespStr = "IIMP" Then
            Return DisplayType.ImaginaryImpedance
        ElseIf RespStr = "ISM" Then
            Return DisplayType.ImaginarySmith
        Else
            Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "DisplayType"))
        End If

    End Function

    ''' <summary>
    ''' Sets Sweep Type
    ''' </summary>
    ''' <param name="channel">Channel Number</param>
    ''' <param name="state">SING: State.OFF / CONT: State.ON</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetContinuousSweep(ByVal channel As Integer, ByVal state As State)
        ' ON selects CONT; any other State selects SING.
        If state = state.ON Then
            WriteOPC(":SENS" & channel & ":SWE:MODE CONT", 60)
        Else
            WriteOPC(":SENS" & channel & ":SWE:MODE SING", 60)
        End If
    End Sub

    ''' <summary>
    ''' Trigger a single sweep
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub TriggerSingle()
        WriteOPC(":TRIG:SING", 60)
    End Sub

    Public Sub SetMeasurementParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As MeasurementParameter)
        'Set the Measurement Parameter.
        Dim writeString As String = ":SENSe" & channel & ":TRACe" & traceNumber & ":SPARams " & measParam.ToString()
        WriteOPC(writeString, 60)
    End Sub

    Public Sub SetMeasurementParameterCAA(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As MeasurementParameterCAA)
        'Set the Measurement Parameter.
        Dim writeString As String = ":CALCulate" & channel & ":TRACe" & traceNumber & ":MEASurement " & measParam.ToString()
        WriteOPC(writeString, 60)
    End Sub

    Public Overridable Sub SetUserDefinedNumeratorParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As UserDefinedParameter)
        ' Example: channel 1, trace 2 and B2 send ":SENSe1:TRACe2:SPARams:USR:NUMerator B2". The
        ' denominator setter differs only in the final keyword.
        Dim writeString As String = ":SENSe" & channel & ":TRACe" & traceNumber & ":SPARams:USR:NUMerator " & measParam.ToString()
        WriteOPC(writeString, 60)
    End Sub

    Public Overridable Sub SetUserDefinedDenominatorParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As UserDefinedParameter)
        Dim writeString As String = ":SENSe" & channel & ":TRACe" & traceNumber & ":SPARams:USR:DENominator " & measParam.ToString()
        WriteOPC(writeString, 60)
    End Sub

    Public Overridable Sub SetUserDefinedPort(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal port As Integer)
        Dim writeString As String = ":SENSe" & channel & ":TRACe" & traceNumber & ":SPARams:USR:PORT " & port.ToString()
        WriteOPC(writeString, 60)
    End Sub

    Public Overridable Overloads Sub SetIFBW(ByVal channel As Integer, ByVal iFBWInHz As Long)
        Dim SCPICommand As String = ":SENSe" & channel & ":SWEep:IFBW"
        WriteOPC(SCPICommand & " " & iFBWInHz.ToString(), 60)
        ' After the write, ValidateQueryResponse receives the same command text, the requested
        ' bandwidth and a description string.
        ValidateQueryResponse(SCPICommand, iFBWInHz, "Set IF Bandwidth")
    End Sub

    Public Overridable Overloads Function GetIFBW(ByVal channel As Integer) As Long
        Dim returnStr As String = String.Empty
        QueryOPC(":SENSe" & channel & ":SWEep:IFBW?", returnStr, 20)
        ' ConvertStringToLong in the base class turns the reply into the bandwidth value.
        Return ConvertStringToLong(returnStr)
    End Function

    ''' <summary>
    ''' This override is fixed to channel 1 and otherwise matches the channel overload above.
    ''' </summary>
    Public Overrides Sub SetIFBW(ByVal iFBWInHz As Long)
        Dim SCPICommand As String = ":SENSe1:SWEep:IFBW"
        WriteOPC(SCPICommand & " " & iFBWInHz.ToString(), 60)
        ValidateQueryResponse(SCPICommand, iFBWInHz, "Set IF Bandwidth")
    End Sub

    Public Sub SetTracePerDivScale(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        ' yValue.ToString() follows the current culture. The matching getter converts back with
        ' Convert.ToSingle, which is also culture-dependent.
        WriteOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:PDIV " & yValue.ToString(), 60)
    End Sub

    Public Function GetTracePerDivScale(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim returnStr As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:PDIV?", returnStr, 20)
        Return Convert.ToSingle(returnStr)
    End Function

    Public Sub SetTraceReferenceLevel(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:RLEV " & yValue.ToString(), 60)
    End Sub

    Public Sub SetTraceReferenceLevelTop(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:TOP " & yValue.ToString(), 60)
    End Sub

    Public Function GetTraceReferenceLevelTop(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim returnStr As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:TOP?", returnStr, 20)
        Return Convert.ToSingle(returnStr)
    End Function

    Public Sub SetTraceReferenceLevelBottom(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:BOTT " & yValue.ToString(), 60)
    End Sub

    Public Function GetTraceReferenceLevelBottom(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim returnStr As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:BOTT?", returnStr, 20)
        Return Convert.ToSingle(returnStr)
    End Function

    Public Function GetTraceReferenceLevel(ByVal channel As Integer, ByVal traceNumber As Integer) As Single
        Dim returnStr As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:RLEV?", returnStr, 20)
        Return Convert.ToSingle(returnStr)
    End Function

    Public Sub SetTraceReferencePosition(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal yValue As Integer)
        WriteOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:RPOS " & yValue.ToString(), 60)
    End Sub

    Public Overridable Sub SetRFImmunity(ByVal channel As Integer, ByVal rfImmunitySetting As RFImmunity)
        ' rfImmunitySetting is joined with &, so its number rather than its name is sent: High
        ' gives "RFIMmunity 0".
        WriteOPC(":SENSe" & channel & ":SWEep:RFIMmunity " & rfImmunitySetting, 60)
    End Sub

    Public Function GetTraceReferencePosition(ByVal channel As Integer, ByVal traceNumber As Integer) As Integer
        Dim returnStr As String = String.Empty
        QueryOPC(":DISPlay:WINDow" & channel & ":TRACe" & traceNumber & ":Y:RPOS?", returnStr, 20)
        Return Convert.ToInt32(returnStr)
    End Function

    Public Sub StoreTraceToMemory(ByVal channel As Integer, ByVal traceNumber As Integer)
        WriteOPC(":CALCulate" & channel & ":TRACe" & traceNumber & ":MATH:MEMorize", 60)
    End Sub

    Public Sub SetTraceMemoryMathOperation(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal operation As MathOperation)
        WriteOPC(":CALCulate" & channel & ":TRACe" & traceNumber & ":MATH:FUNCtion " & operation.ToString(), 60)
    End Sub

    Public Function GetTraceMemoryMathOperation(ByVal channel As Integer, ByVal traceNumber As Integer) As MathOperation
        Dim responseString As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":TRACe" & traceNumber & ":MATH:FUNCtion?", responseString, 20)
        ' Enum.Parse needs the reply to match a MathOperation name exactly, including case.
        Return DirectCast([Enum].Parse(GetType(MathOperation), responseString), MathOperation)
    End Function

    Public Overridable Sub SetTraceSmoothAperture(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal apertureNumber As Integer)
        WriteOPC(":CALCulate" & channel & ":TRACe" & traceNumber & ":SMOothing:APERture " & apertureNumber, 60)
    End Sub

    Public Overridable Function GetTraceSmoothAperture(ByVal channel As Integer, ByVal traceNumber As Integer) As Integer
        Dim returnStr As String = String.Empty
        QueryOPC(":CALCulate" & channel & ":TRACe" & traceNumber & ":SMOothing:APERture?", returnStr, 20)
        Return Convert.ToInt32(returnStr)
    End Function


    Public Sub SetTraceLayout(ByVal dispLayout As DisplayLayout)
        Dim writeStr As String = "DISPlay:WINDow1:LAYout "
        ' A plain Write with no completion argument sends the layout, unlike most display setters,
        ' which use WriteOPC.
        Write(writeStr & dispLayout.ToString())
    End Sub

    ''' <summary>
    ''' This override is fixed to channel 1, matching the channel overload of GetIFBW.
    ''' </summary>
    Public Overrides Function GetIFBW() As Long
        Dim returnStr As String = String.Empty
        QueryOPC(":SENSe1:SWEep:IFBW?", returnStr, 20)
        Return ConvertStringToLong(returnStr)
    End Function

    Public Sub SetCalibrationCorrectionMethod(ByVal channel As Integer, ByVal method As CalibrationMethod)
        WriteOPC(":SENSe" & channel & ":CORRection:COLLect:METHod " & method.ToString(), 60)
    End Sub

    Public Function GetCalibrationCorrectionMethod(ByVal channel As Integer) As CalibrationMethod
        Dim returnStr As String = String.Empty
        QueryOPC(":SENSe" & channel & ":CORRection:COLLect:METHod?", returnStr, 20)
        ' Enum.Parse requires the reply to be SOLT, SSLT or SSST exactly.
        Return DirectCast([Enum].Parse(GetType(CalibrationMethod), returnStr), CalibrationMethod)
    End Function

    Public Overridable Sub SetSweepPoint(ByVal channel As Integer, ByVal numOfDataPoint As Long)
        ' SWE:POIN and SWE:RES are separate settings, each with its own getter parsed by
        ' ConvertStringToLong.
        WriteOPC(":SENS" & channel & ":SWE:POIN " & numOfDataPoint.ToString(), 60)
    End Sub

    Public Overridable Sub SetDataResolution(ByVal channel As Integer, ByVal numOfDataPoint As Long)
        WriteOPC(":SENS" & channel & ":SWE:RES " & numOfDataPoint.ToString(), 60)
    End Sub

    Public Overridable Function GetDataResolution(ByVal channel As Integer) As Long
        Dim result As String = String.Empty
        Query(":SENS" & channel & ":SWE:RES?", result)
        Return ConvertStringToLong(result)
    End Function

    Public Overridable Function GetSweepPoint(ByVal channel As Integer) As Long
        Dim result As String = String.Empty
        Query(":SENS" & channel & ":SWE:POIN?", result)
        Return ConvertStringToLong(result)
    End Function

    Public Overridable Function IsSweepComplete() As Boolean
        Dim response As String = ""

        Query(":STATus:OPERation?", response)

        ' Only the exact trimmed reply "256" counts as complete; any other reply, including other
        ' non-zero numbers, gives False.
        If response.Trim() = "256" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Overridable Sub SetFactoryFrequencySweepState(ByVal channel As Integer, ByVal defaultState As State)
        ' defaultState is joined with &, so the State member's numeric value is sent, unlike the
        ' setters that write "1" or "0" explicitly.
        WriteOPC(":CALCulate" & channel & ":SWEep:FACTory:STATe " & defaultState, 60)
    End Sub

    Public Overridable Function GetFactoryFrequencySweepState(ByVal channel As Integer) As State
        Dim response As String = String.Empty
        Query(":CALCulate" & channel & ":SWEep:FACTory:STATe?", response)

        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (Factory sweep state: " + response.ToString() + ").")
        End If
    End Function

    Public Overridable Sub SetRFOutputState(ByVal channel As Integer, ByVal rfState As State)
        If (rfState = State.ON) Then
            ' Write then verify: GetRFOutputState reads the state back, and a mismatch throws.
            ' These commands have no leading colon.
            WriteOPC("SENSe" & channel & ":HOLD:FUNCtion:RF:STATe 1", 60)
        Else
            WriteOPC("SENSe" & channel & ":HOLD:FUNCtion:RF:STATe 0", 60)
        End If

        If (rfState <> GetRFOutputState(channel)) Then
            Throw New InstrumentException("Failed to set RF output state to " + rfState.ToString())
        End If
    End Sub

    Public Overridable Function GetRFOutputState(ByVal channel As Integer) As State
        Dim response As String = String.Empty
        Query("SENSe" & channel & ":HOLD:FUNCtion:RF:STATe?", response)

        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (RF power state: " + response.ToString() + ").")
        End If
    End Function


#End Region

#Region " Common Functions "

    Private Function DisplayTypeToSCPI(ByVal displayType As DisplayType) As String
        Select Case displayType
            Case DisplayType.LogMag : Return "MLOGarithmic"
            Case DisplayType.SWR : Return "SWR"
            Case DisplayType.Phase : Return "PHASe"
            Case DisplayType.Real : Return "REAL"
            Case DisplayType.Imaginary : Return "IMAGinary"
            Case DisplayType.GroupDelay : Return "GDELay"
            Case DisplayType.SmithChart : Return "SMITh"
            Case DisplayType.LogMag_Over_2 : Return "ML/2"
            Case DisplayType.LinearPolar : Return "LINPolar"
            Case DisplayType.LogPolar : Return "LOGPolar"
            Case DisplayType.RealImpedance : Return "RIMPedance"
            Case DisplayType.ImaginaryImpedance : Return "IIMPedance"
            Case DisplayType.ImaginarySmith : Return "ISMith"
            Case Else
                Throw New InstrumentException("Display Type is invalid", New ArgumentException("Display Type: " & Int32.Parse(CStr(displayType)), "displayType"))
        End Select
    End Function

    Private Function FormatVersion(ByVal versionNumber As Double) As String
        Dim retStr As String

        'Test versions have a flag set to differentiate from release versions.
        'Separate out that flag before parsing the rest of the version number.
        If versionNumber > TEST_VERSION_OFFSET Then
            versionNumber = versionNumber - TEST_VERSION_OFFSET
            retStr = "T"
        Else
            retStr = "V"
        End If

        ' Worked example: 110003210 leaves 10003210 after the offset, with prefix "T". Patch =
        ' 10003210 Mod 10000 = 3210. Minor = ((10003210 - 3210) Mod 1000000) / 10000 = 0. Major =
        ' (10003210 - 3210) / 1000000 = 10. The result is "T10.00.3210".
        Dim patch As Integer = versionNumber Mod MINOR_VERSION_OFFSET
        Dim minor As Integer = ((versionNumber - patch) Mod MAJOR_VERSION_OFFSET) / MINOR_VERSION_OFFSET
        Dim major As Integer = (versionNumber - (versionNumber Mod MAJOR_VERSION_OFFSET)) / MAJOR_VERSION_OFFSET

        ' Minor is padded to two digits and patch to four, so minor 5 prints as 05 and patch 12 as
        ' 0012.
        retStr = retStr & major & "." & minor.ToString().PadLeft(2, "0"c)

        ' A zero patch is left out: 2050000 gives major 2 and minor 5, formatting as "V2.05".
        If patch <> 0 Then
            retStr = retStr & "." & patch.ToString().PadLeft(4, "0"c)
        End If

        Return retStr
    End Function

    ''' <summary>
    ''' This Rendalor instrument monitors various system parameters to determine if the instrument
    ''' is operating inside normal operational parameters.  This monitoring is done carefully
    ''' as to not interfere with other system processes.  For these reasons, there may be situations
    ''' where TestStand/MTE applications performance cannot be guaranteed when this watchdog
    ''' system is enabled. For example, when the firmware is being updated, and when the 
    ''' "Unlocked-Debug" system lock level is selected.   For these reasons, the MTE standard is to 
    ''' DISABLE this watchdog system, so the Rendalor instrument runs smoothly while controlled 
    ''' by a TestStand/MTE diagnostic system.   In the rare situations where this monitoring system
    ''' is required, the watchdog should be enabled, and re-disabled as soon as possible.
    ''' </summary>
    ''' <param name="watchDogState"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetSystemWatchdog(ByVal watchDogState As State)

        ' The watchdog state is sent with a plain Write and no read-back, unlike the calibration
        ' state setters.
        If (watchDogState = State.ON) Then
            Write(":DEBug:WATChdog ON")
        Else
            Write(":DEBug:WATChdog OFF")
        End If

    End Sub

    ''' <summary>
    ''' The three strings are joined with commas exactly as given, with no validation or padding.
    ''' </summary>
    Public Overridable Sub SetDate(ByVal year As String, ByVal month As String, ByVal day As String)
        'Set Date.
        Write(":SYSTem:DATe " & year & "," & month & "," & day)
    End Sub

    Public Overridable Function GetDate() As String
        'Get the current date.
        Dim result As String = String.Empty
        Dim retVal As String = String.Empty
        ' The reply's commas become slashes, so a year,month,day reply reads year/month/day.
        Query(":SYSTem:DATe?", result)
        'replace "," with "/"
        retVal = result.Replace(",", "/")
        Return retVal
    End Function

    Public Overridable Sub SetTime(ByVal hour As String, ByVal min As String, ByVal sec As String)
        'Set Time.
        Write(":SYSTem:TIMe " & hour & "," & min & "," & sec)
    End Sub

    ''' <summary>
    ''' Get the current time.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTime() As String

        Dim result As String = String.Empty
        Dim retVal As String = String.Empty

        Query(":SYSTem:TIMe?", result)

        ' The reply's commas become colons, matching the hour,min,sec order SetTime sends.
        retVal = result.Replace(",", ":")

        Return retVal

    End Function

    ''' <summary>
    ''' This is used to set DHCP Network settings.
    ''' </summary>
    ''' <param name="DHCP_State">This value is supposed to be on or off</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetDHCPState(ByVal DHCP_State As State)

        If DHCP_State = State.ON Then
            ' A plain Write with no verification; GetDHCPState reads the setting back.
            Write(":SYSTem:COMMunicate:LAN:DHCP ON")
        Else
            Write(":SYSTem:COMMunicate:LAN:DHCP OFF")
        End If


    End Sub

    ''' <summary>
    ''' Returns ON or OFF
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetDHCPState() As State
        Dim result As String = String.Empty

        Query(":SYSTem:COMMunicate:LAN:DHCP?", result)

        ' InStr is case-sensitive here, so only a reply containing upper-case "ON" gives ON.
        ' Everything else, including an empty reply, gives OFF.
        If InStr(result, "ON") > 0 Then
            Return State.ON
        Else
            Return State.OFF
        End If

    End Function

    ''' <summary>
    ''' Returns Static IP 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStaticIP() As String

        Dim result As String = String.Empty
        Dim returnValue As String = String.Empty

        Query(":SYSTem:COMMunicate:LAN:CONFig:CURRent?", result)

        ' Only the first comma field of the current LAN configuration is returned.
        Dim arrResult() As String = Split(result, ",")

        returnValue = arrResult(0)

        Return returnValue

    End Function

    ''' <summary>
    ''' Sets a static LAN configuration
    ''' </summary>
    ''' <param name="IPAddress">Static IP Address to configure.</param>
    ''' <param name="gateway">Gateway address for the LAN connection.</param>
    ''' <param name="subnet">Subnet for the LAN connection.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetStaticLANConfiguration(ByVal IPAddress As String, ByVal gateway As String, ByVal subnet As String)
        ' Each of the three values is wrapped in double quotes and sent as given, with no
        ' validation.
        Write(":SYSTem:COMMunicate:LAN:CONFig " & """" & IPAddress & """" & ",""" & gateway & """,""" & subnet & """")
    End Sub

    ''' <summary>
    ''' Sets DNS Server Number and Address
    ''' </summary>
    ''' <param name="serverNumber"></param>
    ''' <param name="serverIPAddress"></param>
    ''' <remarks>This function is used to set DNS Server number(1 or 2) and address.</remarks>
    Public Overridable Sub SetDNSServerAddress(ByVal serverNumber As String, ByVal serverIPAddress As String)
        ' serverNumber is appended straight to DNSS, so "1" addresses DNSS1 and "2" addresses
        ' DNSS2.
        Write(":SYSTem:COMMunicate:LAN:DNSS" & serverNumber & " " & """" & serverIPAddress & """")
    End Sub

    ''' <summary>
    ''' Gets DNS Server Address
    ''' </summary>
    ''' <param name="serverNumber"></param>
    ''' <returns></returns>
    ''' <remarks>This function is used to get the address of DNS Server number(1 or 2).</remarks>
    Public Overridable Function GetDNSServerAddress(ByVal serverNumber As String) As String
        Dim result As String = String.Empty
        Query(":SYSTem:COMMunicate:LAN:DNSS" & serverNumber & "?", result)
        Return result
    End Function

    ''' <summary>
    ''' Get the GPS related information. The read value is in csv format.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetGPSInfo() As String

        Dim result As String = String.Empty

        ' This is the same query GetGPSLocation sends, without the leading colon; the raw
        ' comma-separated reply is returned unparsed.
        Query("FETCh:GPS?", result)


        Return result

    End Function


    ''' <summary>
    ''' This function is used to get storage Devices
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStorageDevices() As String
        Dim result As String = String.Empty
        Query(":MMEMory:CATalog:MSUSs?", result)
        Return result
    End Function


    ''' <summary>
    ''' This function is used to get storage device's directory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetStorageDeviceDirectory(ByVal directory As String, ByVal device As String) As String
        Dim result As String = String.Empty
        ' Directory and device are each double-quoted. IO_FileExists calls this method to get the
        ' listing it searches.
        Query(":MMEMory:CATalog:DIRectory? " & """" & directory & """,""" & device & """", result)
        Return result
    End Function

    ''' <summary>
    ''' This function is used to save trace on the storage device.
    ''' </summary>
    ''' <param name="label">Trace name.</param>
    ''' <remarks></remarks>
    Public Overridable Sub StoreTraceOnStorageDevice(ByVal label As String, ByVal filePath As String, ByVal device As String)
        ' The label, path and device are each double-quoted and sent with a plain Write.
        Write(":MMEMory:STORe:TRACe """ & label & """,""" & filePath & """,""" & device & """")
    End Sub

    ''' <summary>
    ''' This function is used to delete a directory from storage device.
    ''' </summary>
    ''' <param name="directory"></param>
    ''' <param name="device"></param>
    ''' <remarks></remarks>
    Public Overridable Sub DeleteStorageDevicesDirectory(ByVal directory As String, ByVal device As String)
        Write(":MMEMory:DELete:DIRectory """ & directory & """,""" & device & """")
    End Sub

    ''' <summary>
    ''' This function write data to the specified file.
    ''' </summary>
    ''' <param name="msusDevice"></param>
    ''' <param name="targetFile"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Overridable Sub IO_WriteFile(ByVal msusDevice As String, ByVal targetFile As String, ByVal data As String)
        Dim dataLength As String

        ' The data is sent as a block with a length header. For 11 characters, dataLength is "11",
        ' so the header is "#2" followed by "11", and then the data.
        dataLength = CStr(data.Length)

        WriteOPC(":MMEMory:DATA """ & targetFile & """,""" & msusDevice & """,#" & dataLength.Length & dataLength & data, 60)
    End Sub

    ''' <summary>
    ''' This function is used to delete a file from storage device.
    ''' </summary>
    ''' <param name="file"></param>
    ''' <param name="device"></param>
    ''' <remarks></remarks>
    Public Overridable Sub IO_DeleteFile(ByVal device As String, ByVal file As String)
        WriteOPC(":MMEMory:DELete:File """ & file & """,""" & device & """", 60)
    End Sub

    ''' <summary>
    ''' This function is used to check file existence.
    ''' </summary>
    ''' <param name="device"></param>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IO_FileExists(ByVal device As String, ByVal fileName As String) As Boolean
        Dim parts As String()
        ' Example: "/logs/run/a.txt" splits into "", "logs", "run" and "a.txt". The file part is
        ' "a.txt", and the loop builds "/logs" then "/logs/run". Element 0 is never used, so a
        ' name needs a leading '/' to keep its first folder; "logs/a.txt" searches "/".
        parts = Split(fileName, "/")

        Dim file As String
        file = parts(parts.Length - 1)

        Dim path As String
        path = "/"
        If parts.Length > 1 Then
            Dim i As Integer
            For i = 1 To parts.Length - 2
                path = path.TrimEnd("/"c) & "/" & parts(i)
            Next
        End If

        Dim values As String
        values = GetStorageDeviceDirectory(path, device)

        ' InStr matches anywhere in the listing text, so a listed name that contains the file name
        ' also gives True, such as "data.txt" for "a.txt".
        If InStr(values, file) > 0 Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Returns the current application number: 
    '''   1=Spectrum Analyzer, 
    '''   2=Vector Network Analyzer, 
    '''   3=Power Meter, 
    '''   4 = Cable and Antenna Analyzer,
    '''   19 = Spectral Scan IQ Recorder,
    '''   26 = Micro-Wave VNA,
    '''   29 = LTE,
    '''   39 = TD-LTE,
    '''   41 = S-LTE,
    '''   50 = CPRI,
    '''   52 = OBSAI
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCurrentApplicationNumber() As Integer
        Dim returnStr As String
        ' In SimulationMode the version constant is returned, converted to Integer. Otherwise the
        ' reply is converted implicitly, so non-numeric text throws InvalidCastException.
        If Me.SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        returnStr = String.Empty
        Query(":INST:NSEL?", returnStr)
        Return returnStr

    End Function

    ''' <summary>
    ''' Returns the current application name, 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCurrentApplicationName() As String
        Dim returnStr As String
        If Me.SimulationMode Then
            ' The constant is converted to String, which gives the enum's number rather than its
            ' name.
            Return SIMULATION_DEFAULT_APPLICATION
        End If

        returnStr = String.Empty
        Query(":INST?", returnStr)
        ' Chr(34) is the double quote, so a quoted reply comes back without its quotes.
        ' SelectMode_OM compares the result with "NONE".
        returnStr = Replace(returnStr, Chr(34), "")
        returnStr = returnStr.Trim
        Return returnStr

    End Function

    ''' <summary>
    ''' The method writes the application name with 1 or 0, then sleeps KHZ milliseconds. SelectMode
    ''' and SelectMode_OM call it with State.OFF on the name just read, before selecting a new
    ''' number.
    ''' </summary>
    Private Sub SetCurrentApplicationName(ByVal currentApplication As String, ByVal state As State)


        If state = State.ON Then

            Write(":INSTrument:APPLication:STATe " & currentApplication.ToString() & ",1")

        Else

            Write(":INSTrument:APPLication:STATe " & currentApplication.ToString() & ",0")

        End If

        System.Threading.Thread.Sleep(KHZ)

    End Sub

    ''' <summary>
    ''' Used for selecting the mode. This sets the Analyzer for the mode of choice
    ''' </summary>
    ''' <param name="appNumber"> 
    '''   1=Spectrum Analyzer, 
    '''   2=Vector Network Analyzer, 
    '''   4=Cable and Antenna Analyzer,
    '''   19 = Spectral Scan IQ Recorder,
    '''   26 = Micro-Wave VNA - 37977A-049
    '''   29 = LTE - MT8721B-029
    '''   39 = TD-LTE,
    '''   49=CPRI, 
    '''   52=OBSAI
    ''' </param>
    ''' <param name="waitTimeInSec"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 10)
        Dim SCPICommand As String
        Dim CurrentApp As String
        ' The order matters: switch the running application off, fetch the identity if ModelNumber
        ' is still empty, then write the new number. appNumber is joined with &, so its numeric
        ' value is sent, e.g. ApplicationNumber.VNA gives "INSTrument:NSELect 2".
        CurrentApp = GetCurrentApplicationName()
        SetCurrentApplicationName(CurrentApp, State.OFF)
        SCPICommand = "INSTrument:NSELect"
        If String.IsNullOrEmpty(ModelNumber) Then
            Dim response As String = String.Empty
            IdentityQuery(response)
        End If
        Write(SCPICommand & " " & appNumber)
        ' The wait is waitTimeInSec multiplied by KHZ. After validation, a further fixed 5000 ms
        ' sleep follows, so each call blocks for both periods plus the pause in
        ' SetCurrentApplicationName.
        System.Threading.Thread.Sleep(waitTimeInSec * KHZ)
        ValidateQueryResponse(SCPICommand, appNumber, "Switch Mode to " + appNumber.ToString())
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
        ' -1 matches no ApplicationNumber, which forces at least one read. Each pass runs two
        ' retry loops: the first reads the current number, and the second calls SelectMode when it
        ' differs. On an exception a Retry/Cancel box appears. Cancel rethrows, while Retry closes
        ' the session if open and reopens it through the base OpenSession. The loop only exits
        ' once the instrument reports appNumber or the user cancels.
        Dim currentAppNumber = -1
        While currentAppNumber <> appNumber
            Dim responseSel As MsgBoxResult = MsgBoxResult.Retry
            While responseSel = MsgBoxResult.Retry
                Try
                    currentAppNumber = Me.GetCurrentApplicationNumber()
                    responseSel = MsgBoxResult.Ok
                Catch ex As Exception
                    responseSel = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If responseSel = MsgBoxResult.Cancel Then
                        Throw ex
                    End If
                End Try
                If responseSel = MsgBoxResult.Retry Then
                    If Me.IsSessionOpen Then
                        Me.CloseSession()
                    End If
                    MyBase.OpenSession(60000, False, True, True)
                End If
            End While


            If currentAppNumber <> appNumber Then
                responseSel = MsgBoxResult.Retry
                While responseSel = MsgBoxResult.Retry
                    Try
                        Me.SelectMode(appNumber, waitTimeInSec)
                        responseSel = MsgBoxResult.Ok
                    Catch ex As Exception
                        responseSel = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If responseSel = MsgBoxResult.Cancel Then
                            Throw ex
                        End If
                    End Try
                    If responseSel = MsgBoxResult.Retry Then
                        If Me.IsSessionOpen Then
                            Me.CloseSession()
                        End If
                        MyBase.OpenSession(60000, False, True, True)
                    End If
                End While
            End If
        End While
        ' After the number matches, one more KHZ-millisecond sleep follows before returning.
        System.Threading.Thread.Sleep(KHZ)
    End Sub

    Public Overridable Sub LockModelForService(ByVal lockState As State)
        ' The lock state goes out as a trailing 1 or 0 after the fixed quoted argument, with no
        ' read-back.
        Dim SCPICommand As String = ":DEBug:SYSTem:LOCK '<SERVICE_PASSWORD>',"
        If (lockState = State.ON) Then
            Write(SCPICommand & "1")
        Else
            Write(SCPICommand & "0")
        End If
    End Sub

    Public Overridable Function GetFailCountersDict() As Dictionary(Of String, Integer)
        Dim response As String = String.Empty
        Query(":DIAGnostic:COUNters?", response)
        ' The '=' signs become commas so keys and values alternate in a single split. "TX=3,RX=0"
        ' becomes "TX,3,RX,0", giving TX→3 and RX→0.
        response = response.Replace("=", ",")
        Dim countersDictionary As New Dictionary(Of String, Integer)
        Dim isKey As Boolean = True
        Dim key As String = String.Empty
        For Each value As String In Split(response, ",")
            If isKey Then
                key = value
            Else
                If Not countersDictionary.ContainsKey(key) Then
                    ' The String value is converted implicitly to Integer when added, so a
                    ' non-numeric count throws InvalidCastException. A repeated key throws
                    ' InstrumentException, and a trailing key with no value is dropped.
                    countersDictionary.Add(key, value)
                Else
                    Throw New InstrumentException("Error Counter Dictionary contains key: " & key)
                End If
            End If
            isKey = Not isKey
        Next

        Return countersDictionary
    End Function


    ''' <summary>
    ''' Setting Factory Cal state to ON will restore factory calibration data
    ''' that was previously stored to the EEPROM.  Setting he state to OFF
    ''' restores the cal data that was stored to the Flash.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFactoryCalState(ByVal state As State)
        If (state = State.ON) Then
            ' The write is not read back; GetFactoryCalState queries the same setting and accepts
            ' only "1" or "0".
            WriteOPC(":SENS:CORR:FACT:STAT 1", 60)
        Else
            WriteOPC(":SENS:CORR:FACT:STAT 0", 60)
        End If
    End Sub

    ''' <summary>
    ''' Sets the reference oscillator output state.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetReferenceOutputState(ByVal state As State)
        If (state = state.ON) Then
            WriteOPC(":OUTPut:ROSCillator:STATe 1", 60)
        Else
            WriteOPC(":OUTPut:ROSCillator:STATe 0", 60)
        End If
    End Sub

    Public Overridable Function GetReferenceOutputState() As State
        Dim response As String = String.Empty

        Query(":OUTPut:ROSCillator:STATe?", response)

        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (Get reference output state: " + response.ToString() + ").")
        End If
    End Function

    Public Overridable Function GetFactoryCalState() As State
        Dim response As String = String.Empty

        Query(":SENS:CORR:FACT:STAT?", response)

        If (response = "1") Then
            Return State.ON
        ElseIf (response = "0") Then
            Return State.OFF
        Else
            Throw New InstrumentException("Unexpected response from DUT (Get Factory Calibration state: " + response.ToString() + ").")
        End If
    End Function

    Public Overridable Sub SaveFactoryCalToEEProm()
        ' This always addresses SENSe1; ClearFactoryCalFromEEProm sends SENSe with no number.
        WriteOPC(":SENSe1:CORRection:FACTory:STORe", 60)
    End Sub

    Public Overridable Sub RestoreFactoryCalFromEEProm()
        WriteOPC(":SENSe1:CORRection:FACTory:RESTore", 60)
    End Sub
    Public Overridable Sub ClearFactoryCalFromEEProm()
        WriteOPC(":SENSe:CORRection:FACTory:CLEar", 60)
    End Sub

    ''' <summary>
    ''' Get External SN returns the external serial number assigned to this analyzer.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetExternalSN() As String
        Dim result As String = String.Empty

        Query(":DEBug:SYSTem:EXTSerial?", result)

        ' The reply is trimmed of leading and trailing spaces before it is returned.
        Return Trim(result)

    End Function

    ''' <summary>
    ''' Get MAC address converts the MAC address into the standard 12 hex character
    ''' id used to identify individual network interfaces. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetMACAddress() As String
        Dim result As String = String.Empty
        Query(":SYSTem:MACaddress?", result)
        Dim macAddress As String = String.Empty
        Dim index As Integer = 0
        ' The reply must be colon-separated and at least 17 characters long. Pairs are taken at
        ' indexes 0, 3, 6, 9, 12 and 15, so "00:1a:2b:3c:4d:5e" becomes "001A2B3C4D5E". A shorter
        ' reply makes Substring throw ArgumentOutOfRangeException.
        Do
            macAddress = macAddress & result.Substring(index, 2)
            index = index + 3 '2 digits followed by a colon
        Loop While index <= 15
        Return UCase(macAddress)
    End Function

    Public Overrides Function GetOptions() As String
        Dim response As String = String.Empty
        Query(":SYSTem:OPTions?", response)
        Return response
    End Function

    Public Overridable Sub RebootAsFactoryDefault()
        ' A plain Write with no wait or read-back; MasterReset follows the same pattern.
        Write(":SYSTem:DEFault:RESet:FACTory")
    End Sub

    Public Overridable Sub MasterReset()
        Write(":SYSTem:DEFault:RESet:MASTer")
    End Sub

    ''' <summary>
    ''' Returns the model name.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetModelNumber() As String

        Dim returnStr As String

        returnStr = String.Empty
        Query(":DEBug:SYSTem:MODel?", returnStr)
        Return returnStr.Trim()

    End Function


    ''' <summary>
    ''' The digit after '#' gives the width of the length field, and that many digits give the
    ''' count, e.g. "#3012" declares 12. If the width digit is 0, a message box appears and an empty
    ''' string is returned. Otherwise the header is removed and further Reads are appended until the
    ''' UTF-8 byte count of the collected text reaches the declared length. The result has no
    ''' header.
    ''' </summary>
    Public Overridable Function GetBlockResponse(ByVal SCPI As String) As String
        Dim Second_Byte As Integer
        Dim temp As String = ""
        Dim blockString As String = ""
        Try
            Write(SCPI)
            Read(temp)
            Second_Byte = temp.Substring(1, 1)
            If Second_Byte = 0 Then
                MsgBox("No data is returned from the SCPI command" & SCPI & ". Please check DUT connections.", MsgBoxStyle.Information, "Get Block Response")
                Exit Try
            End If
            Dim BytesContained As Integer
            Dim blockSizeRemaining As Integer
            Dim tempBytes() As Byte = New Byte() {}
            BytesContained = temp.Substring(2, Second_Byte)
            blockString = temp.Remove(0, Second_Byte + 2)
            If blockString <> "" Then
                tempBytes = System.Text.Encoding.UTF8.GetBytes(blockString)
            End If

            ' UBound of an empty array is -1, so an empty payload counts as 0. The count uses
            ' UTF-8 bytes rather than characters.
            blockSizeRemaining = BytesContained - (UBound(tempBytes) + 1)
            While blockSizeRemaining > 0
                If blockString = "" Then
                    temp = ""
                End If
                Read(temp)
                tempBytes = System.Text.Encoding.UTF8.GetBytes(temp)
                blockSizeRemaining = blockSizeRemaining - (UBound(tempBytes) + 1)
                blockString = blockString + temp
            End While

        Catch ex As Exception
            ' Any failure, such as a non-numeric header, is wrapped in InstrumentException; the
            ' message-box path returns instead of throwing.
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        Return blockString
    End Function

    Public Overridable Function GetVNAuWModuleID() As String
        Dim result As String = String.Empty
        Query(":DEBug:VNA:UWModule:IDENtity?", result)
        Return result.Trim()
    End Function

    Public Overridable Sub SetVNAuWModuleID(ByVal idString As String)
        ' idString is appended unquoted, unlike the storage commands, which quote their text;
        ' SetVNAuWModuleSN does the same with the serial.
        Dim SCPICommand As String = ":DEBug:VNA:UWModule:IDENtity " & idString
        Write(SCPICommand)
    End Sub

    Public Overridable Function GetVNAuWModuleRev() As String
        Dim result As String = String.Empty
        Query(":DEBug:VNA:UWModule:REVision?", result)
        Return result.Trim()
    End Function

    Public Overridable Function GetVNAuWModuleSN() As String
        Dim result As String = String.Empty
        Query(":DEBug:VNA:UWModule:SERial?", result)
        Return result.Trim()
    End Function

    Public Overridable Sub SetVNAuWModuleSN(ByVal serial As String)
        Dim SCPICommand As String = ":DEBug:VNA:UWModule:SERial " & serial
        Write(SCPICommand)
    End Sub

    ''' <summary>
    ''' The JSON must be an object. An array or other value fails the DirectCast, and any failure
    ''' becomes InstrumentException with the full exception text in the message.
    ''' </summary>
    Public Function DecodeJsonString(ByVal jsonData As String) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)
        Try
            Dim ser As New JavaScriptSerializer
            result = DirectCast(ser.DeserializeObject(jsonData), Dictionary(Of String, Object))
        Catch ex As Exception
            Throw New InstrumentException("Failed to decode JSON string to dictionary :: " & ex.ToString())
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same retry structure as VerifyAndSelectMode, but it calls SelectMode_OM and passes sRetMsg
    ''' through, so afterwards sRetMsg holds the text from the last SelectMode_OM call.
    ''' waitTimeInSec defaults to 60 here, while SelectMode_OM defaults to 10.
    ''' </summary>
    Public Sub VerifyAndSelectMode_OM(ByVal appNumber As ApplicationNumber, ByRef sRetMsg As String, Optional ByVal loopCounter As Integer = 10, Optional ByVal waitTimeInSec As Integer = 60)
        Dim currentAppNumber = -1
        While currentAppNumber <> appNumber
            Dim responseSel As MsgBoxResult = MsgBoxResult.Retry
            While responseSel = MsgBoxResult.Retry
                Try
                    currentAppNumber = Me.GetCurrentApplicationNumber()
                    responseSel = MsgBoxResult.Ok
                Catch ex As Exception
                    responseSel = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If responseSel = MsgBoxResult.Cancel Then
                        Throw ex
                    End If
                End Try
                If responseSel = MsgBoxResult.Retry Then
                    If Me.IsSessionOpen Then
                        Me.CloseSession()
                    End If
                    MyBase.OpenSession(60000, False, True, True)
                End If
            End While


            If currentAppNumber <> appNumber Then
                responseSel = MsgBoxResult.Retry
                While responseSel = MsgBoxResult.Retry
                    Try
                        Me.SelectMode_OM(appNumber, sRetMsg, loopCounter, waitTimeInSec)
                        responseSel = MsgBoxResult.Ok
                    Catch ex As Exception
                        responseSel = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If responseSel = MsgBoxResult.Cancel Then
                            Throw ex
                        End If
                    End Try
                    If responseSel = MsgBoxResult.Retry Then
                        If Me.IsSessionOpen Then
                            Me.CloseSession()
                        End If
                        MyBase.OpenSession(60000, False, True, True)
                    End If
                End While
            End If
        End While
        System.Threading.Thread.Sleep(KHZ)
    End Sub

    Public Overridable Sub SelectMode_OM(ByVal appNumber As ApplicationNumber, ByRef sRetMsg As String, Optional ByVal loopCounter As Integer = 10, Optional ByVal waitTimeInSec As Integer = 10)
        Dim CurrentApp As String
        CurrentApp = GetCurrentApplicationName()
        SetCurrentApplicationName(CurrentApp, State.OFF)
        ' The loop polls once per KHZ-millisecond sleep until the name reads exactly "NONE" or
        ' loopCounter reaches 0. With the default 10, it gives up after ten sleeps and goes on
        ' selecting anyway. The remaining count is reported in sRetMsg, where 0 means every
        ' allowed sleep was used.
        While Not (GetCurrentApplicationName() = "NONE") And loopCounter > 0
            System.Threading.Thread.Sleep(KHZ)
            loopCounter = loopCounter - 1
        End While
        CurrentApp = GetCurrentApplicationName()
        sRetMsg = "Check App Name after app state off : " & CurrentApp & "Loop Counter number : " & loopCounter.ToString()
        Dim SCPICommand As String = "INSTrument:NSELect"
        If String.IsNullOrEmpty(ModelNumber) Then
            Dim response As String = String.Empty
            IdentityQuery(response)
        End If
        ' From here the steps match SelectMode: identity only if needed, the numeric write, the
        ' scaled wait, validation, then a fixed 5000 ms sleep.
        Write(SCPICommand & " " & appNumber)
        System.Threading.Thread.Sleep(waitTimeInSec * KHZ)
        ValidateQueryResponse(SCPICommand, appNumber, "Switch Mode to " + appNumber.ToString())
        System.Threading.Thread.Sleep(5000)
    End Sub

#End Region

End Class
