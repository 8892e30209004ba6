' Drives a handheld network analyzer through the command session inherited from
' VectorNetworkAnalyzer_Base. Nearly every member builds a command string, sends it with Write,
' WriteOPC or Query, and turns the reply into an enum, number, structure or list. Bulk replies
' come as IEEE 488.2 definite-length blocks ('#', one digit giving the count of length digits, the
' length, then the payload). The trace, group-delay, file and correction readers strip that
' header, and where the first read comes up short they keep reading until the declared length has
' arrived. Complex pairs become log magnitude and phase through shared helpers, and packed
' firmware numbers are rendered by FormatVersion. When SimulationMode is on, the identity,
' version, application and trace paths return fixed or random values without any I/O; many setters
' end with fixed sleeps, and some confirm the setting by reading it back through
' ValidateQueryResponse.
Imports System.Drawing

<System.Serializable()> _
Public Class Rendalor_HandHeld_SH
    Inherits VectorNetworkAnalyzer_Base

#Region "Constants"
    ''' <summary>
    ''' Returned by IdentityQuery in place of an instrument reply while SimulationMode is on, so no
    ''' I/O happens for the identity query in that mode.
    ''' </summary>
    Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MT8222B,12345678,V0.00"
    ''' <summary>
    ''' Version text returned without a query by GetApplicationVersion, GetPackageVersion,
    ''' GetDeviceInfo and GetDeviceInfoSonic while SimulationMode is on.
    ''' </summary>
    Const SIMULATION_DEFAULT_VERSION As String = "0.00"
    ''' <summary>
    ''' Application reported in simulation: GetCurrentApplicationNumber returns its integer value 2,
    ''' and GetCurrentApplicationName returns its name, VNA.
    ''' </summary>
    Const SIMULATION_DEFAULT_APPLICATION As Rendalor_HandHeld_SH.ApplicationNumber = Rendalor_HandHeld_SH.ApplicationNumber.VNA

    ''' <summary>
    ''' Digit weights FormatVersion uses to unpack a version number. A value above
    ''' TEST_VERSION_OFFSET marks a test build and has that offset removed. Whole millions give the
    ''' major number, the next two digits (ten-thousands) give the minor number, and the last four
    ''' digits give the revision.
    ''' </summary>
    Const TEST_VERSION_OFFSET As Integer = 100000000
    Const MAJOR_VERSION_OFFSET As Integer = 1000000
    Const MINOR_VERSION_OFFSET As Integer = 10000
    ''' <summary>
    ''' Largest byte count IO_GetFile asks for in one BASe:FILe:GET request. A file is fetched as
    ''' whole chunks of this size plus one final request for the remainder.
    ''' </summary>
    Const MAX_DATA_TRANSFER_SIZE As Long = 524287
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Both constructors only forward to the base class, which keeps the interface type and address
    ''' or the resource name; this class adds no construction state.
    ''' </summary>
    Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub
    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region

#Region "Enums"
    ''' <summary>
    ''' GetCalibrationCorrectionData sends these names verbatim after :CORRection:DATA?, so each
    ''' name must match the instrument's error-term mnemonic exactly.
    ''' </summary>
    Public Enum ErrorTerm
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
    ''' SetTraceMathOperation sends the member name as typed. The mixed case follows the SCPI
    ''' convention where the upper-case part is the accepted short form.
    ''' </summary>
    Public Enum TraceMathOperation
        NORMal
        ADD
        SUBtract
        MULTiply
        DIVide
    End Enum

    Public Enum LimitType
        UPPer
        LOWer
    End Enum

    ''' <summary>
    ''' Never sent by name. DisplayTypeToSCPI maps each member to a long-form keyword, and
    ''' GetTraceFormat maps the instrument's four-character replies back. A new member therefore
    ''' needs a case in both methods.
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
    End Enum

    ''' <summary>
    ''' SetTraceLayout sends the name and GetTraceLayout parses the reply back with Enum.Parse, so
    ''' the names must equal the instrument keywords character for character.
    ''' </summary>
    Public Enum DisplayLayout
        SING
        DUAL
        TRI
        QUAD
    End Enum

    ''' <summary>
    ''' SelectDomain sends the member name, so renaming a member changes the command sent.
    ''' </summary>
    Public Enum DomainType
        FREQuency
        TIME
        DISTance
        FGT
    End Enum

    ''' <summary>
    ''' SelectMode sends the integer value, and VerifyAndSelectMode compares it with the number the
    ''' instrument reports, so explicit values must keep the instrument's numbering. A member
    ''' without a value follows the previous member by one: WCDMA is 5, CH_SCAN follows IA=14 as 15,
    ''' and CWSG follows DVBTH_SFN=21 as 22.
    ''' </summary>
    Public Enum ApplicationNumber
        BASE
        SPA
        VNA
        ISDB_T
        T1
        T3 = 4
        WCDMA
        POWER_METER
        CDMA
        GSM_ANALYZER
        EVDO
        USB_PM
        E1
        DVB_TH
        IA = 14
        CH_SCAN
        ISDBT_SFN
        SCOPE
        WIMAX
        WIMAX_MOBILE
        DVBTH_SFN = 21
        CWSG
        TDSCDMA
        VNA_DIET
        VSG
        MWVNA
        TRANSMIT_MODE
        LTE = 29
        P25 = 37
        NXDN = 38
        TDLTE = 39
        OTDR = 40
        DMR = 41
        PTC = 42
        NBFM = 43
        P25_2 = 44
        TETRA = 45
        PIMDTP = 46
        CPRI = 49
        DPMR = 50
        OBSAI = 52
        PTCACSES = 54
        POWER_MONITOR = 101
        VECTOR_VOLT_METER = 102
    End Enum

    ''' <summary>
    ''' GetDeviceInfo sends the numeric value and picks its reply formatting by member. Values run
    ''' from 0 through 18 (DEV_MWVNA_DSP_FPGA), then restart at 23 with DEV_BER_SN and continue by
    ''' one from there.
    ''' </summary>
    Public Enum DeviceID
        DEV_CPU_FPGA_VERSION
        DEV_CLK_VERSION
        DEV_DEC_VERSION
        DEV_BOARD_ID
        DEV_MEZZ_BOARD_ID
        DEV_MEZZ_FPGA_VERSION
        DEV_SPA_SN
        DEV_SPA_FPGA
        DEV_DSP_FPGA
        DEV_VNA_SN
        DEV_TG_SN
        DEV_TG_FPGA
        DEV_SPA_ID
        DEV_VNA_ID
        DEV_VSG_ID
        DEV_MWVNA_ID
        DEV_MWVNA_SN
        DEV_MWVNA_FPGA
        DEV_MWVNA_DSP_FPGA
        DEV_BER_SN = 23
        DEV_BER_BOARD_ID
        DEV_TG_ANALOG_ID
        DEV_SPA_DIGITAL_ID
        DEV_TG_DIGITAL_ID
        DEV_PIM_FPGA
        DEV_KEYPAD_FPGA
        DEV_KEYPAD_ID
        DEV_CPRI_ID
    End Enum

    ''' <summary>
    ''' Sparse numbering used by GetDeviceInfoSonic. DEV_VNA_SN (9) and DEV_VNA_ID (13) carry the
    ''' same values as the matching DeviceID members, and the members after DEV_BSP_VERSION (19) run
    ''' from 20 to 24.
    ''' </summary>
    Public Enum DeviceIDSonic
        DEV_CPU_FPGA_VERSION
        DEV_VNA_SN = 9
        DEV_VNA_ID = 13
        DEV_BSP_VERSION = 19
        DEV_APP_VERSION
        DEV_OPT_BOARD_ID
        DEV_OPT_BOARD_SN
        DEV_KEYPAD_ID
        DEV_KEYPAD_FPGA
    End Enum

    ''' <summary>
    ''' SetSweepType removes the leading underscore before sending, so the instrument receives
    ''' SINGle or CONTinuous.
    ''' </summary>
    Public Enum SweepType
        _SINGle
        _CONTinuous
    End Enum

    ''' <summary>
    ''' Each value is the bandwidth in hertz, and SetIFBW(IFBandwidth) sends CInt of the member, so
    ''' _1kHz goes out as 1000. The leading underscore is there because a VB identifier cannot begin
    ''' with a digit.
    ''' </summary>
    Public Enum IFBandwidth
        _10Hz = 10
        _20Hz = 20
        _50Hz = 50
        _100Hz = 100
        _200Hz = 200
        _500Hz = 500
        _1kHz = 1000
        _2kHz = 2000
        _5kHz = 5000
        _10kHz = 10000
        _20kHz = 20000
        _50kHz = 50000
        _100kHz = 100000
    End Enum

    Public Enum IFBandwidthState
        NORMAL = 1
        BW_7MHz = 2
        BW_10MHz = 3
        BW_16MHz = 4
        BW_32MHz = 5
    End Enum

    ''' <summary>
    ''' SetFormatReadingDataMultiplier sends the name without its underscore, either 1 or 1M.
    ''' GetTraceData divides every value by 1,000,000 when it is told the data uses _1M.
    ''' </summary>
    Public Enum DataMultiplier
        _1
        _1M
    End Enum

    Public Enum DistanceUnit
        FEET
        METers
    End Enum

    ''' <summary>
    ''' SetMathDisplay sends the member name.
    ''' </summary>
    Public Enum DisplayOperationType
        TRAC
        MEM
        BOTH
    End Enum

    Public Enum ADCStatus
        ADC_V_NORMAL = 0
        ADV_V_LOW = 1
        ADV_V_HIGH = 2
        ADV_V_UNKNOWN = 3
    End Enum

    Public Enum VNACalibrationCorrectionType
        STANDARD
        FLEX
    End Enum

    ''' <summary>
    ''' Bit flags parsed by GetCalibrationState. A reply of 9 becomes S11 Or S22, 5 becomes S11 Or
    ''' S21, and 0 becomes NONE.
    ''' </summary>
    <Flags()> _
    Public Enum CalibrationState As Integer
        NONE = 0
        S11 = 1 'Bit 0
        S12 = 2 'Bit 1
        S21 = 4 'Bit 2
        S22 = 8 'Bit 3
    End Enum

    ''' <summary>
    ''' GetCalibrationStepStatus() converts the numeric reply by value, so 0 is NONE and 4 is
    ''' COMPLETED.
    ''' </summary>
    Public Enum CalibrationStepStatus
        NONE
        STARTED
        ABORTED
        CALCULATING
        COMPLETED
    End Enum

    ''' <summary>
    ''' VNASelfTest uses this enum three ways. POWERON and EXTENDED get a command suffix, EXTENDED
    ''' gets a longer wait, and EXTENDED plus every member from P25 onward get a follow-up result
    ''' query.
    ''' </summary>
    Public Enum VNASelfTestType
        NORMAL
        POWERON
        EXTENDED
        P25
        NXDN
        DMR
        PTC
        NBFM
        TETRA
        DPMR
        PTCACSES
    End Enum

    ''' <summary>
    ''' SetRFImmunity sends the integer value, so High goes out as 0 and Normal as 1.
    ''' </summary>
    Public Enum RFImmunity
        High
        Normal
    End Enum

    Public Enum ModelNumberEnum
        MS2721A
        MS8911A
        DEBUG_MODEL
        MS2024A
        MS2026A
        MT8220A
        MT8222A
        MS2034A
        MS2036A
        MS2717A
        MP1026A
        MS2721B
        MS8911B
        MS2723B
        MS2724B
        MS2718B
        MS2719B
        MS2717B
        MT8220A_SM6306
        S331E = 20
        S332E
        S361E
        S362E
        MS2712E
        MS2713E
        MT8212E
        MT8222B
        MP1026B
        MS2028A
        MS2038C
        MT8213E = 33
        MT8221B
        MS2026B
        MS2723C
        MS2724C
        MS2725C
        MS2726C
        MS2722C = 41
        MS2026C
        MS2028C
        MS2036C
        MS2024B
        MS2034B
        MS2025B
        MS2035B
        S412E = 51
        MS2711E
        MW82119A = 54
        MS2720T
        MW82119B = 57
        S331L = 100
    End Enum

    ''' <summary>
    ''' SetPowerLevel sends the member name, such as HIGH_MEDIUM, and not its number.
    ''' </summary>
    Public Enum SourcePowerState
        LOW
        HIGH
        MAX = 2
        HIGH_MEDIUM = 3
        MAX_MEDIUM = 4
        QFACTOR_MEDIUM = 5
    End Enum

    ''' <summary>
    ''' SetLEDPowerState removes the underscore and sends OFF, ON or INT.
    ''' </summary>
    Public Enum PowerLEDState
        _OFF
        _ON
        _INT
    End Enum

    ''' <summary>
    ''' SetLEDChargeColor sends the member name.
    ''' </summary>
    Public Enum ChargeLEDColor
        OFF
        YELLOW
        GREEN
    End Enum

    ''' <summary>
    ''' SetConnectorType sends these names. The two 7/16 members carry an underscore only because an
    ''' identifier cannot start with a digit, so SetConnectorType spells those two out without it.
    ''' </summary>
    Public Enum CoaxConnector
        NMale
        NFEMale
        KMALe
        KFEMALe
        _716Male
        _716Female
        TNCMale
        TNCFemale
        SMAMale
        SMAFemale
        USR1
        USR2
        USR3
        USR4
    End Enum

    ''' <summary>
    ''' SetConnectorType(Integer, WaveguideConnector) sends these names unchanged.
    ''' </summary>
    Public Enum WaveguideConnector
        WG11
        WG12
        WG13
        WG14
        WG15
        WG16
        WG17
        WG18
        WG20
        USR1
        USR2
        USR3
        USR4
    End Enum

    ''' <summary>
    ''' SetCalibrationLineType sends COAX or WGUide by name.
    ''' </summary>
    Public Enum CalibrationLineType
        COAX
        WGUide
    End Enum

    ''' <summary>
    ''' Every caller drops the first character, so _ISOLation goes out as ISOLation.
    ''' PerformDiagnosticInstaCalStep does the same thing with Mid.
    ''' </summary>
    Public Enum CalibrationSteps
        _OPEN
        _SHORT
        _SHORT1
        _SHORT2
        _SHORT3
        _LOAD
        _THRU
        _ISOLation
        _INITialize
        _ALL
    End Enum
    Public Enum ExternalReferenceSource
        OFF
        _10MHz
    End Enum
    ''' <summary>
    ''' The group-delay scale setters append the unit straight after the number with no space, so
    ''' 2.5 with ns becomes 2.5ns.
    ''' </summary>
    Public Enum GroupDelayUnit
        s
        ms
        us
        ns
        ps
    End Enum
    Public Enum Color
        CLEAR
        RED
        GREEN
        GRAY
    End Enum
    ''' <summary>
    ''' SetTriggerType sends the member name.
    ''' </summary>
    Public Enum TriggerType
        IMMediate
        EXTernal
        VIDeo
    End Enum

    ''' <summary>
    ''' SetMeasurementType sends each name as is, except TwoPortGain, which becomes 2Gain because an
    ''' identifier cannot start with a digit.
    ''' </summary>
    Public Enum MeasurementType
        RLFReq
        SWRFreq
        RLDTf
        LMAG
        PHASe
        TwoPortGain
    End Enum

    Public Enum StorageLocation
        INTernal
        USB
    End Enum
    ''' <summary>
    ''' Names are never sent. SetCalibrationType maps each member to its own four-character keyword.
    ''' </summary>
    Public Enum MWVNACalibrationType
        FULL_2_PORT
        FULL_S11_PORT1
        FULL_S22_PORT2
        FULL_S11_S22
        S21_TRANSMISSION_PATH
        S12_TRANSMISSION_PATH
        S21_S12_TRANSMISSION_PATH
        S11_REFLECTION_PATH
        S22_REFLECTION_PATH
        S11_S22_REFLECTION_PATH
        S11_S21_FORWARD_PATH
        S22_S12_REVERSE_PATH
    End Enum
    ''' <summary>
    ''' Raw key codes that SendKeyPress sends as numbers. Most keys have separate up and down codes,
    ''' and the values are not in key order, so each code has to be taken from the table as written.
    ''' </summary>
    Public Enum KeyPressEnum
        HARD_KEY_1_UP = 76
        HARD_KEY_2_UP = 75
        HARD_KEY_3_UP = 74
        HARD_KEY_4_UP = 73
        HARD_KEY_5_UP = 72
        HARD_KEY_6_UP = 255
        HARD_KEY_1_DOWN = 68
        HARD_KEY_2_DOWN = 67
        HARD_KEY_3_DOWN = 66
        HARD_KEY_4_DOWN = 65
        HARD_KEY_5_DOWN = 64
        HARD_KEY_6_DOWN = 254
        SOFT_KEY_1_UP = 9
        SOFT_KEY_2_UP = 10
        SOFT_KEY_3_UP = 42
        SOFT_KEY_4_UP = 41
        SOFT_KEY_5_UP = 44
        SOFT_KEY_6_UP = 40
        SOFT_KEY_7_UP = 30
        SOFT_KEY_8_UP = 62
        SOFT_KEY_1_DOWN = 1
        SOFT_KEY_2_DOWN = 2
        SOFT_KEY_3_DOWN = 34
        SOFT_KEY_4_DOWN = 33
        SOFT_KEY_5_DOWN = 36
        SOFT_KEY_6_DOWN = 32
        SOFT_KEY_7_DOWN = 22
        SOFT_KEY_8_DOWN = 54
        NUMERIC_KEY_0_UP = 56
        NUMERIC_KEY_1_UP = 57
        NUMERIC_KEY_2_UP = 61
        NUMERIC_KEY_3_UP = 58
        NUMERIC_KEY_4_UP = 29
        NUMERIC_KEY_5_UP = 27
        NUMERIC_KEY_6_UP = 26
        NUMERIC_KEY_7_UP = 25
        NUMERIC_KEY_8_UP = 28
        NUMERIC_KEY_9_UP = 24
        NUMERIC_KEY_SIGN_UP = 45
        NUMERIC_KEY_DECIMAL_UP = 60
        NUMERIC_KEY_0_DOWN = 48
        NUMERIC_KEY_1_DOWN = 49
        NUMERIC_KEY_2_DOWN = 53
        NUMERIC_KEY_3_DOWN = 50
        NUMERIC_KEY_4_DOWN = 21
        NUMERIC_KEY_5_DOWN = 19
        NUMERIC_KEY_6_DOWN = 18
        NUMERIC_KEY_7_DOWN = 17
        NUMERIC_KEY_8_DOWN = 20
        NUMERIC_KEY_9_DOWN = 16
        NUMERIC_KEY_SIGN_DOWN = 37
        NUMERIC_KEY_DECIMAL_DOWN = 52
        ESCAPE_KEY_UP = 8
        ESCAPE_KEY_DOWN = 0
        BACK_KEY_UP = 46
        BACK_KEY_DOWN = 38
        SHIFT_KEY_UP = 43
        SHIFT_KEY_DOWN = 35
        ENTER_KEY_UP = 59
        ENTER_KEY_DOWN = 51
        UP_KEY_UP = 14
        UP_KEY_DOWN = 6
        DOWN_KEY_UP = 13
        DOWN_KEY_DOWN = 5
        LEFT_KEY_UP = 11
        LEFT_KEY_DOWN = 3
        RIGHT_KEY_UP = 12
        RIGHT_KEY_DOWN = 4
        TWIDDLE_ENTER_KEY_UP = 95
        TWIDDLE_ENTER_KEY_DOWN = 87
        DEBUG_MODE_KEY = 160
        SERVICE_MODE_KEY = 161
        MENU_KEY_UP = 77
        MENU_KEY_DOWN = 69
    End Enum
    ''' <summary>
    ''' SetBiasTeeState sends OFF, EXTernal or INTernal by name.
    ''' </summary>
    Public Enum BiasTeeState
        OFF
        EXTernal
        INTernal
    End Enum
    ''' <summary>
    ''' Sent and read back as the integer value, so V3_3 is 0 and V5_0 is 1.
    ''' </summary>
    Public Enum GPSBiasTeeVoltage
        V3_3
        V5_0
    End Enum

    ''' <summary>
    ''' SetCalKitCalCoeficient removes every underscore, so _C0 goes out as C0 and _OPEN as OPEN.
    ''' </summary>
    Public Enum CalCoeffientType
        _C0
        _C1
        _C2
        _C3
        _OPEN
        _SHORT
    End Enum

    ''' <summary>
    ''' SetSweepResolutionMode sends the name on the same command that SetSweepResolution uses for a
    ''' point count.
    ''' </summary>
    Public Enum SweepResolutionMode
        Low
        Mid
        High
    End Enum

    ''' <summary>
    ''' SetPowerMonitorUnit sends the member name.
    ''' </summary>
    Public Enum PowerMonitorUnit
        DBM
        WATT
        DB
        PERCent
    End Enum

    Public Enum SystemLockLevel
        Normal_Locked
        Unlocked_Service
        Unlocked_Debug
    End Enum

    ''' <summary>
    ''' SetInstaCalMode drops the first character and sends OFF, OPEN, SHORT or LOAD.
    ''' </summary>
    Public Enum InstaCalMode
        _OFF
        _OPEN
        _SHORT
        _LOAD
    End Enum

#End Region

#Region "Battery Information"
    ''' <summary>
    ''' GetBatteryInfo(ByRef) fills this from name/value pairs. A field whose name never appears in
    ''' the reply keeps whatever value it had before the call.
    ''' </summary>
    Public Structure BatteryInformation
        Dim Temperature As Integer
        Dim Voltage As Integer
        Dim Current As Integer
        Dim RelativeCharge As Integer
        Dim AbsoluteCharge As Integer
        Dim TimeToEmpty As Integer
        Dim CycleCount As Integer
        Dim MaxError As Integer
        Dim RemainingCapacity As Integer
        Dim FullChargeCapacity As Integer
        Dim DesignCapacity As Integer
    End Structure
    ''' <summary>
    ''' GetBatteryInfoSonic fills these fields by position, in declaration order, from nine
    ''' comma-separated values.
    ''' </summary>
    Public Structure BatteryInformationSonic
        ''' <summary>
        ''' 1 if external (barrel jack) supply present
        ''' </summary>
        Dim ExtSupplyPresent As Integer
        ''' <summary>
        ''' 1 if battery 1 installed
        ''' </summary>
        Dim Batt1Installed As Integer
        ''' <summary>
        ''' 1 if battery 1 in fault mode
        ''' </summary>
        Dim Batt1Fault As Integer
        ''' <summary>
        ''' 1 if battery 1 charging
        ''' </summary>
        Dim Batt1Charging As Integer
        ''' <summary>
        ''' Percent capacity of battery 1
        ''' </summary>
        Dim PercentChargeRemaining1 As Integer
        ''' <summary>
        ''' 1 if battery 2 installed
        ''' </summary>
        Dim Batt2Installed As Integer
        ''' <summary>
        ''' 1 if battery 2 in fault mode
        ''' </summary>
        Dim Batt2Fault As Integer
        ''' <summary>
        ''' 1 if battery 2 charging
        ''' </summary>
        Dim Batt2Charging As Integer
        ''' <summary>
        ''' Percent capacity of battery 2
        ''' </summary>
        Dim PercentChargeRemaining2 As Integer
    End Structure
#End Region

#Region "Self Test Information"
    ''' <summary>
    ''' SelfTest fills this from a 27-field reply. Field 0 is the overall code, and after it each
    ''' rail contributes a reading divided by 1000 followed by its fail flag.
    ''' </summary>
    Public Structure MBSelfTestStruct
        Dim OverallFailureCode As Integer
        Dim VSys As Single
        Dim VSysFailFlag As Boolean
        Dim V3_3 As Single
        Dim V3_3FailFlag As Boolean
        Dim V2_0 As Single
        Dim V2_0FailFlag As Boolean
        Dim VDSP As Single
        Dim VDSPFailFlag As Boolean
        Dim V2_5 As Single
        Dim V2_5FailFlag As Boolean
        Dim V5_0 As Single
        Dim V5_0FailFlag As Boolean
        Dim V4_0 As Single
        Dim V4_0FailFlag As Boolean
        Dim V5_8 As Single
        Dim V5_8FailFlag As Boolean
        Dim V13_2 As Single
        Dim V13_2FailFlag As Boolean
        Dim V24_0 As Single
        Dim V24_0FailFlag As Boolean
        Dim VN5_8 As Single
        Dim VN5_8FailFlag As Boolean
        Dim VN15_0 As Single
        Dim VN15_0FailFlag As Boolean
        Dim VRTC As Single
        Dim VRTC_FailFlag As Boolean
    End Structure
#End Region

#Region "Low-frequency Routines"
    ''' <summary>
    ''' Generate random trace data
    ''' </summary>
    ''' <param name="numOfPoints">Number of points</param>
    ''' <returns>Trace data</returns>
    ''' <remarks></remarks>
    Private Function GenerateRandomTraceData(ByVal numOfPoints As Integer) As String
        ' The prefix imitates a definite-length block header so that GetTraceData can strip it
        ' unchanged. The 6 says six length digits follow, which makes the header eight characters
        ' long, and the first value is glued directly after it.
        Dim randomString As String = "#6005431" 'x is 6, y is 005431
        ' One Random instance is shared across the loop, because instances created in quick
        ' succession can share a time-based seed and produce the same values.
        Dim generator As New Random
        Dim value As Double

        ' Each point appends a real value and then an imaginary value, each drawn with bounds -160
        ' and 20, and every value ends with a comma. N points therefore split into 2N values plus
        ' one trailing empty element, which is the count GetTraceData checks for.
        For i As Integer = 1 To numOfPoints
            value = InstrumentObject.GenerateRandomNumber(-160, 20, generator)
            randomString &= value.ToString & ","

            value = InstrumentObject.GenerateRandomNumber(-160, 20, generator)
            randomString &= value.ToString & ","
        Next
        Return randomString
    End Function
#End Region

#Region " Connectivity & Common Commands and Queries"
    ''' <summary>
    ''' Forwards to the base OpenSession with the fourth argument fixed to True. The 150000 default
    ''' is the same timeout VerifyAndSelectMode passes when it reopens a session.
    ''' </summary>
    Overloads Public Sub OpenSession(Optional ByVal timeOutValue As Integer = 150000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, True)
    End Sub

    ''' <summary>
    ''' Reset is routed to Preset, so it sends :SYSTem:PRESet instead of running any base reset
    ''' behavior.
    ''' </summary>
    Overrides Public Sub Reset()
        Preset()
    End Sub

    ''' <summary>
    ''' After the preset, an identity query runs and its reply is thrown away. In simulation
    ''' IdentityQuery only returns the fixed string, so Preset then amounts to the preset write
    ''' alone.
    ''' </summary>
    Public Overridable Sub Preset()
        Write(":SYSTem:PRESet")
        Dim response As String = String.Empty
        IdentityQuery(response)
    End Sub

    ''' <summary>
    ''' Switches the running application. It sends the command with the enum's integer value, waits,
    ''' reads INSTrument:NSELect back through ValidateQueryResponse, and then waits another 5
    ''' seconds. Failures in the readback propagate to the caller, and VerifyAndSelectMode catches
    ''' them to offer its retry prompts.
    ''' </summary>
    Public Overridable Sub SelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 10)
        Dim cmdString As String = String.Empty

        ' The command chosen below depends on ModelNumber, so an identity query runs first while
        ' ModelNumber is still empty.
        If String.IsNullOrEmpty(MyBase.ModelNumber) Then
            Dim response As String = String.Empty
            IdentityQuery(response)
        End If

        ' For the SPA application on the two listed model strings, the switch goes through a base
        ' parameter command whose first argument is 14. Every other case uses INSTrument:NSELect.
        ' The readback always uses INSTrument:NSELect, whichever command was sent. The And here
        ' evaluates both sides, which is harmless because neither side has side effects.
        If appNumber = ApplicationNumber.SPA And (ModelNumber = "S331E" Or ModelNumber = "S361E") Then
            cmdString = "base:paramval 14,"
        Else
            cmdString = "INSTrument:NSELect"
        End If

        ' Example: ApplicationNumber.VNA sends INSTrument:NSELect 2, and the readback then expects
        ' 2.
        Write(cmdString & " " & CInt(appNumber))
        ' The first pause is waitTimeInSec scaled by KHZ and comes before the readback. The
        ' default of 10 is much shorter than the 60 that VerifyAndSelectMode passes.
        System.Threading.Thread.Sleep(waitTimeInSec * KHZ)
        ValidateQueryResponse("INSTrument:NSELect", CInt(appNumber), "Switch Mode to " & appNumber.ToString)
        System.Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Loops until the instrument reports appNumber as its current application. Each attempt to
    ''' read the application, and each attempt to switch, sits in its own Retry/Cancel message box
    ''' loop. Retry reopens the session before trying again, and Cancel rethrows the original
    ''' exception to the caller. After a successful switch, the outer loop reads the application
    ''' again to confirm the change.
    ''' </summary>
    Public Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
        ' -1 matches no ApplicationNumber member, so the outer loop body always runs at least
        ' once.
        Dim currentApp As Integer = -1

        While currentApp <> appNumber
            Dim result As MsgBoxResult = MsgBoxResult.Retry
            While result = MsgBoxResult.Retry
                Try
                    currentApp = GetCurrentApplicationNumber()
                    ' Ok ends the inner retry loop, and it is only set when the read returned
                    ' without throwing.
                    result = MsgBoxResult.Ok
                Catch ex As Exception
                    result = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If result = MsgBoxResult.Cancel Then
                        Throw ex
                    End If
                End Try

                ' Before each retry the session is closed if it is open and then reopened with the
                ' default timeout, so the next attempt runs on a fresh session. If OpenSession
                ' itself throws, the exception leaves the method without a prompt.
                If result = MsgBoxResult.Retry Then
                    If IsSessionOpen Then
                        CloseSession()
                    End If
                    OpenSession(150000, False, True)
                End If
            End While

            ' SelectMode runs only when the reported application differs from appNumber. Because
            ' the outer While then reads the application again, a switch that the instrument
            ' ignored is attempted again.
            If currentApp <> appNumber Then
                result = MsgBoxResult.Retry
                While result = MsgBoxResult.Retry
                    Try
                        SelectMode(appNumber, waitTimeInSec)
                        result = MsgBoxResult.Ok
                    Catch ex As Exception
                        result = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If result = MsgBoxResult.Cancel Then
                            Throw ex
                        End If
                    End Try

                    If result = MsgBoxResult.Retry Then
                        If IsSessionOpen Then
                            CloseSession()
                        End If
                        OpenSession(150000, False, True)
                    End If
                End While
            End If
        End While

        ' Final pause scaled by KHZ, taken once the application matches.
        System.Threading.Thread.Sleep(KHZ)
    End Sub

#End Region

#Region "Measurement Commands & Queries - Setup Screen"
    ''' <summary>
    ''' The unit is appended after a space as the FrequencyUnit member's name. When unit is omitted,
    ''' Nothing becomes the member whose value is 0. The stop, center and span setters below follow
    ''' the same pattern, and none of the four reads the value back.
    ''' </summary>
    Public Overloads Overrides Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Write(":SENSe:FREQuency:STARt " + frequency.ToString + " " & unit.ToString)
        ' The fixed LONG_EMPIRICAL_DELAY pause is the only wait; nothing confirms that the
        ' instrument accepted the value.
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overrides Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Write(":SENSe:FREQuency:STOP " + frequency.ToString + " " & unit.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overrides Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Write(":SENSe:FREQuency:CENTer " + frequency.ToString + " " & unit.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overrides Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Write(":SENSe:FREQuency:SPAN " + frequency.ToString + " " & unit.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

#Region " Set Power Level"
    ''' <summary>
    ''' Sends the SourcePowerState name, such as HIGH_MEDIUM, then passes 60 to WriteOPC and adds a
    ''' fixed pause.
    ''' </summary>
    Public Overridable Sub SetPowerLevel(ByVal powerLevelSetting As SourcePowerState)
        WriteOPC(":SOURce:POWer " & powerLevelSetting.ToString, 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

#End Region

#Region "Set IF Bandwidth"
    ''' <summary>
    ''' Accepts any hertz value and confirms it by reading :SWEep:IFBW back. The enum overload below
    ''' instead relies on WriteOPC and a pause. A plain numeric argument binds to this overload.
    ''' </summary>
    Public Overridable Sub SetIFBW(ByVal iFBWInHz As Long)
        Write(":SWEep:IFBW " + iFBWInHz.ToString)
        ValidateQueryResponse(":SWEep:IFBW", iFBWInHz, "Set IF Bandwidth")
    End Sub
    ''' <summary>
    ''' Sends the enum's numeric value, so _10kHz goes out as :SWEep:IFBW 10000.
    ''' </summary>
    Public Overridable Sub SetIFBW(ByVal iFBW As IFBandwidth)
        WriteOPC(":SWEep:IFBW " & CInt(iFBW), 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
#End Region

#Region " Trace Settings Commands and Queries"
    ''' <summary>
    ''' Sets the number of traces and then only pauses. The matching getter, GetTraceCount, reads a
    ''' different command, :CALC:PAR:COUN?.
    ''' </summary>
    Public Overloads Overrides Sub SetTraceCount(ByVal traceCount As Integer)
        Write(":SENSe:TRACe:TOTal " & traceCount.ToString)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The readback compares against the enum name, so the instrument must echo SING, DUAL, TRI or
    ''' QUAD exactly.
    ''' </summary>
    Public Overridable Sub SetTraceLayout(ByVal dispLayout As DisplayLayout)
        Write(":DISPlay:TRACe:FORMat " & dispLayout.ToString)
        ValidateQueryResponse(":DISPlay:TRACe:FORMat", dispLayout.ToString, "Set Trace Layout")
    End Sub

    Public Overridable Function GetTraceLayout() As DisplayLayout
        Dim response As String = ""
        Query(":DISPlay:TRACe:FORMat?", response)
        ' Enum.Parse is case-sensitive here. A reply such as dual, or any abbreviated form, throws
        ' ArgumentException instead of InstrumentException.
        Return CType([Enum].Parse(GetType(DisplayLayout), response), DisplayLayout)
    End Function

    Public Overloads Overrides Sub SetActiveTrace(ByVal traceNumber As Integer)
        ' The trace number is embedded in the mnemonic, so trace 2 gives :SENSe:TRACe2:SELect.
        Write(":SENSe:TRACe" & traceNumber.ToString & ":SELect")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overloads Sub SetTracePerDivScaleGroupDelay(ByVal traceNumber As Integer, ByVal yValue As Single, ByVal units As GroupDelayUnit)
        ' The value and the unit are joined with no space, so trace 1, 10 and ns send
        ' :DISP:WIND:TRAC1:Y:PDIV 10ns.
        WriteOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:PDIV " & yValue.ToString() & units.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overloads Sub SetTraceReferenceLevelGroupDelay(ByVal traceNumber As Integer, ByVal yValue As Single, ByVal units As GroupDelayUnit)
        ' Same joining as the per-division setter, so trace 2, -5 and us send
        ' :DISP:WIND:TRAC2:Y:RLEV -5us.
        WriteOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:RLEV " & yValue.ToString() & units.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub SetTraceFormat(ByVal traceNumber As Integer, ByVal displayType As DisplayType)

        ' The keyword comes from DisplayTypeToSCPI, so trace 1 with SmithChart sends :CALC1:FORM
        ' SMITh.
        Dim paramData As String = ":CALC" & traceNumber.ToString & ":FORM " & DisplayTypeToSCPI(displayType)
        Write(paramData)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetTraceFormat(ByVal traceNumber As Integer) As DisplayType
        Dim response As String = ""
        Query(":CALC" & traceNumber.ToString & ":FORM?", response)

        ' The instrument answers with four-character short forms, which differ from the long forms
        ' DisplayTypeToSCPI sends. The reply is trimmed and upper-cased before matching, and
        ' anything unmatched becomes an InstrumentException wrapping an ArgumentException that
        ' carries the raw reply.
        Select Case response.Trim.ToUpper
            Case "LMAG"
                Return DisplayType.LogMag
            Case "SWR"
                Return DisplayType.SWR
            Case "PHAS"
                Return DisplayType.Phase
            Case "REAL"
                Return DisplayType.Real
            Case "IMAG"
                Return DisplayType.Imaginary
            Case "GDEL"
                Return DisplayType.GroupDelay
            Case "SMIT"
                Return DisplayType.SmithChart
            Case "LM/2"
                Return DisplayType.LogMag_Over_2
            Case "LINP"
                Return DisplayType.LinearPolar
            Case "LOGP"
                Return DisplayType.LogPolar
            Case "RIMP"
                Return DisplayType.RealImpedance
            Case "IIMP"
                Return DisplayType.ImaginaryImpedance
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "DisplayType"))
        End Select
    End Function

    Public Overridable Sub SetDisplayFormat(ByVal displayType As DisplayType)
        ' Same mapping as SetTraceFormat, but with no trace number in the mnemonic and with the
        ' longer pause.
        Dim paramData As String = ":CALC:FORM " & DisplayTypeToSCPI(displayType)
        Write(paramData)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
#End Region

#Region " Set/Get Measurement Parameter"
    Public Overloads Overrides Sub SetMeasurementParameter(ByVal traceNumber As Integer, ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)
        ' Sends the name of measParam with the trace number in the mnemonic, so trace 2 gives
        ' :TRACe2:SPARams followed by that name.
        Dim paramData = ":TRACe" & traceNumber & ":SPARams " & measParam.ToString
        Write(paramData)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overrides Sub SetMeasurementParameter(ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)
        Dim paramData = ":TRACe:SPARams " & measParam.ToString
        Write(paramData)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub
#End Region

#End Region

#Region " Sweep Group Subsystem"
    Public Overridable Sub SetHoldFunction(ByVal holdMode As State)
        Dim cmdString As String = ""

        ' Only ON and OFF are accepted. Any other State value throws before anything is sent.
        Select Case holdMode
            Case State.ON
                cmdString = ":INITiate:HOLD ON"
            Case State.OFF
                cmdString += ":INITiate:HOLD OFF"
            Case Else
                Throw New InstrumentException("Hold Mode is invalid", New ArgumentException("Hold Mode: " & holdMode.ToString, "State"))
        End Select
        WriteOPC(cmdString, 60)
    End Sub

    ''' <summary>
    ''' Gets the state of the the sweep hold.
    ''' </summary>
    ''' <returns>The state of the sweep hold (True/False)</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetHoldFunction() As State
        Dim response As String = ""
        Query(":INITiate:HOLD?", response)

        ' Accepts numeric or word replies after trimming and upper-casing, so 1 or on gives ON and
        ' 0 or off gives OFF.
        Select Case response.Trim.ToUpper
            Case "0", "OFF"
                Return State.OFF
            Case "1", "ON"
                Return State.ON
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & response, "State"))
        End Select
    End Function
#End Region

#Region "Marker Commands and Queries"
    Public Overloads Overrides Sub TriggerSweep()
        Write(":INITiate:IMMediate")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Function GetMarkerX(ByVal markerNumber As Integer) As Decimal
        Dim readString As String = ""
        Query(":CALC:MARK" & markerNumber.ToString & ":X?", readString)
        ' Only the first space-separated token is converted, so a reply such as 1.5E9 Hz yields
        ' 1.5E9.
        Return Convert.ToDecimal(Split(readString, " ")(0))
    End Function

    Public Overrides Function GetMarkerY(ByVal markerNumber As Integer) As Decimal
        Dim readString As String = ""
        Query(":CALC:MARK" & markerNumber.ToString & ":Y?", readString)
        ' When the reply contains a colon, the text after the first colon is used and then its
        ' first space-separated token, so 1:-12.5 dB gives -12.5. Without a colon, the first token
        ' of the whole reply is used.
        If InStr(readString, ":") > 0 Then
            Dim tempString As String = Split(readString, ":")(1)
            Return Convert.ToDecimal(Split(tempString, " ")(0))
        Else
            Return Convert.ToDecimal(Split(readString, " ")(0))
        End If
    End Function

#End Region

#Region "Sweep Commands and Queries"

    Public Overrides Sub AutoScale()
        Write("DISPlay:WINDow:TRACe:Y:SCALe:AUToscale")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub


#End Region

#Region " Average Commands & Queries"
    Public Overrides Sub SetAverageState(ByVal state As State)
        Select Case ModelNumber
            ' For the six listed model strings, averaging is expressed through the count alone.
            ' OFF sets the count to 1. ON keeps an existing count above 1 (16 stays 16) and
            ' otherwise raises it to 2. All other models use the base implementation.
            Case "MS2026C", "MS2027C", "MS2028C", "MS2036C", "MS2037C", "MS2038C"
                If state = State.OFF Then
                    SetAverageCount(1)
                Else
                    Dim cnt As Integer = GetAverageCount()
                    If cnt > 1 Then
                        SetAverageCount(cnt)
                    Else
                        SetAverageCount(2)
                    End If
                End If
            Case Else
                MyBase.SetAverageState(state)
        End Select
    End Sub
#End Region

#Region " Set/Get Trace Reference Position "


    Public Overloads Overrides Sub SetTraceReferencePosition(ByVal yValue As Integer)
        ' Adds a fixed EMPIRICAL_DELAY pause after the base call; the trace-numbered overload
        ' below does the same.
        MyBase.SetTraceReferencePosition(yValue)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overrides Sub SetTraceReferencePosition(ByVal traceNumber As Integer, ByVal yValue As Integer)
        MyBase.SetTraceReferencePosition(traceNumber, yValue)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
#End Region

#Region " Helper Routine - Display Type to SCPI String"
    Private Function DisplayTypeToSCPI(ByVal displayType As Rendalor_HandHeld_SH.DisplayType) As String
        ' Returns the long-form keyword for each member. The Case Else is reached only by integers
        ' cast to DisplayType that match no member, and the error reports that raw number.
        Select Case (displayType)
            Case Rendalor_HandHeld_SH.DisplayType.LogMag
                Return "LMAGnitude"
            Case Rendalor_HandHeld_SH.DisplayType.SWR
                Return "SWR"
            Case Rendalor_HandHeld_SH.DisplayType.Phase
                Return "PHASe"
            Case Rendalor_HandHeld_SH.DisplayType.Real
                Return "REAL"
            Case Rendalor_HandHeld_SH.DisplayType.Imaginary
                Return "IMAGinary"
            Case Rendalor_HandHeld_SH.DisplayType.GroupDelay
                Return "GDELay"
            Case Rendalor_HandHeld_SH.DisplayType.SmithChart
                Return "SMITh"
            Case Rendalor_HandHeld_SH.DisplayType.LogMag_Over_2
                Return "LM/2"
            Case Rendalor_HandHeld_SH.DisplayType.LinearPolar
                Return "LINPolar"
            Case Rendalor_HandHeld_SH.DisplayType.LogPolar
                Return "LOGPolar"
            Case Rendalor_HandHeld_SH.DisplayType.RealImpedance
                Return "RIMPedance"
            Case Rendalor_HandHeld_SH.DisplayType.ImaginaryImpedance
                Return "IIMPedance"
            Case Else
                Throw New InstrumentException("Display Type is invalid", New ArgumentException("Display Type: " & CType(displayType, Integer).ToString, "displayType"))
        End Select
    End Function
#End Region

#Region " UNUSED COMMANDS"
    Public Overrides Function GetActiveTrace() As Integer
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get trace 
        QueryOPC(":CALC:PAR:SEL?", readResponse, 20)
        Return Convert.ToInt32(readResponse)
    End Function

    Public Overrides Sub SetMarkerState(ByVal markerNumber As Integer, ByVal state As State)
        ' The State name is sent without its first character, after the marker number, for example
        ' :CALC:MARK1 followed by that text.
        WriteOPC(":CALC:MARK" & markerNumber.ToString & " " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overrides Sub SetMarkerX(ByVal markerNumber As Integer, ByVal xValue As Decimal)
        ' xValue goes out as Decimal.ToString, so the number is sent in whatever format that call
        ' produces.
        WriteOPC(":CALC:MARK" & markerNumber.ToString & ":X " & xValue.ToString, 60)
    End Sub

    Public Overrides Function GetTraceCount() As Integer
        Dim readResponse As String = String.Empty

        QueryOPC(":CALC:PAR:COUN?", readResponse, 20)
        ' CInt accepts numeric text and rounds a fractional value to the nearest integer.
        Return CInt(readResponse)
    End Function


    Public Overrides Sub SetSmoothingAperture(ByVal smoothingPercent As Single)
        ' smoothingPercent is sent as its plain ToString text, with no range check.
        WriteOPC(":CALC:SMO:APER " & smoothingPercent.ToString, 60)
    End Sub

    Public Overrides Function GetSmoothingAperture() As Single
        Dim readResponse As String = String.Empty

        QueryOPC(":CALC:SMO:APER?", readResponse, 20)
        Return Convert.ToSingle(readResponse)
    End Function

    Public Overrides Sub SetSmoothingState(ByVal state As State)
        WriteOPC(":CALC:SMO " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overrides Function GetSmoothingState() As State
        Dim readResponse As String = String.Empty

        QueryOPC(":CALC:SMO?", readResponse, 20)

        ' Same reply handling as GetHoldFunction: the reply is trimmed and upper-cased, and 0/OFF
        ' and 1/ON are the only accepted values.
        Select Case readResponse.Trim.ToUpper
            Case "0", "OFF"
                Return InstrumentObject.State.OFF
            Case "1", "ON"
                Return InstrumentObject.State.ON
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & readResponse, "State"))
        End Select

    End Function

    Public Overrides Sub SetTracePerDivScale(ByVal yValue As Single)
        ' This overload has no trace number in the mnemonic; the next one puts the trace number
        ' after TRAC.
        WriteOPC(":DISP:WIND:TRAC:Y:PDIV " & yValue.ToString, 60)
    End Sub

    Public Overrides Sub SetTracePerDivScale(ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:PDIV " & yValue.ToString, 60)
    End Sub

    Public Overrides Function GetTracePerDivScale(ByVal traceNumber As Integer) As Single
        ' Variable to store the response
        Dim readString As String = String.Empty

        QueryOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:PDIV?", readString, 20)
        ' The reply is converted with Convert.ToSingle, which throws FormatException on
        ' non-numeric text.
        Return Convert.ToSingle(readString)

    End Function

    Public Overrides Sub SetTraceReferenceLevel(ByVal yValue As Integer)
        ' The Integer overload sends a whole number with no trace number. The Single overload
        ' below adds the trace number.
        WriteOPC(":DISP:WIND:TRAC:Y:RLEV " & yValue.ToString, 60)
    End Sub

    Public Overrides Sub SetTraceReferenceLevel(ByVal traceNumber As Integer, ByVal yValue As Single)
        WriteOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:RLEV " & yValue.ToString, 60)
    End Sub

    Public Overrides Function GetTraceReferenceLevel(ByVal traceNumber As Integer) As Single
        Dim readString As String = String.Empty
        QueryOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:RLEV?", readString, 20)
        Return Convert.ToSingle(readString)

    End Function

    Public Overrides Function GetTraceReferencePosition(ByVal traceNumber As Integer) As Integer
        Dim readString As String = String.Empty
        QueryOPC(":DISP:WIND:TRAC" & traceNumber & ":Y:RPOS?", readString, 20)
        ' Convert.ToInt32 requires an integer reply; a reply such as 5.0 throws FormatException.
        Return Convert.ToInt32(readString)

    End Function

    Public Overrides Sub SetActiveChannel(ByVal channelNumber As Integer)
        ' The channel number is embedded in the WINDow mnemonic, so channel 2 sends
        ' :DISPlay:WINDow2:ACTivate.
        WriteOPC(":DISPlay:WINDow" & channelNumber.ToString & ":ACTivate", 60)
    End Sub

    Public Overrides Function GetActiveChannel() As Integer
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get channel 
        QueryOPC(":DISPlay:WINDow:ACTivate?", readResponse, 20)
        Return Convert.ToInt32(readResponse)
    End Function

    Public Overrides Sub RecallCalibrationFile(ByVal calFileName As String)
        ' A bare name is placed under C:\, so cal1.cal loads C:\cal1.cal. A name that already
        ' starts with C:\ is used as given. Either way the path is wrapped in single quotes.
        If Left(calFileName, 3) = "C:\" Then
            WriteOPC(":MMEMory:LOAD '" & calFileName & "'", 60)
        Else
            WriteOPC(":MMEMory:LOAD 'C:\" & calFileName & "'", 60)
        End If
    End Sub
    Public Overrides Sub SaveCalibrationFile(ByVal calFileName As String)
        ' Uses the same C:\ prefix rule as RecallCalibrationFile, so a name saved here can be
        ' recalled with the same argument.
        If Left(calFileName, 3) = "C:\" Then
            WriteOPC(":MMEMory:STORe '" & calFileName & "'", 60)
        Else
            WriteOPC(":MMEMory:STORe 'C:\" & calFileName & "'", 60)
        End If
    End Sub
    Public Overrides Function GetStartFreq() As Decimal
        Dim readString As String = String.Empty

        QueryOPC(":SENSe:FREQuency:STARt?", readString, 20)
        ' The reply is converted by ConvertStringToDecimal. The stop, span and center getters
        ' below use the same QueryOPC-and-convert pattern.
        Return ConvertStringToDecimal(readString)

    End Function
    Public Overrides Function GetStopFreq() As Decimal
        Dim readString As String = String.Empty

        QueryOPC(":SENSe:FREQuency:STOP?", readString, 20)
        Return ConvertStringToDecimal(readString)

    End Function
    Public Overrides Function GetFreqSpan() As Decimal
        Dim readString As String = String.Empty

        QueryOPC(":SENSe:FREQuency:SPAN?", readString, 20)
        Return ConvertStringToDecimal(readString)

    End Function
    Public Overrides Function GetCenterFreq() As Decimal
        Dim readString As String = String.Empty

        QueryOPC(":SENSe:FREQuency:CENTer?", readString, 20)
        Return ConvertStringToDecimal(readString)

    End Function

    Public Overrides Function GetIFBW() As Long
        ' Variable to store the response
        Dim readString As String = String.Empty

        ' Reads :SENSe:BWID?, while both SetIFBW overloads write :SWEep:IFBW.
        QueryOPC(":SENSe:BWID?", readString, 20)
        Return ConvertStringToLong(readString)
    End Function

    Public Overrides Sub SetAverageCount(ByVal avgCount As Integer)
        ' SetAverageState calls this on some models to express OFF as a count of 1, or ON as a
        ' count of at least 2.
        WriteOPC(":SENSe:AVER:COUN " & avgCount.ToString, 60)
    End Sub

    Public Overrides Function GetAverageCount() As Integer
        Dim readString As String = String.Empty
        QueryOPC(":SENSe:AVER:COUN?", readString, 20)
        ' SetAverageState uses this value to keep an existing count above 1 when averaging is
        ' turned on.
        Return Convert.ToInt32(readString)

    End Function
    Public Overrides Function GetAverageState() As State
        Dim readResponse As String = String.Empty

        QueryOPC(":SENS:AVER?", readResponse, 20)

        ' Accepts 0/OFF and 1/ON after trimming and upper-casing; anything else throws
        ' InstrumentException.
        Select Case readResponse.Trim.ToUpper
            Case "0", "OFF"
                Return InstrumentObject.State.OFF
            Case "1", "ON"
                Return InstrumentObject.State.ON
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & readResponse, "State"))
        End Select

    End Function
    Public Overrides Sub SetSweepPoint(ByVal numOfDataPoint As Long)
        ' Sends the point count with no range check. GetSweepPoint reads the same setting back
        ' through ConvertStringToLong.
        WriteOPC(":SENSe:SWEep:POIN " & numOfDataPoint.ToString, 60)
    End Sub

    Public Overrides Function GetSweepPoint() As Long
        Dim readString As String = String.Empty
        QueryOPC(":SENSe:SWEep:POIN?", readString, 20)
        Return ConvertStringToLong(readString)
    End Function

    Public Overrides Sub SetRFCorrectionState(ByVal state As State)
        WriteOPC(":SENSe:CORR:STAT " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overrides Sub SetAverageType(ByVal avgType As AverageType)
        ' Sends the base AverageType member name.
        WriteOPC(":SENS:AVER:TYP " & avgType.ToString, 60)
    End Sub

    Public Overrides Function GetCalibrationCorrectionState() As State
        Dim readString As String = "0"
        QueryOPC(":CORRection:STATe?", readString, 20)
        ' Any reply other than 1 (after trimming) or ON (case-insensitive but not trimmed) reads
        ' as OFF, including an empty reply. This getter never throws on unexpected text.
        If readString.Trim = "1" Or readString.ToUpper = "ON" Then
            Return InstrumentObject.State.ON
        Else
            Return InstrumentObject.State.OFF
        End If
    End Function
    Public Overrides Sub SetCalibrationCorrectionState(ByVal state As State)
        WriteOPC(":CORRection:STATe " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overrides Function GetPowerLevel() As Double
        ' Variable to store the response
        Dim readString As String = String.Empty

        QueryOPC(":SOURce:POWer?", readString, 20)
        Return Convert.ToDouble(readString)

    End Function
#End Region

#Region "Base Related Commands & Queries"

    Overrides Sub IdentityQuery(ByRef response As String)
        ' In simulation the fixed identity string is returned without any I/O; otherwise the base
        ' query runs.
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

    ''' <summary>
    ''' Gets the available options on the mainframe
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function GetOptions() As String
        ' Variable to store the response
        Dim readString As String = String.Empty
        ' Get available option from the device
        Query(":SYSTem:OPTions?", readString)

        ' The option list is returned exactly as read, without trimming.
        Return readString
    End Function

    Public Overridable Sub SetDateTime(ByVal value As DateTime)
        ' Sends the time as whole seconds since the Unix epoch, so one day after the epoch goes
        ' out as 86400. The DateTime Kind is ignored, so no time-zone conversion happens, and
        ' assigning TotalSeconds to a Long rounds away any fraction.
        Dim start As New DateTime(1970, 1, 1)
        Dim difference As Long
        Try
            difference = value.Subtract(start).TotalSeconds
        Catch ex As Exception
            Throw New InstrumentException("Failed to set new date/time", ex)
        End Try
        Write("SENSe:BASE:Time " & difference)

    End Sub

    Public Overridable Function GetDateTime() As DateTime
        Dim cmdString As String = "SENSe:BASE:Time?"
        Dim result As New DateTime
        Dim response As String = String.Empty
        ' Inverse of SetDateTime: the reply is read as a possibly fractional count of seconds and
        ' added to the epoch. A non-numeric reply becomes an InstrumentException that names the
        ' command.
        Query(cmdString, response)

        Dim timeInSecs As Double
        Dim origin As New DateTime(1970, 1, 1)
        Try
            timeInSecs = CType(response, Double)
            result = origin.AddSeconds(timeInSecs)
        Catch ex As Exception
            Throw New InstrumentException("Invalid number of seconds", cmdString, ex)
        End Try

        Return result
    End Function

    Public Overridable Function GetApplicationVersion(ByVal appNumber As ApplicationNumber) As String
        If SimulationMode Then Return SIMULATION_DEFAULT_VERSION

        Dim version As Double
        Dim response As String = String.Empty
        Dim formattedVersion As String = String.Empty

        ' The application's numeric value follows the query. The reply is converted to Double and
        ' unpacked by FormatVersion. A non-numeric reply throws InvalidCastException, not
        ' InstrumentException.
        Query("SENSe:BASe:DEBug:VERsion:APP? " & appNumber, response)

        version = CType(response, Double)
        formattedVersion = FormatVersion(version)

        Return formattedVersion
    End Function

    Public Overridable Function GetPackageVersion() As String
        If SimulationMode Then Return SIMULATION_DEFAULT_VERSION

        Dim version As Double
        Dim response As String = String.Empty
        Dim formattedVersion As String = String.Empty

        ' Same conversion and formatting as GetApplicationVersion, with no application argument.
        Query("SENSe:BASe:DEBug:VERsion:PACKage?", response)

        version = CType(response, Double)
        formattedVersion = FormatVersion(version)

        Return formattedVersion
    End Function
    Public Overridable Function GetLMRSGFPGAVersion() As String
        Dim result As String = String.Empty
        ' Returns the raw reply without trimming.
        Query("SENSe:LMR:FPGA?", result)
        Return result
    End Function
    Public Overridable Function GetMBTimer() As String
        Dim result As String = String.Empty
        ' Returns the raw on-time reply without trimming or conversion.
        Query(":BASe:TIMEON?", result)
        Return result
    End Function

    ''' <summary>
    ''' Get the current application number
    ''' </summary>
    ''' <returns>Current Application Number</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCurrentApplicationNumber() As Integer
        If SimulationMode Then
            Return SIMULATION_DEFAULT_APPLICATION
        Else
            Dim response As String = String.Empty

            ' CType rounds a fractional reply and throws on text. VerifyAndSelectMode catches that
            ' exception to offer its retry prompt.
            Query(":INST:NSEL?", response)

            Return CType(response, Integer)
        End If
    End Function

    ''' <summary>
    ''' Get the current application name
    ''' </summary>
    ''' <returns>Current Application Name</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCurrentApplicationName() As String
        If SimulationMode Then
            Return CType(SIMULATION_DEFAULT_APPLICATION, ApplicationNumber).ToString
        Else
            Dim response As String = String.Empty


            Query(":INST?", response)

            ' Double quotes are removed before trimming, so a quoted application name comes back
            ' bare.
            response = Replace(response, """", "")
            Return response.Trim
        End If
    End Function

    Public Overridable Function GetTemperature() As Double
        Dim result As Double
        ' Conversion is left to the inherited QueryDouble.
        Me.QueryDouble("BASE:TEMPerature?", result)
        Return result
    End Function
    Public Overridable Function GetFanTachometerReading() As String
        Dim result As String = String.Empty
        Query("BASE:FANTach?", result)
        Return result.Trim
    End Function
    Public Overridable Function GetFanFault() As Boolean
        Dim result As Boolean
        ' Conversion is left to the inherited QueryBoolean.
        Me.QueryBoolean("BASE:FANFault?", result)
        Return result
    End Function
    Public Overridable Function GetBatterySN() As String
        Dim response As String = String.Empty
        ' The serial number is trimmed before it is returned.
        Query(":BASe:BATTery:SERialnumber?", response)
        Return response.Trim
    End Function
    ''' <summary>
    ''' Gets battery Information: Temperature, Voltage, Current, RelativeCharge, AbsoluteCharge,TimeToEmpty, CycleCount, MaxError, RemainingCapacity, FullChargeCapacity, DesignCapacity.
    ''' </summary>
    ''' <param name="info">BatteryInformation in a structure</param>
    ''' <returns>True if sucessfully retrieved</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBatteryInfo(ByRef info As BatteryInformation) As Boolean
        'Temp, Volt,Curr,Rel,Abs,Min,cycle, Max Err, Rem Cap, Full Cap, Design Cap
        Dim response As String = String.Empty
        ' The reply is a flat list of alternating names and values, such as Temp,300,Volt,12000
        ' and so on. Names are matched after lower-casing, and every value must parse as Integer.
        Query(":SENSe:BASe:BATTeryinfo?", response)

        Dim parameter() As String = Split(response, ",")
        ' A reply with fewer than 23 comma fields counts as no data. The method returns False
        ' without touching info.
        If parameter.Length < 23 Then
            Return False
        End If
        Try
            Dim item As String
            Dim value As Integer
            ' Walks the list two fields at a time, and unknown names are skipped. A value that
            ' fails to parse, or a name with no value after it, is rethrown as InstrumentException
            ' carrying the raw reply.
            For i As Integer = 0 To parameter.Length - 1 Step 2
                item = LCase(parameter(i))
                value = Integer.Parse(parameter(i + 1))
                Select Case item
                    Case "temp"
                        info.Temperature = value
                    Case "volt"
                        info.Voltage = value
                    Case "curr"
                        info.Current = value
                    Case "rel"
                        info.RelativeCharge = value
                    Case "abs"
                        info.AbsoluteCharge = value
                    Case "t2mt"
                        info.TimeToEmpty = value
                    Case "cycl"
                        info.CycleCount = value
                    Case "max error"
                        info.MaxError = value
                    Case "remaining capacity"
                        info.RemainingCapacity = value
                    Case "full charge capacity"
                        info.FullChargeCapacity = value
                    Case "design capacity"
                        info.DesignCapacity = value
                End Select
            Next
        Catch ex As Exception
            Throw New InstrumentException("Failed to get battery information" & vbNewLine & "Response: " & response)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Gets battery Information: Temperature, Voltage, Current, RelativeCharge, AbsoluteCharge,TimeToEmpty, CycleCount, MaxError, RemainingCapacity, FullChargeCapacity, DesignCapacity.
    ''' </summary>
    ''' <returns>The Information of battery</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBatteryInfo() As String
        Dim response As String = String.Empty
        ' Returns the battery reply trimmed and unparsed, for callers that want the raw text.
        Query(":SENSe:BASe:BATTeryinfo?", response)
        Return response.Trim
    End Function
    Public Overridable Function IsBatteryPowered() As Boolean
        Dim info As Long
        Dim response As String = String.Empty
        Query("BASe:POWerinfo?", response)
        info = Long.Parse(response)

        Return True
    End Function
    Public Overridable Sub SetFanSpeed(ByVal speed As Integer)
        ' Values from 0 to 100 inclusive are accepted, and the check happens before anything is
        ' sent.
        If speed < 0 Or speed > 100 Then
            Throw New InstrumentException("Fan speed is invalid", New ArgumentException("Fan speed must be between 0 and 100", "speed"))
        End If
        Write("SENSe:BASe:FANSpeed " & speed)
    End Sub
    Public Overridable Sub SetVolume(ByVal level As Integer)
        ' Same 0 to 100 inclusive check as SetFanSpeed, made before anything is sent.
        If level < 0 Or level > 100 Then
            Throw New InstrumentException("Volume level is invalid", New ArgumentException("Volume level must be between 0 and 100", "level"))
        End If
        Write(":SENSe:BASe:VOLume " & level)
    End Sub

    Public Overridable Sub RebootAsFactoryDefault()
        ' RebootAsFactoryDefault and FactoryDefaultReset send the identical command.
        Write(":CONFigure:BASe:FACTorydefault")
    End Sub

    Public Overridable Sub FactoryDefaultReset()
        Write(":CONFigure:BASe:FACTorydefault")
    End Sub

    Public Overridable Sub MasterReset()
        ' Sends the master reset with no wait and no readback.
        Write(":CONFigure:BASe:MASTerreset")
    End Sub

    Public Overridable Sub ResumeMeasurement()
        ' ResumeMeasurement and SuspendMeasurement each follow their command with a fixed 2-second
        ' pause.
        Write(":INITiate:BASe:RESumemeas")
        System.Threading.Thread.Sleep(2000)
    End Sub
    Public Overridable Sub SuspendMeasurement()
        Write(":ABORt")
        System.Threading.Thread.Sleep(2000)
    End Sub


    ''' <summary>
    ''' Performs the main board built-in self test and returns the results.
    ''' </summary>
    ''' <param name="response">Self-test response</param>
    ''' <param name="selfTestResult">Results of self-test in a structure</param>
    ''' <remarks></remarks>
    Public Overridable Sub SelfTest(ByRef response As String, ByRef selfTestResult As MBSelfTestStruct)

        ' The self-test query is written and read as two separate steps with a 2-second pause
        ' between them, rather than through Query, so the test has that long to produce its reply.
        Write("BASe:SELFtest?")
        System.Threading.Thread.Sleep(2000)

        response = ""
        Read(response)

        ' ##237,pppp,qqqq,rr,ssssss,tttttt,uuuuuu. 
        Dim parameter() As String = Split(response, ",")

        ' Field 0 is the overall failure code. Odd fields 1 to 25 are readings divided by 1000, so
        ' 3301 becomes 3.301. Even fields 2 to 26 are fail flags, which CBool accepts as 0 or 1.
        ' Val never throws, because it stops at the first non-numeric character and gives 0 for
        ' empty text. A reply with fewer than 27 fields, however, throws IndexOutOfRangeException.
        selfTestResult.OverallFailureCode = CInt(parameter(0))
        selfTestResult.VSys = Val(parameter(1)) / 1000
        selfTestResult.VSysFailFlag = CBool(parameter(2))
        selfTestResult.V3_3 = Val(parameter(3)) / 1000
        selfTestResult.V3_3FailFlag = CBool(parameter(4))
        selfTestResult.V2_0 = Val(parameter(5)) / 1000
        selfTestResult.V2_0FailFlag = CBool(parameter(6))
        selfTestResult.VDSP = Val(parameter(7)) / 1000
        selfTestResult.VDSPFailFlag = CBool(parameter(8))
        selfTestResult.V2_5 = Val(parameter(9)) / 1000
        selfTestResult.V2_5FailFlag = CBool(parameter(10))
        selfTestResult.V5_0 = Val(parameter(11)) / 1000
        selfTestResult.V5_0FailFlag = CBool(parameter(12))
        selfTestResult.V4_0 = Val(parameter(13)) / 1000
        selfTestResult.V4_0FailFlag = CBool(parameter(14))
        selfTestResult.V5_8 = Val(parameter(15)) / 1000
        selfTestResult.V5_8FailFlag = CBool(parameter(16))
        selfTestResult.V13_2 = Val(parameter(17)) / 1000
        selfTestResult.V13_2FailFlag = CBool(parameter(18))
        selfTestResult.V24_0 = Val(parameter(19)) / 1000
        selfTestResult.V24_0FailFlag = CBool(parameter(20))
        selfTestResult.VN5_8 = Val(parameter(21)) / 1000
        selfTestResult.VN5_8FailFlag = CBool(parameter(22))
        selfTestResult.VN15_0 = Val(parameter(23)) / 1000
        selfTestResult.VN15_0FailFlag = CBool(parameter(24))
        selfTestResult.VRTC = Val(parameter(25)) / 1000
        selfTestResult.VRTC_FailFlag = CBool(parameter(26))

    End Sub

#End Region

#Region " GPS Reference Commands and Queries"

    Public Overridable Sub ToggleGPS(ByVal gpsState As State)
        ' Sends the State name without its first character.
        Write(":SENSe:GPS " & gpsState.ToString.Substring(1))
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function IsGPSLocked() As Boolean
        Dim response As String = String.Empty
        Query("SENSe:DEBug:REFerence:SOURce?", response)

        Dim value As Integer
        Try
            ' Only a reference-source value of 4 counts as locked, and any other integer returns
            ' False. A reply that is not an integer throws InstrumentException.
            value = Integer.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response string: " & response)
        End Try

        Select Case value
            Case 4
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Overridable Sub SetGPSBiasTee(ByVal voltage As GPSBiasTeeVoltage)
        ' Concatenating the enum with & sends its integer value, 0 or 1, which GetGPSBiasTee reads
        ' back the same way.
        Write("SENSe:GPS:VOLTage " & voltage)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetGPSBiasTee() As GPSBiasTeeVoltage
        Dim response As String = String.Empty
        Query("SENSe:GPS:VOLTage?", response)

        Try
            ' Integer.Parse rejects non-integer text. An integer outside 0 to 1 still casts
            ' without error, giving an unnamed GPSBiasTeeVoltage value.
            Return CType(Integer.Parse(response), GPSBiasTeeVoltage)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse response to get Bias Tee voltage", "SENSe:GPS:VOLTage?", ex)
        End Try
    End Function

    Public Overridable Function GetGPSCurrent() As Decimal
        Dim result As Decimal
        ' Conversion is left to the inherited QueryDecimal, followed by a pause scaled by KHZ.
        Me.QueryDecimal("SENSe:GPS:CURRent?", result)
        System.Threading.Thread.Sleep(KHZ)
        Return result
    End Function

    Public Overridable Function GetGPSInfo() As String
        Dim response As String = String.Empty
        ' Returns the GPS fetch reply raw, without trimming or parsing.
        Query("FETCh:GPS?", response)
        Return response
    End Function


    Public Overridable Sub LockTo100MHz()
        Write(":SENSe:BASe:REFerence:DBLock")
    End Sub
#End Region


#Region " Data Transfer Commands and Queries"

    Public Overridable Sub SetTriggerType(ByVal trigType As TriggerType)
        ' Sends the TriggerType name.
        Write("TRIGger:SEQuence:SOURce " & trigType.ToString)
    End Sub

    ''' <summary>
    ''' Downloads a file as an image. The reply is a single definite-length block: its header is
    ''' stripped, the payload is optionally written to destinationFileName, and then it is decoded
    ''' as a Bitmap. An empty source name throws before anything is sent.
    ''' </summary>
    Public Overridable Function TransferData(ByVal sourceFileName As String, Optional ByVal destinationFileName As String = Nothing) As Bitmap
        If sourceFileName = "" Then
            Throw New InstrumentException("Missing source file name", "sourceFileName")
        End If

        'Send command to get data
        Write(":MMEMory:DATA? '" & sourceFileName & "'")

        Dim bmp As Bitmap
        Dim memStart As IO.MemoryStream
        Dim dataLen As Integer
        Dim data() As Byte = Nothing

        'Read data
        ReadByte(data)

        'Strip file header from data
        data = StripFileHeader(data, dataLen)

        'If copying to local file, do it now
        If destinationFileName <> "" Then
            'Copy stripped file data to local file
            ConvertByteArrayToFile(data, destinationFileName)
        End If

        'Create memory stream object from stripped data
        memStart = New IO.MemoryStream(data, 0, data.Length)

        'Create a bitmap from the memory stream
        Using streamBmp As New Bitmap(memStart)
            ' GDI+ requires a Bitmap's source stream to stay open for as long as the bitmap lives.
            ' The stream-backed image is therefore copied into an independent Bitmap before it is
            ' disposed and the stream is closed.
            bmp = New Bitmap(streamBmp)
        End Using
        memStart.Close()

        Return bmp
    End Function

    Public Overridable Sub IO_DeleteFolder(ByVal folderName As String)
        ' IO_DeleteFolder and IO_DeleteFile wrap the name in double quotes and read no reply.
        Write("BASe:DIRectory:DELete """ & folderName & """")
    End Sub
    Public Overridable Sub IO_DeleteFile(ByVal fileName As String)
        Write(":BASe:FILe:DELete """ & fileName & """")
    End Sub
    ''' <summary>
    ''' Writes the query once and then reads up to five times, pausing by KHZ after each empty read.
    ''' Only the exact reply 2 means the file exists. An empty reply after all five reads, or any
    ''' other text, gives False.
    ''' </summary>
    Public Overridable Function IO_FileExists(ByVal fileName As String) As Boolean
        Write("BASe:FILe:EXIST? """ & fileName & """")
        Dim count As Integer
        Dim response As String = String.Empty
        Dim maxRetries As Integer = 5
        For count = 0 To maxRetries - 1
            Read(response)

            If response <> "" Then
                Exit For
            End If

            System.Threading.Thread.Sleep(KHZ)
        Next
        Dim result As Boolean
        Select Case response
            Case "2"
                result = True
            Case Else
                result = False
        End Select

        Return result
    End Function
    ''' <summary>
    ''' The reply is a definite-length block whose second character is the count of length digits,
    ''' so the content starts at 1-based position count + 3. For #3012hello the count is 3 and the
    ''' content begins at position 6. The declared length is not used to cut the content short.
    ''' </summary>
    Public Overridable Function IO_ReadTextFile(ByVal fileName As String) As String
        Dim content As String
        Write("BASe:FILe:GET """ & fileName & """")
        Dim response As String = String.Empty
        Read(response)
        Try
            content = Mid(response, Integer.Parse(Mid(response, 2, 1)) + 3)

        Catch ex As Exception
            Throw New InstrumentException("Failed to parse data when getting file", ex)
        End Try

        Return content
    End Function
    ''' <summary>
    ''' Copies a file off the instrument in chunks. It confirms the file exists and reads its size
    ''' from the directory listing. Then for each chunk it sends BASe:FILe:GET with an offset and a
    ''' byte count, strips the chunk's block header and appends the payload. The combined bytes are
    ''' optionally saved to destinationFileName and then returned.
    ''' </summary>
    Public Overridable Function IO_GetFile(ByVal sourceFileName As String, Optional ByVal destinationFileName As String = "") As Byte()
        Dim fileExists As Boolean
        fileExists = IO_FileExists(sourceFileName)
        If Not fileExists Then
            Throw New InstrumentException("File not found!", sourceFileName)
        End If

        Dim fileSize As Long

        fileSize = GetFileSize(sourceFileName)

        Dim sizeString As String = fileSize.ToString
        Dim headerSize As Integer

        Dim multiplier As Long
        Dim remainder As Long
        ' multiplier is the number of full MAX_DATA_TRANSFER_SIZE chunks and remainder the
        ' leftover bytes, so a 1,000,000-byte file gives 1 and 475,713. A file smaller than one
        ' chunk gives multiplier 0, so the loop runs once and uses only the final-chunk branch.
        multiplier = System.Math.DivRem(fileSize, MAX_DATA_TRANSFER_SIZE, remainder)

        Dim totalData() As Byte = Nothing
        Dim dataLen As Integer
        Dim tmpByte() As Byte
        Dim position As Integer

        'Get data
        Dim firstLoop As Boolean = True
        ' Starting header length is the digits of the size plus two, so a 7-digit size gives 9.
        ' StripFileHeader then overwrites headerSize with the real header length of each chunk it
        ' strips.
        headerSize = sizeString.Length + 2

        For i As Integer = 0 To multiplier
            'Redimension location byte array
            tmpByte = Nothing

            ' The final request asks for remainder plus one headerSize for each request made so
            ' far (multiplier + 1 of them). With the 1,000,000-byte example and a headerSize h at
            ' that point, the count is 475,713 + 2h. Every earlier request asks for
            ' MAX_DATA_TRANSFER_SIZE. dataLen, the payload bytes gathered so far, goes out as the
            ' second argument.
            If i = multiplier Then
                position = CInt(remainder + ((multiplier + 1) * headerSize))
                Write(String.Concat("BASe:FILe:GET """, sourceFileName, """, ", dataLen, ", ", position))
                ReadByte(position, tmpByte)
            Else
                Write(String.Concat("BASe:FILe:GET """, sourceFileName, """, ", dataLen, ", ", MAX_DATA_TRANSFER_SIZE))
                ReadByte(MAX_DATA_TRANSFER_SIZE, tmpByte)
            End If

            'Strip file header
            tmpByte = StripFileHeader(tmpByte, headerSize)

            'Redimension trace data array
            ReDim Preserve totalData(dataLen + tmpByte.GetUpperBound(0))

            'Put data into iteration
            If firstLoop Then
                ' The ReDim Preserve above grows totalData to dataLen + tmpByte.Length bytes. The
                ' new payload lands after the bytes already gathered, which is offset 0 on the
                ' first pass, so both branches copy to the same place then.
                System.Array.Copy(tmpByte, 0, totalData, 0, tmpByte.Length)
            Else
                System.Array.Copy(tmpByte, 0, totalData, dataLen, tmpByte.Length)
            End If

            ' dataLen becomes the payload length so far. It serves as the next request's argument
            ' and as the next copy position.
            dataLen = totalData.GetUpperBound(0) + 1
            firstLoop = False

        Next

        'If copying to local file, do it now
        If destinationFileName <> "" Then
            'Copy stripped file data to local file
            ConvertByteArrayToFile(totalData, destinationFileName)
        End If

        Return totalData
    End Function
    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As String)
        Dim dataLength As String
        dataLength = data.Length

        ' Sends the whole string in one command: the total size, a zero offset, then the data as a
        ' definite-length block. dataLength holds the length as text, so its own Length is the
        ' digit count, and 250 characters give ,250,0,#3250 before the data. Any reply other than
        ' 1 throws.
        Write("BASe:FILe:PUT """ & targetFile & """," & dataLength & ",0,#" & dataLength.Length & dataLength & data)
        Dim response As String = String.Empty
        Read(response)
        If response <> "1" Then
            Throw New InstrumentException("Response after writing file was not '1'")
        End If
    End Sub
    ''' <summary>
    ''' Uploads a byte array in chunks of at most 8192 bytes. Each chunk is one binary message: the
    ''' ASCII header (name, total size, offset, block prefix) followed by the raw bytes, sent
    ''' through Query. The instrument must answer with the single byte 49, ASCII 1, before the next
    ''' chunk goes out. A 20,000-byte array is sent as 8192 bytes at offset 0, 8192 at 8192 and 3616
    ''' at 16384.
    ''' </summary>
    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data() As Byte)
        Dim dataLength As Integer
        Dim command As String
        Dim header As Long
        Dim data404() As Byte
        Dim remaining As Integer
        Dim locReadPosition() As Byte

        Dim chunkSize As Integer
        Dim position As Integer
        Dim memStream As New IO.MemoryStream(data)
        Dim size As Long

        size = memStream.Length
        dataLength = CType(size, Integer)

        While dataLength <> 0
            If dataLength < &H2000 Then 'dataLength < 8192
                chunkSize = dataLength
            Else
                chunkSize = &H2000 '8192
            End If

            ' remaining is the number of bytes already sent, which is the current chunk's offset
            ' in the file.
            remaining = CInt(size - dataLength)

            command = "BASe:FILe:PUT """ & targetFile & """," & size.ToString _
                        & "," & remaining.ToString & ",#" _
                        & chunkSize.ToString.Length & chunkSize.ToString

            Try
                ReDim data404(chunkSize + command.Length)
                locReadPosition = Nothing
                Dim j As Integer
                ' Convert.ToByte(Char) throws for a character above 255, so the target file name
                ' has to stay within that range.
                For j = 0 To command.Length - 1
                    data404(j) = Convert.ToByte(command(j))
                Next

                If position <> 0 Then
                    memStream.Seek(remaining, IO.SeekOrigin.Begin)
                End If
                ' Each read advances the stream by chunkSize, so the next read starts where the
                ' previous chunk ended. The chunk bytes are placed directly after the ASCII
                ' header.
                memStream.Read(data404, command.Length, chunkSize)

                System.Threading.Thread.Sleep(50) 'Suggested

                Query(data404, locReadPosition)

                ' Any reply other than exactly one byte of value 49 stops the upload. The stream
                ' is closed and the first byte received is included in the message.
                If locReadPosition.Length <> 1 OrElse locReadPosition(0) <> 49 Then
                    memStream.Close()
                    Throw New InstrumentException("Invalid byte received (" & If(locReadPosition.Length > 0, CStr(locReadPosition(0)), "") & ") after sending data", "BASe:FILe:PUT")
                End If

            Catch ex As Exception
                ' The stream is closed on every failure path. The bare Throw rethrows the original
                ' exception with its stack intact.
                memStream.Close()

                Throw
            End Try

            dataLength -= chunkSize
        End While

        memStream.Close()

    End Sub

#End Region

#Region " Miscellaneous Setup Commands and Queries"

    Public Overridable Function GetMACAddress() As String
        ' Variable to store the response
        Dim readResponse As String = String.Empty
        Dim result As String = String.Empty

        Query(":SENSe:BASe:MACaddress?", readResponse)
        Dim j As Integer = 0
        Do
            ' Takes two characters at offsets 0, 3, 6, 9, 12 and 15, skipping the one separator
            ' character after each pair, and upper-cases the joined result. A 17-character reply
            ' therefore becomes 12 characters. A reply shorter than 17 characters throws
            ' ArgumentOutOfRangeException.
            result = result + readResponse.Substring(j, 2)
            j = j + 3

        Loop While j <= 15

        Return UCase(result)

    End Function

    Public Overridable Sub SetStorageLocation(ByVal location As StorageLocation)
        ' Sends INTernal or USB by name.
        Write(":MMEMory:MSIS " & location.ToString)
    End Sub

    Public Overridable Sub SaveSetup(ByVal fileName As String)
        ' SaveSetup and SaveTrace pass 0 before the quoted name, while the recall commands below
        ' pass 1.
        Write(":MMEMory:STORe:STATe 0,""" & fileName & """")
    End Sub

    Public Overridable Sub SaveJPEG(ByVal fileName As String)
        Write(":MMEMory:STORe:JPEG """ & fileName & """")
    End Sub

    Public Overridable Sub SaveTrace(ByVal fileName As String)
        Write(":MMEMory:STORe:TRACe 0,""" & fileName & """")
    End Sub

    Public Overridable Sub RecallSetup(ByVal fileName As String)
        ' The extension test is an exact, case-sensitive comparison, so mysetup becomes
        ' mysetup.stp before loading.
        If System.IO.Path.GetExtension(fileName) <> ".stp" Then
            fileName &= ".stp"
        End If
        Write(":MMEMory:LOAD:STATe 1,""" & fileName & """")
    End Sub

    Public Overridable Sub RecallTrace(ByVal fileName As String)
        ' Unlike RecallSetup, no extension is added, so the caller supplies the full name.
        Write(":MMEMory:LOAD:TRACe 1,""" & fileName & """")
    End Sub

    Public Overridable Sub LoadInstacalData(ByVal fileName As String)
        Write(":MMEMory:LOAD:INSTacal 1,""" & fileName & """")
        ' The load is followed by a fixed 40-second pause instead of a completion check.
        System.Threading.Thread.Sleep(40000)
    End Sub

    Public Overridable Sub SendKeyPress(ByVal keyPressValue As KeyPressEnum)
        ' & sends the numeric key code, so ENTER_KEY_DOWN goes out as :BASE:KEYPress 51.
        Write(":BASE:KEYPress " & keyPressValue)
    End Sub

#End Region

#Region " Obsolete Setup Commands and Queries"

    Public Overridable Function GetExternalSN() As String
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get test set serial number
        Query(":SENSe:BASe:EXTserial?", readResponse)
        ' The serial number is trimmed with Trim before it is returned.
        Return Trim(readResponse)

    End Function

#End Region

#Region "Application-Based Commands & Queries - VNA"

    ''' <summary>
    ''' Queries a device version or identifier by its numeric DeviceID and reformats the reply
    ''' according to the member. Members not listed in the Select return the raw reply, untrimmed.
    ''' </summary>
    Public Overridable Function GetDeviceInfo(ByVal deviceID As DeviceID) As String
        If SimulationMode Then Return SIMULATION_DEFAULT_VERSION

        Dim response As String = String.Empty

        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & deviceID, response)

        Select Case deviceID
            Case DeviceID.DEV_CPU_FPGA_VERSION, DeviceID.DEV_CLK_VERSION, DeviceID.DEV_DEC_VERSION, DeviceID.DEV_MEZZ_FPGA_VERSION, DeviceID.DEV_SPA_FPGA, DeviceID.DEV_DSP_FPGA, DeviceID.DEV_MWVNA_DSP_FPGA, DeviceID.DEV_PIM_FPGA
                ' These FPGA versions are reported as hundredths above 1, so a raw 23 becomes 1 +
                ' 0.23 and is formatted as 1.23. Val reads only the leading number, so trailing
                ' text is ignored, and an unparsable reply comes out as 1.00.
                response = CType(1 + (Val(response) / 100), String)
                response = Format(Val(response), "#.00")
            Case DeviceID.DEV_TG_FPGA
                ' No offset is added here, so a raw 150 becomes 1.50. Because # prints no leading
                ' zero, a raw 5 gives .05.
                response = CType(Val(response) / 100, String)
                response = Format(Val(response), "#.00")
            Case DeviceID.DEV_MWVNA_FPGA
                response = FormatVersion(Convert.ToDouble(response))
            Case DeviceID.DEV_SPA_SN, DeviceID.DEV_VNA_SN, DeviceID.DEV_TG_SN, DeviceID.DEV_MWVNA_SN
                ' Serial numbers are padded on the left with zeros to 8 characters, so 12345
                ' becomes 00012345; longer replies are left as they are.
                response = response.PadLeft(8, "0"c)
        End Select

        Return response
    End Function


#Region "26MHz Tuning"

    ''' <summary>
    ''' Setting 26MHz DAC
    ''' </summary>
    ''' <param name="value">Value of 26MHz DAC</param>
    Public Overridable Sub Set26MHzDAC(ByVal value As Long)
        ' Set26MHzDAC and Set26MHzVNADAC send the same MBTune command, and both getters read it
        ' back with CType to Long.
        Write(":SENSe:BASe:REFerence:MBTune " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function Get26MHzDAC() As Long
        Dim result As String = ""
        Query(":SENSe:BASe:REFerence:MBTune?", result)
        Return CType(result, Long)
    End Function

#End Region

#Region "Service Mode"

    ''' <summary>
    ''' To lock or unlock the Service command group to make safety command
    ''' </summary>
    ''' <param name="lockState">Lock state</param>
    Public Overridable Sub LockModelForService(ByVal lockState As State)
        ' Sends the lock command with a final argument of 1 for State.ON and 0 for any other
        ' state, then pauses.
        If lockState = State.ON Then
            Write(":DEBug:SYSTem:LOCK '<SERVICE_PASSWORD>',1")
        Else
            Write(":DEBug:SYSTem:LOCK '<SERVICE_PASSWORD>',0")
        End If
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#Region "Battery Information"

    ''' <summary>
    ''' Gets battery Information: external supply, installed, fault, charging and remaining charge of both batteries.
    ''' </summary>
    ''' <param name="info">BatteryInformation in a structure</param>
    ''' <returns>True if sucessfully retrieved</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBatteryInfoSonic(ByRef info As BatteryInformationSonic) As Boolean
        Dim response As String = String.Empty
        Query(":SENSe:BASe:BATTeryinfo?", response)
        ' Pauses for MINOR_VERSION_OFFSET milliseconds, 10 seconds, after the query and before
        ' parsing.
        System.Threading.Thread.Sleep(MINOR_VERSION_OFFSET)

        'Split based on first greater than sign (">")
        ' Example response "<SERVICE_PASSWORD>  1, 1, 0, 0, 100, 0, 1, 0, 100 "
        Dim parameter() As String = Split(response, ">")

        'Verify at least one greater than sign was found
        If parameter.Length <> 2 Then Return False

        'Split parameters based on commas
        Dim parameters() As String = Split(parameter(1), ",")
        ' The check above passes only a reply containing exactly one >. The text after it must
        ' then split into exactly nine comma fields; otherwise the method returns False and leaves
        ' info untouched.
        If parameters.Length <> 9 Then Return False

        'Parse data
        Try

            ' Fields are assigned by position with implicit string-to-Integer conversion, which
            ' tolerates surrounding spaces such as 100 with a trailing blank. A non-numeric field
            ' raises an exception that is rethrown as InstrumentException carrying the raw reply.
            info.ExtSupplyPresent = parameters(0)
            info.Batt1Installed = parameters(1)
            info.Batt1Fault = parameters(2)
            info.Batt1Charging = parameters(3)
            info.PercentChargeRemaining1 = parameters(4)
            info.Batt2Installed = parameters(5)
            info.Batt2Fault = parameters(6)
            info.Batt2Charging = parameters(7)
            info.PercentChargeRemaining2 = parameters(8)

        Catch ex As Exception
            Throw New InstrumentException("Failed to get battery information" & vbNewLine & "Response: " & response)
        End Try

        Return True

    End Function

#End Region

    Public Overridable Sub SetAudioState(ByVal audioState As State)
        ' & sends the State's numeric value, and the readback compares against that same integer.
        Write(":SENSe:BASe:VOLume:AUDio " & audioState)
        ValidateQueryResponse(":SENSe:BASe:VOLume:AUDio", CInt(audioState), "Set Audio State")
    End Sub

    Public Overridable Sub SetBrightnessLevel(ByVal level As Integer)
        ' Levels from 0 to 10 inclusive are accepted, checked before anything is sent.
        If level < 0 Or level > 10 Then
            Throw New InstrumentException("Brightness level is invalid", New ArgumentException("Brightness level must be between 0 and 10", "level"))
        End If
        Write(":SENSe:BASe:BRIGhtness " & level)
    End Sub

    Public Overridable Function GetDeviceInfoSonic(ByVal deviceID As DeviceIDSonic) As String
        If SimulationMode Then Return SIMULATION_DEFAULT_VERSION

        Dim response As String = String.Empty

        ' Sends the numeric DeviceIDSonic value and returns the trimmed reply without the
        ' reformatting GetDeviceInfo applies.
        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & deviceID, response)

        Return Trim(response)
    End Function

    ''' <summary>
    ''' Setting Temporary SN to Module (moduleSN) to reallocate previously assigned SN to Board
    ''' </summary>
    ''' <param name="moduleSN">Previously assigned Module SN</param>
    Public Overridable Sub SetSonicModuleSN(ByVal moduleSN As String)
        Write("SENSe:BASe:OPTserial " & moduleSN)
        ' The readback compares the reply with moduleSN exactly as passed.
        ValidateQueryResponse("SENSe:BASe:OPTserial", moduleSN, "Set Module SN")
    End Sub

    Public Overridable Sub LoadKeyPadTest()
        ' LoadKeyPadTest and SetTouchScreenDisplay only start the instrument-side test through
        ' WriteOPC; no result is read.
        WriteOPC("BASe:KEYPadtest", 60)
    End Sub

    Public Overridable Sub SetTouchScreenDisplay()
        WriteOPC("SENSe:BASe:TOUChtest", 60)
    End Sub


    Public Overridable Sub SetLEDPowerState(ByVal state As PowerLEDState)
        ' Sends the PowerLEDState name without its underscore, so _INT goes out as INT.
        WriteOPC("DEBug:LED:TEST:POWer " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overridable Sub SetLEDChargeColor(ByVal color As ChargeLEDColor)
        WriteOPC("DEBug:LED:TEST:CHARging " & color.ToString, 60)
    End Sub

    Public Overridable Sub SetBacklightState(ByVal state As State)
        ' Sends the State name without its first character.
        WriteOPC("DEBug:BACKlight:TEST " & state.ToString.Remove(0, 1), 60)
    End Sub

    Public Overridable Sub StartLEDTest()
        WriteOPC("DEBug:LED:TEST:STARt", 60)
    End Sub

    Public Overridable Sub StopLEDTest()
        WriteOPC("DEBug:LED:TEST:END", 60)
    End Sub

    Public Overridable Function IO_PutFileSonic(ByVal targetFile As String, ByVal data As String) As Boolean
        Dim dataLength As String
        dataLength = data.Length

        ' Same block layout as IO_PutFile(String), but sent as a query with PUT?. It returns False
        ' instead of throwing when the reply is not 1.
        Write("BASe:FILe:PUT? """ & targetFile & """," & dataLength & ",0,#" & dataLength.Length & dataLength & data)
        Dim response As String = String.Empty
        Read(response)
        If response = "1" Then
            Return True
        Else
            Return False

        End If
    End Function


    Overridable Sub SetRemoteLockOut(ByVal isRemoteLockoutMode As Boolean)
        Dim remoteLockoutValue As Integer = 0
        If isRemoteLockoutMode Then
            remoteLockoutValue = 1
        Else
            remoteLockoutValue = 0
        End If

        ' Sends 1 to lock the front panel for remote control and 0 to release it, as a number.
        WriteOPC("BASe:REMote " & remoteLockoutValue.ToString, 60)
        '1 Turn on Remote lockout so  front panel is locked
        '0 means that Local lockout so  front panel is unlocked
    End Sub

#End Region

#End Region

#Region "Helper Routines - Internal"
    ''' <summary>
    ''' Parses a definite-length block header from raw bytes. Byte 1 is the ASCII count of length
    ''' digits, the next that many bytes are the ASCII length, and the payload follows. For #512345
    ''' followed by data, the count is 5, the length is 12345, headerLength becomes 7, and the 12345
    ''' bytes after the header are returned. Bytes past the declared length are dropped, and an
    ''' array shorter than declared throws.
    ''' </summary>
    Private Function StripFileHeader(ByVal sourceData() As Byte, ByRef headerLength As Integer) As Byte()
        Dim sizeLength As Integer
        Dim sizeString As String
        Dim position As Integer
        Dim newFileSize As Long
        Dim newData() As Byte

        'Get number of characters in length
        sizeLength = Convert.ToInt32(Chr(sourceData(1)).ToString)

        'Get length part of data, IEEE-488.2 #16123456789^ = 6 represents 6 characters
        sizeString = String.Empty
        Dim i As Integer
        For i = 0 To sizeLength - 1
            sizeString = String.Concat(sizeString, Chr(sourceData(i + 2)).ToString)
        Next

        'Convert length to integer
        newFileSize = sizeString

        'Get position to start reading data
        headerLength = sizeLength + 2
        position = headerLength

        'Redimension array to the new size
        ReDim newData(newFileSize - 1)

        'Copy actual data into new data array
        Array.Copy(sourceData, position, newData, 0, newFileSize)

        Return newData
    End Function

    ''' <summary>
    ''' Finds a file's size in the BASe:DIRectory:TREE listing. Each CRLF-separated line is split on
    ''' single spaces, and fields 0 and 1 are joined as /name.ext and compared case-insensitively
    ''' with fileName. A line LOG TXT x 2048 matches /log.txt and gives 2048. The first match wins.
    ''' </summary>
    Private Function GetFileSize(ByVal fileName As String) As Long
        Dim treeOutput As String = String.Empty
        Dim file() As String
        Dim findFile() As String
        Dim currentLine As String
        Dim result As String = String.Empty

        Query("BASe:DIRectory:TREE", treeOutput)
        file = Split(treeOutput, vbCrLf)

        For Each currentLine In file
            findFile = currentLine.Split(New Char() {" "c})
            If String.Concat("/", findFile(0), ".", findFile(1)).ToUpper = fileName.ToUpper Then
                result = findFile(3).Trim
                Exit For
            End If
        Next
        ' When no line matches, result stays empty and Convert.ToInt64 throws FormatException, so
        ' IO_GetFile fails at this point.
        Return Convert.ToInt64(result)
    End Function

    Private Sub ConvertByteArrayToFile(ByVal data() As Byte, ByVal destinationFileName As String)
        ' FileMode.Create creates the file or overwrites an existing one of the same name.
        Dim fs As New IO.FileStream(destinationFileName, IO.FileMode.Create, IO.FileAccess.Write)
        fs.Write(data, 0, data.Length) 'Write data to file
        fs.Close() 'Close file
    End Sub

    ''' <summary>
    ''' Renders a packed version number as a letter and dotted parts. 101020003 is above the test
    ''' offset, so it becomes T with 1020003 left. That leaves revision 3, minor ((1020003 - 3) mod
    ''' 1000000) / 10000 = 2 and major 1, giving T1.02.0003.
    ''' </summary>
    Private Function FormatVersion(ByVal versionNumber As Double) As String
        Dim formattedVersion As String
        Dim verType As String

        ' The comparison is strictly greater, so exactly 100000000 is treated as a release build
        ' with major version 100.
        If versionNumber > TEST_VERSION_OFFSET Then
            versionNumber -= TEST_VERSION_OFFSET
            verType = "T"
        Else
            verType = "V"
        End If

        Dim minorVersion As Integer
        Dim majorVersion As Integer
        Dim revisionCode As Integer

        ' The minor number is padded to two digits and the revision to four, so minor 5 prints as
        ' 05.
        revisionCode = versionNumber Mod MINOR_VERSION_OFFSET
        minorVersion = ((versionNumber - revisionCode) Mod MAJOR_VERSION_OFFSET) / MINOR_VERSION_OFFSET
        majorVersion = (versionNumber - (versionNumber Mod MAJOR_VERSION_OFFSET)) / MAJOR_VERSION_OFFSET

        formattedVersion = verType & majorVersion & "." & (minorVersion.ToString).PadLeft(2, "0"c)

        ' revisionCode is used as a Boolean, so a zero revision is left off: 2050000 gives V2.05,
        ' while 2050012 gives V2.05.0012.
        If revisionCode Then
            formattedVersion &= "." & (revisionCode.ToString).PadLeft(4, "0"c)
        End If

        Return formattedVersion
    End Function

    Private Function ConstructLegacyCommand(ByVal requestType As Integer, ByVal cmdParam As Integer, ByVal parameter As Double) As String

        ' Builds a LEG? query of the form requestType,cmdParam,parameter from the plain ToString
        ' text of each argument.
        Return ("LEG? " & requestType.ToString & "," & cmdParam.ToString & "," & parameter.ToString)

    End Function

    Public Overridable Sub ClearFailCounters()
        ' Clears the counters with a pause; GetFailCounters returns the count reply raw.
        Write("SYSTem:ERRor:CFCs")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetFailCounters() As String
        Dim response As String = ""
        Query("SYSTem:ERRor:COUNt?", response)
        Return response
    End Function

    Public Overridable Function GetExternalReferenceStatus() As Boolean
        Dim status As String = ""
        Query(":SENSe:BASe:REFerence:LOCKed?", status)
        ' CType accepts 0 or 1 and True or False as text; anything else throws
        ' InvalidCastException.
        Return CType(status, Boolean)
    End Function

    Public Overridable Sub HoldSweep(ByVal state As State)
        ' Sends the State name without its first character. SetHoldFunction instead spells out ON
        ' or OFF and rejects any other value.
        WriteOPC(":INIT:HOLD " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <param name="response">reading data</param>
    Public Overridable Sub VNASelfTest(ByVal selfTestType As VNASelfTestType, ByRef response As String)
        'Return reading data 
        Dim cmdString As String

        ' POWERON and EXTENDED add a suffix to the self-test query. Every other type, including
        ' the radio-standard ones, sends the bare query.
        If selfTestType = VNASelfTestType.POWERON Then
            cmdString = "SENSe:APPLication:TST? PWRon"
        ElseIf selfTestType = VNASelfTestType.EXTENDED Then
            cmdString = "SENSe:APPLication:TST? EXT"
        Else
            cmdString = "SENSe:APPLication:TST?"
        End If

        'Read the self test result (SENSe:APPLication:TST?)
        Write(cmdString)

        ' Waiting for self test result.
        Dim loopCount As Integer = 0
        Dim maxLoops As Integer = 0

        ' Before the first read, waits up to maxLoops times 100 ms: 30 seconds for EXTENDED, half
        ' a second otherwise. The wait ends early once CancelRequest becomes true.
        If selfTestType = VNASelfTestType.EXTENDED Then
            maxLoops = 300
        Else
            maxLoops = 5
        End If

        While (Not CancelRequest And loopCount < maxLoops)
            'Wait for 100ms
            System.Threading.Thread.Sleep(100)
            loopCount = loopCount + 1
        End While

        ' Read Self Test Result.
        response = "" ' Read Self Test Result.
        ' Empty reads are retried every 100 ms. loopCount restarts at zero after the wait, and the
        ' test throws once it passes 100, so every test type gets about 100 reads.
        loopCount = 0
        While (True)
            Read(response)
            If Not String.IsNullOrEmpty(response) Then
                Exit While
            End If
            ' A cancel during reading returns at once, with whatever the last read left in
            ' response, and skips the follow-up result query.
            If CancelRequest Then
                Return
            End If
            loopCount = loopCount + 1
            If loopCount > 100 Then
                Throw New InstrumentException("Self test timed out: " & cmdString)
            End If
            System.Threading.Thread.Sleep(100)
        End While

        ' Some self tests have extra reading data to be read (SENSe:APPLication:TST:RESult?)
        If selfTestType = VNASelfTestType.EXTENDED Or selfTestType = VNASelfTestType.P25 Or selfTestType = VNASelfTestType.NXDN _
            Or selfTestType = VNASelfTestType.DMR Or selfTestType = VNASelfTestType.PTC Or selfTestType = VNASelfTestType.NBFM _
            Or selfTestType = VNASelfTestType.TETRA Or selfTestType = VNASelfTestType.DPMR Or selfTestType = VNASelfTestType.PTCACSES Then

            ' For these types the first reply is replaced by the :SENSe:APPLication:TST:RESult?
            ' reply, so the caller only receives the detailed result.
            Query(":SENSe:APPLication:TST:RESult?", response)

        End If

    End Sub

#Region "Set/Get Calibration Correction Type"


    Public Overridable Sub SetCalibrationCorrectionType(ByVal calType As VNACalibrationCorrectionType)
        Dim cmdString As String = ""

        ' Only the two defined members are accepted; an out-of-range value throws before anything
        ' is sent.
        Select Case calType
            Case VNACalibrationCorrectionType.FLEX
                cmdString = ":CORRection:TYPe FLEX"
            Case VNACalibrationCorrectionType.STANDARD
                cmdString = ":CORRection:TYPe STANDARD"
            Case Else
                Throw New InstrumentException("Calibration type is invalid", New ArgumentException("VNA Calibration Type: " & CType(calType, Integer).ToString, "calType"))

        End Select

        WriteOPC(cmdString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetCalibrationCorrectionType() As VNACalibrationCorrectionType
        Dim readString As String = String.Empty

        ' The reply is upper-cased and searched as a substring: any reply containing FLEX is FLEX,
        ' which is checked before STAN. A reply containing neither throws.
        Query(":SENSe:CORRection:TYPe?", readString)

        readString = readString.ToUpper

        If InStr(readString, "FLEX") > 0 Then
            Return VNACalibrationCorrectionType.FLEX
        ElseIf InStr(readString, "STAN") > 0 Then
            Return VNACalibrationCorrectionType.STANDARD
        Else
            Throw New InstrumentException("Unrecognized 'Calibration Type' received (" & readString & ")", ":SENSe:CORRection:TYPe?")
        End If
    End Function

#End Region

    Public Sub SetCalibrationType(ByVal calType As MWVNACalibrationType)
        Dim cmdString As String = ""
        ' Each member maps to its own keyword on :CORRection:COLLect:TYPE. An out-of-range value
        ' throws before anything is sent.
        Select Case calType
            Case MWVNACalibrationType.FULL_2_PORT
                cmdString = ":CORRection:COLLect:TYPE RF2P"
            Case MWVNACalibrationType.FULL_S11_PORT1
                cmdString = ":CORRection:COLLect:TYPE RFP1"
            Case MWVNACalibrationType.FULL_S22_PORT2
                cmdString = ":CORRection:COLLect:TYPE RFP2"
            Case MWVNACalibrationType.FULL_S11_S22
                cmdString = ":CORRection:COLLect:TYPE RFBP"
            Case MWVNACalibrationType.S21_TRANSMISSION_PATH
                cmdString = ":CORRection:COLLect:TYPE TRFP"
            Case MWVNACalibrationType.S12_TRANSMISSION_PATH
                cmdString = ":CORRection:COLLect:TYPE TRRP"
            Case MWVNACalibrationType.S21_S12_TRANSMISSION_PATH
                cmdString = ":CORRection:COLLect:TYPE TRBP"
            Case MWVNACalibrationType.S11_REFLECTION_PATH
                cmdString = ":CORRection:COLLect:TYPE RRP1"
            Case MWVNACalibrationType.S22_REFLECTION_PATH
                cmdString = ":CORRection:COLLect:TYPE RRP2"
            Case MWVNACalibrationType.S11_S22_REFLECTION_PATH
                cmdString = ":CORRection:COLLect:TYPE RRBP"
            Case MWVNACalibrationType.S11_S21_FORWARD_PATH
                cmdString = ":CORRection:COLLect:TYPE 2PFP"
            Case MWVNACalibrationType.S22_S12_REVERSE_PATH
                cmdString = ":CORRection:COLLect:TYPE 2PRP"
            Case Else
                Throw New InstrumentException("Calibration type is invalid", New ArgumentException("MWVNA Calibration Type: " & CType(calType, Integer).ToString, "calType"))
        End Select
        WriteOPC(cmdString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overridable Sub SetConnectorType(ByVal portNumber As Integer, ByVal connType As CoaxConnector)
        Dim cmdString As String = ""
        ' The port number is appended to CONNector. The 7/16 members are spelled out without the
        ' underscore their enum names need, and every other member goes out by name.
        Select Case connType
            Case CoaxConnector._716Male
                cmdString = ":CORRection:COLLect:CONNector" & portNumber.ToString & " 716Male"
            Case CoaxConnector._716Female
                cmdString = ":CORRection:COLLect:CONNector" & portNumber.ToString & " 716Female"
            Case Else
                cmdString = ":CORRection:COLLect:CONNector" & portNumber.ToString & " " & connType.ToString
        End Select
        WriteOPC(cmdString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overloads Overridable Sub SetConnectorType(ByVal portNumber As Integer, ByVal connType As WaveguideConnector)

        ' Waveguide members are sent by name with the port number in the mnemonic.
        WriteOPC(":CORRection:COLLect:CONNector" & portNumber.ToString & " " & connType.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Overridable Sub SetCalibrationLineType(ByVal calLineType As CalibrationLineType)

        ' Sends COAX or WGUide by name on :CORRection:COLLect:MEDium.
        WriteOPC(":CORRection:COLLect:MEDium " & calLineType.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Performs Calibration
    ''' </summary>
    ''' <param name="calSteps">Cal Steps for Port number. NOTE: OPEN, SHORT , LOAD and THRU do not required any slot number. However ISOLation and INITialize need to pass slot Number along with portNumber.</param>
    ''' <param name="portNumber">Port Number</param>
    Overridable Sub PerformCalibrationStep(ByVal calSteps As CalibrationSteps, ByVal portNumber As Integer)

        ' Sends the step name without its underscore, followed by the port, so _LOAD on port 2
        ' gives :CORRection:COLLect:ACQUire LOAD,2.
        WriteOPC(":CORRection:COLLect:ACQUire " & calSteps.ToString.Remove(0, 1) & "," & CStr(portNumber), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Overridable Sub PerformCalibrationStep(ByVal calSteps As CalibrationSteps)
        ' This overload takes no port and uses a different command path, with the step name as the
        ' final mnemonic, for example :SENSe:CORRection:COLLect:INITialize.
        WriteOPC(":SENSe:CORRection:COLLect:" & calSteps.ToString.Remove(0, 1), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Overridable Sub PerformCalibrationSonicInstaCal()
        ' Starts the InstaCal calibration through WriteOPC and pauses; no status is read.
        WriteOPC(":SENSe:CORRection:INSTacal:CALibrate", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub


    Overridable Function GetCalibrationStepStatus(ByVal calSteps As CalibrationSteps, ByVal portNumber As Integer) As Boolean
        Dim status As String = "0"

        ' The status query repeats the step name and port used by PerformCalibrationStep. The
        ' reply must convert to Boolean, so 0/1 or True/False are accepted.
        Query(":CORRection:COLLect:ACQUire:STATus? " & calSteps.ToString.Remove(0, 1) & "," & portNumber.ToString, status)
        Return CType(status, Boolean)
    End Function


    Overridable Function GetCalibrationStepStatus() As CalibrationStepStatus
        Dim status As String = "0"

        Query(":CORRection:COLLect:STATus?", status)
        ' The numeric reply is converted to CalibrationStepStatus by value. A number outside 0 to
        ' 4 still converts, to an unnamed value.
        Return CType(status, CalibrationStepStatus)
    End Function

    Overridable Function GetCalibrationStepStatus(ByVal calSteps As CalibrationSteps) As Boolean
        Dim status As String = "0"

        ' Queries the status of a step named the same way as the portless PerformCalibrationStep
        ' overload, and converts the reply to Boolean.
        Query(":CORRection:COLLect:STATus? " & calSteps.ToString.Remove(0, 1), status)
        Return CType(status, Boolean)
    End Function
    Overridable Function GetCalibrationState() As CalibrationState
        Dim status As String = "0"

        Query(":CALibration:STATe?", status)
        ' Enum.Parse accepts a numeric string, so a reply of 5 gives S11 Or S21. Comma-separated
        ' names would also parse.
        Return CType([Enum].Parse(GetType(CalibrationState), status), CalibrationState)
    End Function
    Overridable Sub CalculateCalibrationData()

        ' Saving the collected data is followed by a fixed 6-second pause.
        WriteOPC(":CORRection:COLLect:SAVe", 60)
        System.Threading.Thread.Sleep(6000)

    End Sub


#End Region

#Region " Sweep Commands"

    Public Sub SetSweepType(ByVal sweepType As Rendalor_HandHeld_SH.SweepType)
        ' Sends SINGle or CONTinuous after removing the underscore.
        WriteOPC(":SWEep:TYPE " & sweepType.ToString.Remove(0, 1), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Overridable Sub SetContinuousSweep(ByVal state As State)
        ' Sends the State name without its first character on :INIT:CONT.
        WriteOPC(":INIT:CONT " & state.ToString.Remove(0, 1), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#End Region

#Region " Set/Get Trace Data - Binary"

    Overrides Function GetTraceDataLogMag(ByVal numOfPoints As Integer, ByRef logMagValue() As Decimal) As String
        ' Reads trace 1 with the 1M multiplier, so every value is divided by 1,000,000 before
        ' conversion. Only the log-magnitude array reaches the caller, along with the raw reply.
        Return GetTraceData("1", numOfPoints, logMagValue, , , , DataMultiplier._1M)
    End Function

    ''' <summary>
    ''' Reads a trace of comma-separated real/imaginary pairs inside a definite-length block and
    ''' derives log magnitude in dB and phase in degrees for each point. The four output arrays are
    ''' replaced, each with numOfPoints entries, and the raw reply text is returned. In simulation
    ''' the reply comes from GenerateRandomTraceData instead of the instrument.
    ''' </summary>
    Public Overridable Function GetTraceData(ByVal traceName As String, ByVal numOfPoints As Integer, _
                                             Optional ByRef logMagValue() As Decimal = Nothing, _
                                             Optional ByRef phaseValue() As Decimal = Nothing, _
                                             Optional ByRef realValue() As Decimal = Nothing, _
                                             Optional ByRef imagValue() As Decimal = Nothing, _
                                             Optional ByVal dataMultiplier As DataMultiplier = Rendalor_HandHeld_SH.DataMultiplier._1) As String
        Dim result As String = ""
        If SimulationMode Then
            result = GenerateRandomTraceData(numOfPoints)
        Else
            'Send command to read the data
            Write(":TRACe:DATA? " & traceName)
            System.Threading.Thread.Sleep(50)

            'Read trace data
            Read(result)

            ' For #6005431 and so on, the second character gives 6 length digits, the next six
            ' give 5431, and the expected total is 2 + 6 + 5431 = 5439 characters. A shorter first
            ' read is followed by further reads appended until that length is reached.
            Dim numOfCharacterForDataLention As Integer = CType(Mid(result, 2, 1), Integer)
            Dim dataLentgh As Integer = CType(Mid(result, 3, numOfCharacterForDataLention), Integer)

            Dim expectedDataLength As Integer = 2 + numOfCharacterForDataLention + dataLentgh


            If result.Length < expectedDataLength Then
                Dim tmp As String
                Do
                    tmp = String.Empty
                    Read(tmp)
                    result &= tmp
                Loop While result.Length < expectedDataLength
            End If

        End If

        Dim phase As New List(Of Decimal)
        Dim imag As New List(Of Decimal)
        Dim real As New List(Of Decimal)
        Dim mag As New List(Of Decimal)

        ' Parse the data
        Dim data() As String = Split(result, ",")

        ' The payload ends with a comma, so N points split into 2N values plus one trailing empty
        ' element. Any other count throws before parsing; 3 points, for example, need exactly 7
        ' elements.
        If data.Length <> (numOfPoints * 2) + 1 Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            ' discard the header first
            Dim headerLength As Integer = 2 + CType(Mid(data(0), 2, 1), Integer)
            ' The first element holds the header and the first real value fused together. Dropping
            ' 2 + digit-count characters leaves the number, so #6005431-12.5 becomes -12.5.
            Dim realShow As Decimal = CDec(Right(data(0), data(0).Length - headerLength))
            Dim imagShow As Decimal = CDec(data(1))

            If dataMultiplier = Rendalor_HandHeld_SH.DataMultiplier._1M Then
                realShow = realShow / 1000000
                imagShow = imagShow / 1000000
            End If

            ' A zero real part is replaced by 1e-9 before conversion. Both parts zero then give a
            ' magnitude of 1e-9, which is -180 dB instead of the logarithm of zero, and the phase
            ' takes the positive-real branch. The replaced value is also what ends up in
            ' realValue.
            If realShow = 0 Then
                realShow = 0.000000001D
            End If

            Dim magShow As Decimal = ConvertToLogMag(realShow, imagShow)
            Dim phaseShow As Decimal = ConvertToPhase(realShow, imagShow)

            real.Add(realShow)
            imag.Add(imagShow)

            mag.Add(ConvertStringToDecimal(magShow))
            phase.Add(ConvertStringToDecimal(phaseShow))

            ' Remaining pairs start at index 2. The last pass reads indexes 2N-2 and 2N-1, so the
            ' trailing empty element is never converted.
            For i As Integer = 2 To numOfPoints * 2 - 1 Step 2

                realShow = CDec(data(i))
                imagShow = CDec(data(i + 1))

                If dataMultiplier = Rendalor_HandHeld_SH.DataMultiplier._1M Then
                    realShow = realShow / 1000000
                    imagShow = imagShow / 1000000
                End If

                If realShow = 0 Then
                    realShow = 0.000000001D
                End If

                magShow = ConvertToLogMag(realShow, imagShow)
                phaseShow = ConvertToPhase(realShow, imagShow)

                real.Add(realShow)
                imag.Add(imagShow)

                mag.Add(ConvertStringToDecimal(magShow))
                phase.Add(ConvertStringToDecimal(phaseShow))
            Next

            ' The outputs are assigned only after every point has parsed. A failure anywhere in
            ' the loop leaves the caller's arrays untouched and surfaces as InstrumentException.
            realValue = real.ToArray
            imagValue = imag.ToArray
            logMagValue = mag.ToArray
            phaseValue = phase.ToArray
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        Return result
    End Function
#End Region

#Region "Bias Tee"
    ''' <summary>
    ''' To enable/disable the internal use of Bias Tee at output port #1.
    ''' </summary>
    ''' <param name="state">OFF | External | INTernal</param>
    Public Overridable Sub SetBiasTeeState(ByVal state As BiasTeeState)
        ' Sends the BiasTeeState name and then waits a fixed 2 seconds.
        WriteOPC(":INPut:BIAS:STAT " & state.ToString, 60)
        System.Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Specify the port for the bias
    ''' </summary>
    ''' <param name="portNumber">bias port number (1 to 5)</param>
    Public Overridable Sub SelectBiasTeePort(ByVal portNumber As Integer)
        ' Ports 1 to 5 are accepted, checked before anything is sent. The voltage, current-limit
        ' and external getters below apply the same range.
        If portNumber < 1 Or portNumber > 5 Then
            Throw New InstrumentException("Bias Tee Port Number must be within 1 to 5")
        End If
        WriteOPC(":INPut:BIAS:PORt:SELect " & portNumber.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SelectDomain(ByVal traceNumber As Integer, ByVal domain As DomainType)
        ' The trace number goes into the TRACe mnemonic and the domain is sent by name.
        WriteOPC(":SENSe:TRACe" & traceNumber.ToString & ":DOMain " & domain.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetBiasTeeVoltage(ByVal portNumber As Integer, ByVal voltage As Single)
        If portNumber < 1 Or portNumber > 5 Then
            Throw New InstrumentException("Bias Tee Port Number must be within 1 to 5")
        End If
        ' The voltage is rounded to one decimal place, so 12.34 is sent as 12.3.
        WriteOPC(":INPut" & portNumber.ToString & ":BIAS:VOLTage " & Math.Round(CDbl(voltage), 1), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetBiasTeeCurrentLimit(ByVal portNumber As Integer, ByVal currentLimit As Single)
        If portNumber < 1 Or portNumber > 5 Then
            Throw New InstrumentException("Bias Tee Port Number must be within 1 to 5")
        End If
        ' The current limit is rounded down to a whole number, so 350.9 is sent as 350.
        WriteOPC(":INPut" & portNumber.ToString & ":BIAS:CURRent " & Math.Floor(CDbl(currentLimit)), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Function GetInteralBiasTeeCurrent(Optional ByVal portNumber As Integer = 1) As Decimal
        Dim cCurrentValue As String = ""
        ' The internal getters take a port number with no range check, unlike the external ones.
        ' CType throws InvalidCastException on non-numeric text.
        Query(":INPut" & portNumber.ToString & ":BIAS:CURRent?", cCurrentValue)
        Return CType(cCurrentValue, Decimal)
    End Function
    Public Overridable Function GetInternalBiasTeeVoltage(Optional ByVal portNumber As Integer = 1) As Decimal
        Dim cCurrentValue As String = ""
        Query(":INPut" & portNumber.ToString & ":BIAS:VOLTage?", cCurrentValue)
        Return CType(cCurrentValue, Decimal)
    End Function
    Public Overridable Function IsInternalBiasTeeTripped() As Boolean
        Dim biasState As String = ""
        Query(":INPut:BIAS:INTernal:TRIPped:STATe?", biasState)
        ' CType accepts 0/1 or True/False; the same applies to IsExternalBiasTeeTripped.
        Return CType(biasState, Boolean)
    End Function

    Public Overridable Function GetExternalBiasTeeCurrent(Optional ByVal portNumber As Integer = 1) As Decimal
        If portNumber < 1 Or portNumber > 5 Then
            Throw New InstrumentException("Bias Tee Port Number must be within 1 to 5")
        End If
        Dim cCurrentValue As String = ""
        ' The port number goes into the INPut mnemonic. The reply is converted with CType to
        ' Decimal.
        Query(":INPut" & portNumber.ToString & ":BIAS:EXTernal:CURRent?", cCurrentValue)
        Return CType(cCurrentValue, Decimal)
    End Function
    Public Overridable Function GetExternalBiasTeeVoltage(Optional ByVal portNumber As Integer = 1) As Decimal
        If portNumber < 1 Or portNumber > 5 Then
            Throw New InstrumentException("Bias Tee Port Number must be within 1 to 5")
        End If
        Dim cVoltageValue As String = ""
        Query(":INPut" & portNumber.ToString & ":BIAS:EXTernal:VOLTage?", cVoltageValue)
        Return CType(cVoltageValue, Decimal)
    End Function
    Public Overridable Function IsExternalBiasTeeTripped() As Boolean
        Dim biasState As String = ""
        Query(":INPut:BIAS:EXTernal:TRIPped:STATe?", biasState)
        Return CType(biasState, Boolean)
    End Function

#End Region


#Region "Group Delay"

    ''' <summary>
    ''' Returns the trace data in array format
    ''' 1: Frequency, real, imaginary
    ''' </summary>
    ''' <param name="traceData">Array that will store trace data values</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetTraceData(ByVal traceNumber As Integer, ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), _
                                        Optional ByRef real As List(Of Double) = Nothing, _
                                        Optional ByRef imaginary As List(Of Double) = Nothing, _
                                        Optional ByRef phase As List(Of Double) = Nothing)
        ' This overload reads :TRACe:DATA? with a trace number and completes a short read the same
        ' way as the string overload. It then hands the values to ParseDataAsComplexNumbers, which
        ' fills traceData with dB values and the optional lists with real, imaginary and phase.
        Dim readString As String = ""
        Dim cmdString As String = ":TRACe:DATA? " & traceNumber


        'Send command to read the data
        Write(cmdString)
        System.Threading.Thread.Sleep(50)

        'Read trace data
        Read(readString)
        Dim data() As String = Split(readString, ",")
        If String.IsNullOrEmpty(readString) Or data.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", cmdString)
        End If

        ' The header check comes first, so a reply without a block header fails with a clear
        ' message instead of a cast error in the lines below.
        If Not data(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", cmdString)
        End If

        'Header format is described in section 3.2.2 of the IEEE-488.2 specification
        'The value returned depends on how many lengths are returned, #19,123456789, and #216,1234567890000000
        Dim byteCount As Integer = CInt(Mid(readString, 2, 1))
        ' For #216, the second character announces 2 length digits, which read 16, so 16 + 2 + 2 =
        ' 20 characters are expected in total.
        Dim totalLength As Integer = CInt(Mid(readString, 3, byteCount))
        Dim expectedDataLength As Integer = totalLength + byteCount + 2

        'Loop to read the rest of the message in case this isn't all the information this function expects, based on what current header says
        If readString.Length < expectedDataLength Then
            Dim additionalData As String
            Do
                additionalData = String.Empty
                Read(additionalData)
                readString &= additionalData
            Loop While readString.Length < expectedDataLength
        End If


        ' Parse the data
        data = Split(readString, ",")
        Try
            ' The reply is split again after the extra reads, so values that arrived late are
            ' included in the parse.
            ParseDataAsComplexNumbers(data, numDatapoints, traceData, real, imaginary, phase)
        Catch ex As Exception
            Throw New InstrumentException("Error processing data", cmdString, ex)
        End Try
    End Sub

    Public Overridable Sub GetTraceDataGroupDelay(ByRef traceData As List(Of Double))
        Dim readString As String = ""

        ' Reads formatted data (FDAT) for calculation 1, not raw pairs. Each value becomes one
        ' Double with no pairing or conversion, and the list holds as many values as arrive.
        Dim cmdString As String = ":CALC1:DATA? FDAT"
        Query(cmdString, readString)

        Dim data() As String = Split(readString, ",")
        If String.IsNullOrEmpty(readString) Or data.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", cmdString)
        End If

        If Not data(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", cmdString)
        End If

        'Header format is described in section 3.2.2 of the IEEE-488.2 specification
        'The value returned depends on how many lengths are returned, #19,123456789, and #216,1234567890000000
        Dim byteCount As Integer = CInt(Mid(readString, 2, 1))
        Dim totalLength As Integer = CInt(Mid(readString, 3, byteCount))
        Dim expectedDataLength As Integer = totalLength + byteCount + 2

        'Loop to read the rest of the message in case this isn't all the information this function expects, based on what current header says
        If readString.Length < expectedDataLength Then
            Dim additionalData As String
            Do
                additionalData = String.Empty
                Read(additionalData)
                readString &= additionalData
            Loop While readString.Length < expectedDataLength
        End If

        ' Parse the data
        data = Split(readString, ",")
        Try
            ' Removes the #, the digit count and the length digits from the first value. Empty
            ' entries, such as the trailing one, are then skipped.
            Dim headerLength As Integer = CInt(data(0).Substring(1, 1)) + 2
            data(0) = data(0).Substring(headerLength)

            traceData = New List(Of Double)
            For Each entry As String In data
                If String.IsNullOrEmpty(entry) Then Continue For
                traceData.Add(Double.Parse(entry))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error processing group delay data", cmdString, ex)
        End Try
    End Sub

    Public Overridable Sub GetTraceDataGroupDelay(ByVal traceNumber As Integer, ByRef traceData As List(Of Double))
        Dim readString As String = String.Empty
        ' Same as the overload above, except that the calculation number comes from traceNumber.
        Dim cmdString As String = ":CALC" & traceNumber & ":DATA? FDAT"

        Query(cmdString, readString)
        Dim data() As String = Split(readString, ",")
        If String.IsNullOrEmpty(readString) Or data.Length < 1 Then
            Throw New InstrumentException("Invalid trace data received", cmdString)
        End If

        If Not data(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", cmdString)
        End If

        'Header format is described in section 3.2.2 of the IEEE-488.2 specification
        'The value returned depends on how many lengths are returned, #19,123456789, and #216,1234567890000000
        Dim byteCount As Integer = CInt(Mid(readString, 2, 1))
        Dim totalLength As Integer = CInt(Mid(readString, 3, byteCount))
        Dim expectedDataLength As Integer = totalLength + byteCount + 2

        'Loop to read the rest of the message in case this isn't all the information this function expects, based on what current header says
        If readString.Length < expectedDataLength Then
            Dim additionalData As String
            Do
                additionalData = String.Empty
                Read(additionalData)
                readString &= additionalData
            Loop While readString.Length < expectedDataLength
        End If

        ' Parse the data
        data = Split(readString, ",")
        Try
            ' Header stripping and empty-entry skipping work as in the overload for calculation 1.
            Dim headerLength As Integer = CInt(data(0).Substring(1, 1)) + 2
            data(0) = data(0).Substring(headerLength)

            traceData = New List(Of Double)
            For Each entry As String In data
                If String.IsNullOrEmpty(entry) Then Continue For
                traceData.Add(Double.Parse(entry))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error processing group delay data", cmdString, ex)
        End Try
    End Sub

#End Region

#Region "Trace Data - Binary"

    Public Overridable Sub GetCalibrationCorrectionData(ByVal errTerm As ErrorTerm, ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), ByRef real As List(Of Double), ByRef imaginary As List(Of Double), ByRef phase As List(Of Double))
        Dim result As String = ""
        ' A single Query with no follow-up reads, unlike the trace readers. The error-term name
        ' follows the query, and the pairs are converted in the same way as trace data.
        Dim cmdString As String = ":CORRection:DATA? " + errTerm.ToString
        Query(cmdString, result)

        ' Parse the data
        Dim data() As String = Split(result, ",")
        If String.IsNullOrEmpty(result) Or data.Length < 1 Then
            Throw New InstrumentException("Invalid correction data received", cmdString)
        End If

        If Not data(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", cmdString)
        End If

        ' Method Start: This part will get the Correction data out. Real, imaginary and empty line
        Try
            ParseDataAsComplexNumbers(data, numDatapoints, traceData, real, imaginary, phase)
        Catch ex As Exception
            Throw New InstrumentException("Error processing data", cmdString, ex)
        End Try
    End Sub

    Private Sub ParseDataAsComplexNumbers(ByRef data() As String, ByVal numDatapoints As Integer, ByRef traceData As List(Of Double), _
                                          ByRef real As List(Of Double), ByRef imaginary As List(Of Double), ByRef phase As List(Of Double))

        ' Strips the block header from data(0) in place, which also changes the caller's array. It
        ' then converts numDatapoints real/imaginary pairs into new lists: real, imaginary, dB
        ' magnitude in traceData and phase in degrees. Values past numDatapoints pairs are
        ' ignored; too few values throw IndexOutOfRangeException.
        Dim headerLength As Integer = CInt(data(0).Substring(1, 1)) + 2
        data(0) = data(0).Substring(headerLength)

        traceData = New List(Of Double)
        real = New List(Of Double)
        imaginary = New List(Of Double)
        phase = New List(Of Double)

        Dim j As Integer = 0
        For i As Integer = 0 To numDatapoints - 1

            'Get trace data
            real.Add(CDbl(data(j)))
            imaginary.Add(CDbl(data(j + 1)))

            'Calculate Magnitude based on real and imaginary values
            Dim magValue As Double = Math.Sqrt((real(i) ^ 2) + (imaginary(i) ^ 2))
            ' Magnitude is computed from the values as received. A zero magnitude is raised to
            ' 1e-9, so the dB value is -180 instead of negative infinity.
            If magValue = 0 Then magValue = 0.000000001

            ' A zero real part is replaced in the list itself, so callers see 1e-9 there. This
            ' keeps the division in the phase step below finite.
            If real(i) = 0 Then real(i) = 0.000000001


            traceData.Add(20 * Math.Log(magValue) / Math.Log(10))
            ' Math.Atan only covers -90 to 90 degrees, so a point with a negative real part is
            ' shifted by 180. Real -1, imaginary 1 gives -45 and becomes 135; real -1, imaginary
            ' -1 gives 45 and becomes -135.
            phase.Add((Math.Atan(imaginary(i) / real(i))) * 180 / Math.PI)


            If real(i) < 0 Then
                If phase(i) < 0 Then
                    phase(i) += 180
                Else
                    phase(i) -= 180
                End If

            End If

            j = j + 2
        Next i
    End Sub
#End Region

#Region "Sweep Complete Operations"
    ''' <summary>
    ''' Check if instrument sweep was complete.
    ''' </summary>
    ''' <returns>True if sweep was complete</returns>
    ''' <remarks></remarks>
    Public Overridable Function IsSweepComplete() As Boolean
        Dim response As String = ""
        Query(":STATus:OPERation?", response)

        ' Only the exact trimmed reply 256 counts as complete. Any other value, including one such
        ' as 257 that has other bits set alongside, reads as False.
        If response.Trim = "256" Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Trace Math Commands"
    Public Overridable Sub SetMathDisplay(ByVal dispOperationType As DisplayOperationType)
        ' Sends TRAC, MEM or BOTH by name.
        WriteOPC(":DISPlay:WINDow:TRACe " & dispOperationType.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub MemorizeActiveTrace()
        ' Stores the active trace in memory, which the trace math operations set below work
        ' against.
        Write(":CALCulate:MATH:MEMorize")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetTraceMathOperation(ByVal operation As TraceMathOperation)
        ' Sends the TraceMathOperation name as typed.
        Write(":CALCulate:MATH:FUNCtion " & operation.ToString)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
#End Region

#Region "Limit Commands"
    Public Overloads Overridable Sub SetLimitState(ByVal traceNumber As Integer, ByVal lType As LimitType, ByVal lState As State)
        ' Trace 1 with UPPer gives :CALCulate1:LIMit:UPPer:STATe followed by the State text
        ' without its first character.
        Write(":CALCulate" & traceNumber & ":LIMit:" & lType.ToString & ":STATe " & lState.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overloads Overridable Sub SetLimitLineY(ByVal traceNumber As Integer, ByVal lType As LimitType, ByVal value As Double)
        ' The value is joined as text with no trace-independent default, so trace 2 with LOWer and
        ' -10 sends :CALCulate2:LIMit:LOWer:Y -10.
        Write(":CALCulate" & traceNumber & ":LIMit:" & lType.ToString & ":Y " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetActiveTraceLimitState(ByVal lState As State)
        ' The active-trace variants leave out the trace number and apply to the trace the
        ' instrument has selected.
        Write(":CALCulate:LIMit:STATe " & lState.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetActiveTraceLimitType(ByVal lType As LimitType)
        ' & sends the numeric value, 0 for UPPer and 1 for LOWer, whereas SetLimitState and
        ' SetLimitLineY send the name.
        Write(":CALCulate:LIMit:TYPE " & lType)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
    Public Overridable Sub SetActiveTraceLimitLineY(ByVal value As Double)
        Write(":CALCulate:LIMit:Y " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
#End Region

#Region "Power Monitor Commands and Queries"
    Public Overridable Function GetPowerMonitorReading() As Decimal
        Dim cmdString As String = ":FETCh:PMONitor:DATA?"
        Dim data As Decimal
        Dim readData As String = ""
        Query(cmdString, readData)
        Try
            ' Decimal.Parse throws on non-numeric text, and the exception is rethrown as
            ' InstrumentException naming the command.
            data = Decimal.Parse(readData)
        Catch ex As Exception
            Throw New InstrumentException("Error parsing Power Monitor reading", cmdString, ex)
        End Try

        Return data
    End Function

    Public Overridable Sub SetPowerMonitorUnit(ByVal pmUnit As PowerMonitorUnit)
        ' Sends the PowerMonitorUnit name.
        WriteOPC(":CALCulate:PMONitor:UNITs " & pmUnit.ToString, 60)
    End Sub

    Public Overridable Sub SetPowerMonitorRelativeState(ByVal state As State)
        ' The relative and zero setters send the State name without its first character; the
        ' offset setter sends an integer.
        Write(":CALCulate:PMONitor:RELative:STATe " & state.ToString.Remove(0, 1))
    End Sub

    Public Overridable Sub SetPowerMonitorOffset(ByVal offset As Integer)
        Write(":CALCulate:PMONitor:OFFSet " & offset)
    End Sub

    Public Overridable Sub SetPowerMonitorZeroState(ByVal state As State)
        Write(":CALCulate:PMONitor:ZERO:STATe " & state.ToString.Remove(0, 1))
    End Sub
#End Region

#Region "Marker Commands and Queries"
    Public Overridable Sub SetMarkerToPeak(ByVal markerNumber As Integer)
        ' Moves the marker to the trace maximum; the valley variant below sends MIN.
        WriteOPC(":CALC:MARK" & markerNumber.ToString & ":MAX", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetMarkerToValley(ByVal markerNumber As Integer)
        WriteOPC(":CALC:MARK" & markerNumber.ToString & ":MIN", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub
#End Region

#Region "Sweep Commands & Queries"
    Public Overridable Sub SetRFImmunity(ByVal rfImmunitySetting As RFImmunity)
        ' Sends the numeric value, 0 for High and 1 for Normal.
        WriteOPC(":SENSe:SWEep:RFIMmunity " & CType(rfImmunitySetting, Integer), 60)
    End Sub

    Public Overridable Sub SetSweepResolution(ByVal numOfDataPoint As Long)
        ' Uses the same command as SetSweepResolutionMode, here with a point count instead of a
        ' mode name.
        WriteOPC("SENSe:SWEep:RESolution " & numOfDataPoint.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetSweepResolutionMode(ByVal sweepResolutionMode As SweepResolutionMode)
        WriteOPC("SENSe:SWEep:RESolution " & sweepResolutionMode.ToString, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetSweepResolution() As Long
        Dim readString As String = String.Empty
        Query("SENSe:SWEep:RESolution?", readString)

        ' CType throws on non-numeric text, such as a mode name.
        Return CType(readString, Long)
    End Function

    Public Overridable Sub SetExternalReferenceSource(ByVal extRefSource As ExternalReferenceSource)
        ' _10MHz selects HEXT, and OFF, or any other value, selects HINT.
        If extRefSource = ExternalReferenceSource._10MHz Then

            WriteOPC("SENSe:ROSCillator:SOURce HEXT", 60)
        Else

            WriteOPC("SENSe:ROSCillator:SOURce HINT", 60)
        End If
    End Sub

#End Region

#Region "Temperature Commands & Queries"
    Public Overridable Function GetMainBoardTemperature() As Single
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get current temperature
        Query(":SYSTem:MBTemperature?", readResponse)
        Try
            ' CType throws on non-numeric text, and the exception is rethrown as
            ' InstrumentException with the raw reply. The option-board getter below does the same.
            Return CType(readResponse, Single)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try
    End Function

    Public Overridable Function GetOptionBoardTemperature() As Single
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get current temperature
        Query(":SYSTem:OPTemperature?", readResponse)
        Try
            Return CType(readResponse, Single)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try
    End Function
#End Region

#Region "Power Meter Pair Calibration Commands and Queries"

    ''' <summary>
    ''' Starts the Power Meter “Pair Calibration”
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub StartPowerMeterCalibration()
        ' Starts the power meter pair calibration; StopPowerMeterCalibration aborts it.
        WriteOPC(":SENSe:CORRection:COLLect:PMONitor:STARt", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Aborts the Power Meter “Pair Calibration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub StopPowerMeterCalibration()
        WriteOPC(":SENSe:CORRection:COLLect:PMONitor:ABORt", 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Gets information for the current calibration point
    ''' </summary>
    ''' <param name="freqCalPt">Frequency for the current calibration point</param>
    ''' <param name="powerCalPt">Power for the current calibration point</param>
    ''' <param name="lastCalPt">True, if the current calibration point is the last, else false</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetPowerMeterCalPoint(Optional ByRef freqCalPt As Decimal = Nothing, Optional ByRef powerCalPt As Decimal = Nothing, Optional ByRef lastCalPt As Boolean = False)
        Dim readResponse As String = String.Empty
        Dim parsedString() As String

        ' Get information for the current calibration point
        Query(":SENSe:CORRection:COLLect:PMONitor:REFErence?", readResponse)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
        parsedString = Split(readResponse, ",")

        If String.IsNullOrEmpty(readResponse) Or parsedString.Length < 1 Then
            Throw New InstrumentException("Invalid cal point received", Command())

        Else
            freqCalPt = Trim(parsedString(0))
            powerCalPt = Trim(parsedString(1))
            lastCalPt = Trim(parsedString(2))
        End If

    End Sub
    ''' <summary>
    ''' Triggers a “Hold” on the continuous Power Meter measurement. When complete, the power meter measurement is resumed.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function TriggerHoldPowerMeterMeasurement() As Boolean
        Dim readResponse As String = String.Empty
        Dim result As Boolean

        ' trigger hold
        Query(":SENSe:INITiate:PMONitor:MEASurement?", readResponse)
        Try
            ' The reply must convert to Boolean, as 0/1 or True/False. Anything else becomes
            ' InstrumentException.
            result = CType(readResponse, Boolean)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try

        Return result

    End Function

#End Region

#Region " Pair Calibration - Power Meter"

    Public Overridable Sub SetPowerMeterFreqHz(ByVal freq As Double)
        ' The frequency is sent as CStr of the Double, in hertz.
        WriteOPC(":SENSe:PMONitor:FREQuency " & CStr(freq), 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    Public Overridable Function GetPowerMeterCalibratedPowerReading() As Single
        Dim readResponse As String = String.Empty
        Dim result As Single

        'Get Power meter calibrated power reading
        Query(":SENSe:PMONitor:DATA?", readResponse)
        Try
            ' The reply is converted to Single; non-numeric text becomes InstrumentException.
            result = CType(readResponse, Single)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try

        Return result

    End Function

    Public Overridable Function GetPowerMeterRawPowerReading() As String

        Dim result As String
        Dim readResponse As String = String.Empty

        ' Returns the reply text unchanged.
        Query(":SENSe:CORRection:COLLect:PMONitor:PRECaldone?", readResponse)
        Try
            result = readResponse
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try


        Return result
    End Function

    Public Overridable Function IsPowerMeterCalCompleted() As Boolean
        Dim isCalCompleted As Boolean
        Dim readResponse As String = String.Empty
        Query(":SENSe:CORRection:COLLect:PMONitor:COMPlete?", readResponse)

        Try
            ' Any non-zero integer means complete. Non-integer text becomes InstrumentException.
            Dim value As Integer = Integer.Parse(readResponse)

            If value = 0 Then
                isCalCompleted = False
            Else
                isCalCompleted = True
            End If
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & readResponse, ex)
        End Try

        Return isCalCompleted
    End Function

#End Region

#Region " Set/Get Format Reading Data Multiplier"
    ''' <summary>
    ''' Set the Format Reading Data Multiplier
    ''' SCPI Commands: ":FORMat:READings:DATA:MULTiplier {<1|1M>[case_sensitive]}
    ''' </summary>
    ''' <param name="dataMultiplier">New Format Reading Data Multiplier</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFormatReadingDataMultiplier(ByVal dataMultiplier As DataMultiplier)
        ' Sends 1 or 1M and reads it back. The instrument treats the value as case-sensitive, so
        ' 1M must keep its capital letter.
        Write("FORMat:READings:DATA:MULTiplier " & dataMultiplier.ToString.Remove(0, 1))
        ValidateQueryResponse("FORMat:READings:DATA:MULTiplier", dataMultiplier.ToString.Remove(0, 1), "Set Format Reading Data Multiplier")
    End Sub

    ''' <summary>
    ''' Returns response to FORMat:READings:DATA:MULTiplier?
    ''' SCPI Commands: FORMat:READings:DATA:MULTiplier?
    ''' </summary>
    ''' <returns>Reponse (Length 1-8)</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetFormatReadingDataMultiplier() As String
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get Format Reading Data Multiplier
        Query("FORMat:READings:DATA:MULTiplier?", readResponse)
        ' Returns the multiplier reply raw, without trimming.
        Return readResponse
    End Function

#End Region

#Region "Internal Temperature"


    Public Overridable Function GetVNATemperature() As Double
        Dim result As Double
        Me.QueryDouble("APPLication:TEMPerature?", result)
        ' The raw value is in tenths, so a raw 253 becomes 25.3 after dividing by 10 and rounding
        ' to one decimal place.
        Return System.Math.Round(result / 10, 1)

    End Function

#End Region

#Region "26MHz Tuning"

    ''' <summary>
    ''' Setting 26MHz DAC
    ''' </summary>
    ''' <param name="value">Value of 26MHz DAC</param>
    Public Overridable Sub Set26MHzVNADAC(ByVal value As Long)
        Write(":SENSe:BASe:REFerence:MBTune " & value)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function Get26MHzVNADAC() As Long
        Dim result As String = ""
        Query(":SENSe:BASe:REFerence:MBTune?", result)
        Return CType(result, Long)
    End Function

#End Region

#Region "MS2024B Calibration"
    ''' <summary>
    ''' Query to automatically start a factory IF gain calibration
    ''' </summary>
    ''' <returns>Error message if any</returns>
    ''' <remarks></remarks>
    Public Overridable Function PerformIFGainCal() As String
        Dim result As String = String.Empty
        ' Starts the factory IF gain calibration and returns the reply text as is.
        Query(":DIAGnostic:CORRection:IFGain:FACTory?", result)
        Return result
    End Function

    ''' <summary>
    ''' Query to retrieve the results of the factory IF gain calibration
    ''' </summary>
    ''' <returns>Status after performing query</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetIFGainCalStatus() As Integer

        Dim readData As String = ""
        Query(":DIAGnostic:CORRection:IFGain:FACTory:RESult?", readData)

        ' Only -1, 0 or 1 are accepted after trimming. An empty reply, non-numeric text or any
        ' other number throws InstrumentException.
        If readData = String.Empty Then
            Throw New InstrumentException("No response received!", ":DIAGnostic:CORRection:IFGain:FACTory:RESult?")
        ElseIf IsNumeric(readData.Trim) Then
            Dim result As Integer = CType(readData.Trim, Integer)
            If result = 1 Or result = 0 Or result = -1 Then
                Return CType(result, Integer)
            Else
                Throw New InstrumentException("Invalid response received (" & readData & ")!", ":DIAGnostic:CORRection:IFGain:FACTory:RESult?")
            End If
        Else
            Throw New InstrumentException("Invalid response received (" & readData & ")!", ":DIAGnostic:CORRection:IFGain:FACTory:RESult?")
        End If

    End Function

#End Region

    ''' <summary>
    ''' Set Y Top Scale
    ''' </summary>
    ''' <param name="value">Y Top Scale</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetYTopScale(ByVal value As Double)
        ' The value is written and then confirmed through ValidateQueryResponse; the bottom-scale
        ' setter does the same.
        Write("DISPlay:WINDow:TRACe:Y:SCALE:TOP " & value)
        ValidateQueryResponse("DISPlay:WINDow:TRACe:Y:SCALE:TOP", value, "Set Y Top Scale")
    End Sub

    ''' <summary>
    ''' Set Y Bottom Scale
    ''' </summary>
    ''' <param name="value">Y Bottom Scale</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetYBottomScale(ByVal value As Double)
        Write("DISPlay:WINDow:TRACe:Y:SCALE:BOTTom " & value)
        ValidateQueryResponse("DISPlay:WINDow:TRACe:Y:SCALE:BOTTom", value, "Set Y Bottom Scale")
    End Sub

    Public Overridable Sub SetDistanceUnit(ByVal unit As Rendalor_HandHeld_SH.DistanceUnit)
        ' Sends FEET or METers by name.
        WriteOPC("CALCulate:TRANsform:DISTance:UNIT " & unit.ToString, 60)
    End Sub

    Public Overridable Sub SetPropagationVelocity(ByVal propVelocity As Double)
        ' The propagation velocity and cable loss setters write through WriteOPC and then confirm
        ' the value by reading it back.
        WriteOPC("CALCulate:TRANsform:DISTance:PVELocity " & propVelocity.ToString, 60)
        ValidateQueryResponse("CALCulate:TRANsform:DISTance:PVELocity", propVelocity, "Set Propagation Velocity")
    End Sub

    Public Overridable Sub SetCableLoss(ByVal cableLoss As Double)
        WriteOPC("CALCulate:TRANsform:DISTance:CABLoss " & cableLoss.ToString, 60)
        ValidateQueryResponse("CALCulate:TRANsform:DISTance:CABLoss", cableLoss, "Set Cable Loss")
    End Sub

    Public Overloads Overridable Sub SetDistanceStartFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        ' Unlike SetStartFreq, which sends the value and its unit name, this converts to hertz
        ' with ConvertToHertz first. The hertz value is both sent and expected on readback.
        Dim freqHz As Decimal = InstrumentObject.ConvertToHertz(frequency, unit)
        Write("CALCulate:TRANsform:DISTance:START " + freqHz.ToString)
        ValidateQueryResponse("CALCulate:TRANsform:DISTance:START", freqHz, "Set Distance Start Frequency")
    End Sub

    Public Overloads Overridable Sub SetDistanceStopFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = Nothing)
        Dim freqHz As Decimal = InstrumentObject.ConvertToHertz(frequency, unit)
        Write("CALCulate:TRANsform:DISTance:STOP " + freqHz.ToString)
        ValidateQueryResponse("CALCulate:TRANsform:DISTance:STOP", freqHz, "Set Distance Stop Frequency")
    End Sub

    Public Overridable Function GetDistanceStartFreq() As Decimal
        Dim response As String = String.Empty

        Query("CALCulate:TRANsform:DISTance:START?", response)
        Try
            ' Decimal.Parse failures are rethrown as InstrumentException naming the command;
            ' GetDistanceStopFreq follows the same pattern.
            Return Decimal.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Error parsing Distance Start Frequency value", "CALCulate:TRANsform:DISTance:START?", ex)
        End Try
    End Function

    Public Overridable Function GetDistanceStopFreq() As Decimal
        Dim response As String = String.Empty

        Query("CALCulate:TRANsform:DISTance:STOP?", response)
        Try
            Return Decimal.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Error parsing Distance Stop Frequency value", "CALCulate:TRANsform:DISTance:STOP?", ex)
        End Try
    End Function

#Region "VNA Related Commands and Queries"

    ''' <summary>
    ''' Gets S/N of the VNA Module
    ''' </summary>
    ''' <returns>S/N of the VNA Module</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetVNASN() As String
        Dim response As String = ""
        ' The serial number is trimmed before it is returned.
        Query(":TEST:INTernal:SERial?", response)
        Return response.Trim
    End Function


#End Region

#Region " Internal Commands and Queries"

    ''' <summary>
    ''' Gets the frequency list
    ''' </summary>
    ''' <param name="freqList">Trace Data Values</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetFrequencyList(ByRef freqList As List(Of Double))

        Dim readString As String = ""
        Dim cmdString As String = ":TEST:INTernal:SWEep:FREQuency?"

        'Read trace data
        Query(cmdString, readString)

        ' Header handling matches the group-delay readers, but each value is parsed as Long before
        ' being stored as Double, so a fractional frequency throws. Empty entries are skipped.
        Dim data() As String = Split(readString, ",")
        If String.IsNullOrEmpty(readString) Or data.Length < 1 Then
            Throw New InstrumentException("Invalid frequency list data received", cmdString)
        End If

        If Not data(0).StartsWith("#") Then
            Throw New InstrumentException("First value must include header information", cmdString)
        End If

        ' Method Start: This part will get the Frequency List out. Frequency, null, null
        Try

            Dim headerLength As Integer = Integer.Parse(data(0).Substring(1, 1)) + 2
            data(0) = data(0).Substring(headerLength)

            freqList = New List(Of Double)
            For Each entry As String In data
                If String.IsNullOrEmpty(entry) Then Continue For
                freqList.Add(Long.Parse(entry))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error processing frequency list", cmdString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Determine the default sweep frequency state
    ''' </summary>
    ''' <returns>Default sweep frequency state</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetDefaultSweepFrequencyState() As State
        Dim readString As String = ""
        Dim cmdString As String = ":TEST:INTernal:SWEep:FACTory:STATe?"

        Query(cmdString, readString)

        Try
            ' The integer reply is cast directly to State by value.
            Return CType(Integer.Parse(readString), State)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse default sweep frequency state", cmdString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Determines the calibration interpolation state
    ''' </summary>
    ''' <returns>Calibration Interpolation State</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCalibrationInterpolationState() As State
        Dim readString As String = ""
        Dim cmdString As String = ":SENSe:CORRection:COLLect:INTerpolation:STATe?"

        Query(cmdString, readString)

        Try
            Return CType(Integer.Parse(readString), State)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse Calibration Interpolation state", cmdString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Sets the default sweep frequency state
    ''' </summary>
    ''' <param name="defaultState">Default sweep frequency state</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetDefaultSweepFrequencyState(ByVal defaultState As State)

        ' Sends the numeric State value and then waits a fixed 15 seconds.
        WriteOPC(":TEST:INTernal:SWEep:FACTory:STATe " & CType(defaultState, Integer), 60)

        System.Threading.Thread.Sleep(15000)

    End Sub


    ''' <summary>
    ''' Sets the calibration interpolation state
    ''' </summary>
    ''' <param name="InterpolationState">Calibration interpolation state</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCalibrationInterpolationState(ByVal InterpolationState As State)

        ' Sends the numeric State value and confirms it by reading the same integer back.
        WriteOPC(":SENSe:CORRection:COLLect:INTerpolation:STATe " & CType(InterpolationState, Integer), 60)
        ValidateQueryResponse(":SENSe:CORRection:COLLect:INTerpolation:STATe", CType(InterpolationState, Integer), "Calibration Interpolation State")

    End Sub

    ''' <summary>
    ''' Sends Start Power Calibration for current port to current frequency
    ''' </summary>
    ''' <param name="portNumber">Port number</param>
    ''' <param name="freqInHz">Frequency in Hz</param>
    ''' <returns>Status of IF gain calibration (1 = Cal complete, 0 = Cal failed, -1 = Invalid query)</returns>
    ''' <remarks></remarks>
    Public Overridable Function StartPowerCalibration(ByVal portNumber As Integer, ByVal freqInHz As Long) As Long
        ' Ports 1 to 4 are sent zero-based, so port 3 at 1 GHz sends :TEST:INTernal:PWRCal:STARt?
        ' 2,1000000000. The reply must parse as Long.
        If portNumber < 1 Or portNumber > 4 Then
            Throw New InstrumentException("Port Number must be within 1 to 4")
        End If
        Dim readString As String = ""
        Dim cmdString As String = ":TEST:INTernal:PWRCal:STARt? " & (portNumber - 1) & "," & freqInHz

        Query(cmdString, readString)

        Try
            Return Long.Parse(readString)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse power calibration status", cmdString, ex)
        End Try

    End Function
    Public Overridable Sub StartPowerCalibration(ByVal portNumber As Integer)
        ' This overload accepts only ports 1 or 2 and sends them one-based through WriteOPC,
        ' reading no reply.
        If portNumber < 1 Or portNumber > 2 Then
            Throw New InstrumentException("Port Number must be either 1 or 2")
        End If
        Dim cmdString As String = ":SENSE:DEBUG:PWRCAL:START " & portNumber

        WriteOPC(cmdString, 60)

    End Sub
    ''' <summary>
    ''' Stop the power calibration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub StopPowerCalibration()
        ' Aborts the power calibration that StartPowerCalibration(Integer) begins.
        WriteOPC(":SENSE:DEBUG:PWRCAL:ABORT", 60)

    End Sub
    ''' <summary>
    ''' Gets the status of the IF gain calibration
    ''' </summary>
    ''' <returns>Status of IF gain calibration (1 = Cal complete, 0 = Cal failed, -1 = Invalid query)</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPowerCalibrationStatus(ByVal powerLevel As Single) As Long
        Dim readString As String = ""
        ' The power level is appended as text, and a failed parse reports both the level and the
        ' raw reply.
        Dim cmdString As String = ":TEST:INTernal:PWRCal:FREQ? " & powerLevel

        Query(cmdString, readString)

        Try
            Return Long.Parse(readString)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse power calibration status at " & powerLevel & " dBm (Response = " & readString & ")", cmdString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Gets the status of the power calibration
    ''' </summary>
    ''' <returns>Status of the power calibration (0 = Cal complete, 1 = Cal failed, 2 = Cal incomplete, 3 =  Already calibrated, 4 = EEPROM not Detected)</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPowerCalibrationStatus() As Integer
        Dim readString As String = String.Empty

        ' Returns the status integer without interpretation; Integer.Parse failures become
        ' InstrumentException.
        Query(":SENSE:DEBUG:PWRCAL:STATUS?", readString)

        Try
            Return Integer.Parse(readString)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse power calibration status (Response = " & readString & ")", ":SENSE:DEBUG:PWRCAL:STATUS?", ex)
        End Try

    End Function

    ''' <summary>
    ''' Gets the over all status of the power calibration
    ''' </summary>
    ''' <returns>Over all status of the power calibration </returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPowerCalibrationOverallStatus() As Integer
        Dim readString As String = String.Empty

        ' Same parsing as GetPowerCalibrationStatus(), using the STEP query.
        Query(":SENSE:DEBUG:PWRCAL:STEP?", readString)

        Try
            Return Integer.Parse(readString)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse power calibration overall status (Response = " & readString & ")", ":SENSE:DEBUG:PWRCAL:STEP?", ex)
        End Try

    End Function

#End Region

#Region " LO Power DAC"

    Public Overridable Sub SetLOPowerDAC(ByVal bandNumber As Integer, ByVal dacValue As Integer)
        ' The band number follows B in the mnemonic, so band 2 with 100 sends
        ' :TEST:INT:LPWR:DAC:B2 100.
        Write(":TEST:INT:LPWR:DAC:B" & bandNumber.ToString & " " & dacValue.ToString)
    End Sub

    Public Overridable Function GetLOPowerDAC(ByVal bandNumber As Integer) As Integer
        Dim readString As String = ""
        Query(":TEST:INT:LPWR:DAC:B" & bandNumber.ToString & "?", readString)
        ' Convert.ToInt32 throws on non-integer text.
        Return Convert.ToInt32(readString)

    End Function

#End Region

#Region "Model Frequency Reading Data"
    ''' <summary>
    ''' Return the Model Frequency
    ''' </summary>
    ''' <returns>Full retuen value of query</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetModelFrequency(Optional ByRef errorDescription As String = "") As Integer
        ' Decodes a hex error word into both a number and a text description. The return value is
        ' the parsed integer, whatever bits it carries; errorDescription lists the recognised
        ' flags.
        Dim cmdString As String = ":CONF:MOD:FREQ?"

        Dim response As String = ""
        Query(cmdString, response)
        Dim responseInInt As Integer
        Try
            ' The first two characters of the reply are skipped and the rest is parsed as
            ' hexadecimal, so 0x0A gives 10.
            responseInInt = Convert.ToInt32(response.Substring(2), 16)

            Dim responseInBinary As String = Convert.ToString(responseInInt, 2)
            errorDescription = ""
            ' Bits are read from the least significant end: (Length - Index) is 1 for bit 0, the
            ' lower-frequency error, 2 for bit 1, 3 for bit 2 and 4 for bit 3. Higher bits add
            ' nothing. Value 5 (binary 101) yields ERROR LOWER FREQ, ERROR SERIAL NUM, and zero
            ' yields an empty description.
            For Index As Integer = responseInBinary.Length - 1 To 0 Step -1
                ' Each binary digit converts from its one-character string to Boolean, with 1
                ' becoming True.
                Dim errorFlag As Boolean = responseInBinary.Substring(Index, 1)

                If errorFlag = True Then

                    Select Case (responseInBinary.Length - Index)
                        Case 0
                            errorDescription = ""
                        Case 1
                            errorDescription = "ERROR LOWER FREQ"
                        Case 2

                            If errorDescription = "" Then errorDescription = "ERROR UPPER FREQ" Else errorDescription = errorDescription & ", ERROR UPPER FREQ"
                        Case 3
                            If errorDescription = "" Then errorDescription = "ERROR SERIAL NUM" Else errorDescription = errorDescription & ", ERROR SERIAL NUM"
                        Case 4
                            If errorDescription = "" Then errorDescription = "ERROR DEFAULT" Else errorDescription = errorDescription & ", ERROR DEFAULT"
                    End Select
                End If
            Next
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse Model Frequency error code", cmdString, ex)
        End Try

        Return responseInInt
    End Function

#End Region

#Region "Module SN"

    Public Overridable Function GetSonicModuleSN() As String
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        ' Get VNA Module name from the device
        Query("SENSe:BASe:OPTserial?", readResponse)
        ' The reply is trimmed before it is returned.
        Return readResponse.Trim

    End Function

#End Region

#Region "InstaCal Commands"

    ''' <summary>
    ''' Request self test of calibration module
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub PerformDiagnosticInstaCalStep(ByVal calSteps As CalibrationSteps)
        ' Mid drops the underscore, so _SHORT1 becomes :DIAGnostic:INSTacal:SHORT1?. It is sent
        ' through WriteOPC and no reply is read here.
        Dim cmdParam As String = Mid(calSteps.ToString, 2)
        WriteOPC(":DIAGnostic:INSTacal:" & cmdParam & "?", 60)
    End Sub

#End Region

#Region "Temperature Compensation"

    ''' <summary>
    ''' Disables or enables the Temperature Compensation
    ''' SCPI Commands: ":CORRection:TEMPcomp:APPLy? {<0|OFF|1|ON>[case_sensitive]}
    ''' </summary>
    ''' <param name="tempCompState">New Temperature compensation State</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetTemperatureCompensationState(ByVal tempCompState As State)
        ' Sends the numeric State value and confirms it by reading the same integer back.
        WriteOPC(":CORRection:TEMPcomp:APPLy " & CType(tempCompState, Integer), 60)
        ValidateQueryResponse(":CORRection:TEMPcomp:APPLy", CType(tempCompState, Integer), "Set Temperature Compensation State")
    End Sub

    ''' <summary>
    ''' Returns the current temperature compensation state
    ''' SCPI Command: ":CORRection:TEMPcomp:APPLy?"
    ''' </summary>
    ''' <returns>Returns current temperature compensation state </returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTemperatureCompensationState() As State
        ' Variable to store the response
        Dim readResponse As String = String.Empty

        'Get current temperature compensation state
        Query(":CORRection:TEMPcomp:APPLy?", readResponse)
        Try

            ' The integer reply is cast to State by value. A parse failure becomes
            ' InstrumentException naming the command.
            Return CType(Integer.Parse(readResponse), State)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get temperature compensation state", ":CORRection:TEMPcomp:APPLy?", ex)
        End Try

    End Function

    ''' <summary>
    ''' Starts the temperature compensation data injection mode
    ''' SCPI Command: ":CORRection:TEMPcomp:PREpare"
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub StartTemperatureCompensationInjection()
        WriteOPC(":CORRection:TEMPcomp:PREpare", 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Stores the temperature compensation data in a low or high temperature range
    ''' SCPI Command: ":CORRection:TEMPcomp:STORe {<HIGH|LOW>[case_sensitive]}"
    ''' </summary>
    ''' <param name="isHighTemp">True : High. False : Low</param>
    ''' <remarks></remarks>
    Public Overridable Sub StoreTemperatureCompensationCoefficient(ByVal isHighTemp As Boolean)
        Dim cmdString As String

        ' True selects HIGH and False selects LOW, and the store is followed by the longer fixed
        ' pause.
        If isHighTemp = True Then

            cmdString = ":CORRection:TEMPcomp:STORe HIGH"
        Else
            cmdString = ":CORRection:TEMPcomp:STORe LOW"
        End If
        WriteOPC(cmdString, 60)
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

#End Region

#Region "Set & Get Measurement Type"
    Public Overridable Sub SetMeasurementType(ByVal type As MeasurementType)
        ' TwoPortGain goes out as 2Gain, and every other member by name.
        If type = MeasurementType.TwoPortGain Then
            WriteOPC("CONFigure:MEASure:2Gain", 60)
        Else
            WriteOPC("CONFigure:MEASure:" & type.ToString, 60)
        End If
        System.Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub


#End Region

#Region "Cal kit Cal coefficient"

    ''' <summary>
    ''' Sets the Cal kit Cal coefficient Value
    ''' SCPI Commands: SENS:CORR:CKIT:USER1:COAX:SOLT:<type> "<value>"
    ''' </summary>
    ''' <param name="type">Cal Coeffient type</param>
    ''' <param name="calCoeffientValue">Cal Coeffient Value</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCalKitCalCoeficient(ByVal type As CalCoeffientType, ByVal calCoeffientValue As String)
        ' Every underscore is removed from the type name. The value string is appended unquoted
        ' and unchecked.
        Dim typeName As String = Replace(type.ToString, "_", "")
        WriteOPC("SENS:CORR:CKIT:USER1:COAX:SOLT:" & typeName & " " & calCoeffientValue, 60)
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#End Region

#Region "S11 S12 S21 S22"

    ''' <summary>
    ''' To enable/disable s-parameter phase
    ''' SCPI Commands: :CALibration:STATe { <State>}
    ''' </summary>
    ''' <param name="state">ON | OFF</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCalibrationState(ByVal state As State)
        ' Sends the State name without its first character.
        Write(":CALibration:STATe " & state.ToString.Remove(0, 1))
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

#End Region

#Region "Internal Diagnostic Commands"

    ''' <summary>
    ''' Perform PIM IF gain calibration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub PerformPIMIFGainCal()
        Write("DEBug:INITiate:CALibration:IFGain")
        'Waiting for the procedure to finish
        System.Threading.Thread.Sleep(20000)
    End Sub

    Public Function InstaCalSelfTest() As String
        Dim readResult As String = String.Empty
        ' Returns the InstaCal self-test reply raw.
        Query("SENSe:CORRection:INSTacal:TST?", readResult)
        Return readResult
    End Function

    Public Sub SetInstaCalMode(ByVal mode As InstaCalMode)
        ' Sends the mode name without its first character and then pauses 2 seconds.
        Write("SENSe:CORRection:INSTacal:MODe " & mode.ToString.Substring(1))
        System.Threading.Thread.Sleep(2000)
    End Sub

#End Region

#Region "GroupDelay"

    ''' <summary>
    ''' Set Group Delay Aperture
    ''' </summary>
    ''' <param name="aperturePercentage">Aperture percentage</param>
    ''' <remarks></remarks>
    Public Sub SetGroupDelayAperture(ByVal aperturePercentage As Integer)
        ' The percentage is written and then confirmed through ValidateQueryResponse.
        Write(":DISPlay:WINDow:TRACe:Y:GDAPerture " & aperturePercentage.ToString)
        ValidateQueryResponse(":DISPlay:WINDow:TRACe:Y:GDAPerture", aperturePercentage, "Set Group Delay Aperture")
    End Sub

    ''' <summary>
    ''' Get Group Delay Aperture
    ''' </summary>
    ''' <returns>Aperture percentage</returns>
    ''' <remarks></remarks>
    Public Function GetGroupDelayAperture() As Integer
        Dim response As String = String.Empty

        Query(":DISPlay:WINDow:TRACe:Y:GDAPerture?", response)
        Try
            ' Integer.Parse failures are rethrown as InstrumentException naming the command.
            Return Integer.Parse(response)
        Catch ex As Exception
            Throw New InstrumentException("Error parsing Group Delay aperture value", ":DISPlay:WINDow:TRACe:Y:GDAPerture?", ex)
        End Try
    End Function

#End Region

#Region "Power Setting (MS2026A group)"
    Public Overridable Sub SetRFOutputOff()
        ' SetRFOutputOff and SetRFOutputOn send 0 and 1 on the same output command and only pause
        ' afterwards.
        Write("SENSe:VSG:OUTput 0")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetRFOutputOn()
        Write("SENSe:VSG:OUTput 1")
        System.Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetPower(ByVal powerInDBm As Double)
        ' The power is written as Double.ToString and confirmed by reading it back.
        Write("SENSe:VSG:OUTput:POWer " & powerInDBm.ToString)
        ValidateQueryResponse("SENSe:VSG:OUTput:POWer", powerInDBm, "Set Power")
    End Sub

#End Region


#Region "Helper Routine - Called by - Get Trace Data"
    Private Function ConvertToLogMag(ByVal real As Decimal, ByVal imaginary As Decimal) As Decimal
        ' 20 times log10 of the magnitude: real 0.6 and imaginary 0.8 give magnitude 1 and 0 dB,
        ' while real 0.1 and imaginary 0 give -20 dB. GetTraceData never passes both parts as
        ' zero, because it replaces a zero real part first.
        Dim magValue As Double = Math.Sqrt((real ^ 2) + (imaginary ^ 2))
        magValue = 20 * Math.Log(magValue) / Math.Log(10)
        Return ConvertStringToDecimal(magValue)
    End Function

    Private Function ConvertToPhase(ByVal real As Decimal, ByVal imaginary As Decimal) As Decimal
        Dim phaseValue As Double

        ' Returns the angle in degrees across all four quadrants. Real -1, imaginary 1 gives -45 +
        ' 180 = 135; real -1, imaginary -1 gives 45 - 180 = -135. Both parts zero give NaN.
        If real > 0 Then
            phaseValue = Math.Atan(imaginary / real) * 180 / Math.PI
        ElseIf real < 0 And imaginary >= 0 Then
            phaseValue = Math.Atan(imaginary / real) * 180 / Math.PI + 180
        ElseIf real < 0 And imaginary < 0 Then
            phaseValue = Math.Atan(imaginary / real) * 180 / Math.PI - 180
        ElseIf real = 0 And imaginary > 0 Then
            phaseValue = 90 * 180 / Math.PI
        ElseIf real = 0 And imaginary < 0 Then
            phaseValue = -90 * 180 / Math.PI
        Else
            phaseValue = Double.NaN
        End If

        Return ConvertStringToDecimal(phaseValue)
    End Function
#End Region

End Class
