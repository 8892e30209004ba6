' Declares the public value types and enumerations nested in the partial instrument class, which
' its other parts and its callers use to carry readings and to pick settings. The structures are
' plain bundles of public fields with no methods: battery state, power-rail and ADC self-test
' results, and per-standard results for cellular and digital-TV measurements. The enumerations
' name settings, modes, device identifiers, model numbers, status flags and keypad codes, and many
' carry explicit numbers, so changing a value changes what any stored or received number maps to.
' With Option Strict Off, an Integer or another enum can be assigned to an enum field without a
' cast, so out-of-range values are not caught at compile time.
Option Strict Off
Option Explicit On

Imports Rendalor.Instrument
Imports System.Xml.Serialization
Imports System.Timers
Imports System.Security.Permissions

Partial Public Class Rendalor_HandHeld_SH
    Inherits SpectrumAnalyzer_Base


#Region "Public Data Structures"

    ''' <summary>
    ''' Eleven Integer readings with no units or scaling in the type. As in every structure here,
    ''' Dim inside a Structure declares a Public field, and a new instance starts with every field
    ''' at zero, so a zero reading cannot be told apart from one never filled in.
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
    ''' Every field is an Integer, including the installed, fault and charging ones, so nothing
    ''' limits them to 0 and 1; the two batteries use matching groups of four fields, with
    ''' ExtSupplyPresent shared by both.
    ''' </summary>
    Public Structure BatteryInformationSonic
        Dim ExtSupplyPresent As Integer
        Dim Batt1Installed As Integer
        Dim Batt1Fault As Integer
        Dim Batt1Charging As Integer
        Dim PercentChargeRemaining1 As Integer
        Dim Batt2Installed As Integer
        Dim Batt2Fault As Integer
        Dim Batt2Charging As Integer
        Dim PercentChargeRemaining2 As Integer
    End Structure

    ''' <summary>
    ''' An overall Integer code followed by thirteen pairs, each a Single reading and a Boolean flag
    ''' for that reading. The overall code is not computed from the flags inside this type, so
    ''' whoever fills the structure has to keep the two consistent.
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

    ''' <summary>
    ''' Twelve Single readings, numbered 0 through 11, each paired with an ADCStatus, plus two
    ''' overall results of different types, a Boolean at the top and an ADCStatus at the end;
    ''' neither is derived here from the channel pairs.
    ''' </summary>
    Public Structure SPASelfTestStruct
        Dim OverallFailFlag As Boolean
        Dim ADC_V0 As Single
        Dim ADC_V0_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V1 As Single
        Dim ADC_V1_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V2 As Single
        Dim ADC_V2_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V3 As Single
        Dim ADC_V3_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V4 As Single
        Dim ADC_V4_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V5 As Single
        Dim ADC_V5_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V6 As Single
        Dim ADC_V6_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V7 As Single
        Dim ADC_V7_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V8 As Single
        Dim ADC_V8_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V9 As Single
        Dim ADC_V9_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V10 As Single
        Dim ADC_V10_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V11 As Single
        Dim ADC_V11_Status As Rendalor_HandHeld_SH.ADCStatus

        ''' <summary>
        ''' A default instance holds zero converted to ADCStatus here, independently of
        ''' OverallFailFlag.
        ''' </summary>
        Dim Overall_P_F As Rendalor_HandHeld_SH.ADCStatus
    End Structure

    ''' <summary>
    ''' The same reading-and-status pairing as SPASelfTestStruct but only for channels 0 through 7
    ''' and with no overall result, so the two types cannot be assigned to each other and copying
    ''' between them is field by field.
    ''' </summary>
    Public Structure SPAModuleSelfTestStruct
        Dim ADC_V0 As Single
        Dim ADC_V0_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V1 As Single
        Dim ADC_V1_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V2 As Single
        Dim ADC_V2_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V3 As Single
        Dim ADC_V3_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V4 As Single
        Dim ADC_V4_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V5 As Single
        Dim ADC_V5_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V6 As Single
        Dim ADC_V6_Status As Rendalor_HandHeld_SH.ADCStatus
        Dim ADC_V7 As Single
        Dim ADC_V7_Status As Rendalor_HandHeld_SH.ADCStatus
    End Structure

    ''' <summary>
    ''' Readings prefixed V are Single while those prefixed D are Integer, each with its own Boolean
    ''' flag, so code that formats or compares them must handle both numeric types.
    ''' </summary>
    Public Structure PimMBSelfTestStruct
        Dim OverallFailureCode As Integer
        Dim VSys As Single
        Dim VSysFailFlag As Boolean
        Dim V3_3 As Single
        Dim V3_3FailFlag As Boolean
        Dim V5_0 As Single
        Dim V5_0FailFlag As Boolean
        Dim V5_8 As Single
        Dim V5_8FailFlag As Boolean
        Dim Vn5_0 As Single
        Dim Vn5_0FailFlag As Boolean
        Dim D3_3 As Integer
        Dim D3_3FailFlag As Boolean
        Dim D5_0 As Integer
        Dim D5_0FailFlag As Boolean
        Dim D15_18 As Integer
        Dim D15_18FailFlag As Boolean
        Dim D12_25 As Integer
        Dim D12_25FailFlag As Boolean
    End Structure

    ''' <summary>
    ''' Board identifiers are stored as Single, and the four lock fields are Integer with no paired
    ''' fail flag, unlike every other reading here; the overall code is again independent of the
    ''' flags.
    ''' </summary>
    Public Structure PimAppSelfTestStruct
        Dim OverallFailureCode As Integer
        Dim RfBoardId As Single
        Dim RfBoardIdFailFlag As Boolean
        Dim MBid As Single
        Dim MBidFailFlag As Boolean
        Dim V28_0 As Single
        Dim V28_0FailFlag As Boolean
        Dim F1Temp As Single
        Dim F1TempFailFlag As Boolean
        Dim F2Temp As Single
        Dim F2TempFailFlag As Boolean
        Dim MBTemp As Single
        Dim MBTempFailFlag As Boolean
        Dim F1Lock As Integer
        Dim F2Lock As Integer
        Dim LO1Lock As Integer
        Dim LO2Lock As Integer
    End Structure

    ''' <summary>
    ''' All four results are Decimal. Assigning a Single or Double into them is a narrowing
    ''' conversion that Option Strict Off allows without a cast, and it throws OverflowException for
    ''' values outside the Decimal range, such as infinity or NaN.
    ''' </summary>
    Public Structure TDSCDMA_CodeDomainPower

        '-Demod Summary Group
        Dim ChannelPower As Decimal
        Dim FreqError As Decimal
        '-EVM Data Group
        Dim EVM_RMS As Decimal
        Dim Tau As Decimal

    End Structure

    ''' <summary>
    ''' Frequency error is kept twice, as FreqError and as FreqErrorPPM; nothing here ties them
    ''' together, so setting one leaves the other as it was.
    ''' </summary>
    Public Structure CDMA_CodeDomainPower
        Dim ChannelPower As Decimal
        Dim PilotPower As Decimal
        Dim NoiseFloor As Decimal
        Dim Rho As Decimal
        Dim CarrierFeedThru As Decimal
        Dim Tau As Decimal
        Dim PhaseErrorRMS As Decimal
        Dim FreqError As Decimal
        Dim FreqErrorPPM As Decimal
        'Added for Data Slot
        Dim Page As Decimal
        Dim Sync As Decimal
        Dim Q As Decimal
    End Structure

    ''' <summary>
    ''' Carries RhoPilot, RhoOverall1 and DataModulation like EVDO_DemodSummary, but as a separate
    ''' type, so values move between the two only field by field.
    ''' </summary>
    Public Structure EVDO_CodeDomainPowerData
        Dim DataPower As Decimal
        Dim DataModulation As Rendalor_HandHeld_SH.DataModulationType
        Dim RhoPilot As Decimal
        Dim RhoOverall1 As Decimal
        Dim MaxDataCDP As Decimal
        Dim MinDataCDP As Decimal
    End Structure

    ''' <summary>
    ''' The three lists are reference fields: a new instance holds Nothing in each, so they must be
    ''' created before anything is added, and copying the structure copies only the references, so
    ''' both copies then change the same lists.
    ''' </summary>
    Public Structure EVDO_SpuriousEmission
        Dim OverallPass As Boolean
        ''' <summary>
        ''' Status, Level and Frequency are separate lists with no link between them; entries that
        ''' belong together must sit at the same index in all three, and nothing checks that their
        ''' counts agree.
        ''' </summary>
        Dim Status As System.Collections.Generic.List(Of Boolean)
        Dim Level As System.Collections.Generic.List(Of Decimal)
        Dim Frequency As System.Collections.Generic.List(Of Decimal)
    End Structure

    ''' <summary>
    ''' Several fields carry remarks about being dropped from output, yet they are still declared
    ''' and default to zero, so a reader cannot tell a dropped value from a measured zero.
    ''' </summary>
    Public Structure EVDO_DemodSummary

        Dim PilotPower As Decimal    'Remove from Rev 4.01 Version
        Dim MACPower As Decimal 'Remove from Rev 4.01 Version
        Dim ChannelPower As Decimal
        Dim RhoPilot As Decimal
        Dim RhoMAC As Decimal 'Remove from Rev 4.01 Version
        Dim RhoData As Decimal        'Remove This From Summary OutPut for MS272xC Rev 4.01 Version
        Dim RhoOverall1 As Decimal    'Remove This From Summary OutPut for MS272xC Rev 4.01 Version
        Dim RhoOverall2 As Decimal

        ''' <summary>
        ''' A new instance holds IDLE, value 0, rather than UNKNOWN, value 99, so it reads as IDLE
        ''' until this field is assigned.
        ''' </summary>
        Dim DataModulation As Rendalor_HandHeld_SH.DataModulationType    'Unkown Without No Data

        Dim NoiseFloor As Decimal       'Highest Null CDP   ("Is New for Rev4.01 Version")
        Dim RMSPhaseError As Decimal    'Peformance dependent.... Can increase depending on the Lmt Count Prefrence
        Dim FreqError As Decimal        'Peformance dependent.... Can increase depending on the Lmt Count Prefrence
        Dim Tau As Decimal              'Amonut of Time we are taking to find the Max CDP

    End Structure

    ''' <summary>
    ''' Modulation defaults to GMSK because GMSK is the first member of GSM_ModulationType and so
    ''' equals 0; BSIC is kept as Decimal like the power readings.
    ''' </summary>
    Public Structure GSM_SingleChannelSpectrum

        Dim ChannelPower As Decimal
        Dim BurstPower As Decimal
        Dim AvgBurstPower As Decimal
        Dim Span As Decimal
        Dim OccBandwidth As Decimal
        Dim FreqError As Decimal
        Dim FreqErrorPPM As Decimal
        Dim Modulation As Rendalor_HandHeld_SH.GSM_ModulationType
        Dim BSIC As Decimal
    End Structure

    ''' <summary>
    ''' Shares GSM_ModulationType with the spectrum result, so both report modulation with the same
    ''' three members; TSC, like BSIC there, is Decimal rather than an integer type.
    ''' </summary>
    Public Structure GSM_DemodSummary
        Dim PhaseErrRMS As Decimal
        Dim PhaseErrPeak As Decimal
        Dim EVM_RMS As Decimal
        Dim EVM_Peak As Decimal
        Dim OriginOffset As Decimal
        Dim C_Over_I As Decimal
        Dim MagErr As Decimal
        Dim Modulation As Rendalor_HandHeld_SH.GSM_ModulationType
        Dim TSC As Decimal
    End Structure

    ''' <summary>
    ''' Four Single readings with no overall result or status field.
    ''' </summary>
    Public Structure WCDMA_DemodData
        Dim CPICH As Single
        Dim PCCPCH As Single
        Dim PICH As Single
        Dim SCCPCH As Single
    End Structure

    ''' <summary>
    ''' Twelve Single powers in fixed order: four fields named for negative offsets from 20 MHz down
    ''' to 5 MHz, four main channel fields, then four for positive offsets from 5 MHz up to 20 MHz;
    ''' code that walks them as a table has to follow this declaration order.
    ''' </summary>
    Public Structure WCDMA_ACLRData
        Dim ChannelPower_N20MHz As Single
        Dim ChannelPower_N15MHz As Single
        Dim ChannelPower_N10MHz As Single
        Dim ChannelPower_N5MHz As Single
        Dim MainChannelPower1 As Single
        Dim MainChannelPower2 As Single
        Dim MainChannelPower3 As Single
        Dim MainChannelPower4 As Single
        Dim ChannelPower_5MHz As Single
        Dim ChannelPower_10MHz As Single
        Dim ChannelPower_15MHz As Single
        Dim ChannelPower_20MHz As Single
    End Structure

    ''' <summary>
    ''' CellID is a Decimal, so using it as an index or whole-number identifier needs a conversion
    ''' to an integer type.
    ''' </summary>
    Public Structure LTE_Constellation

        Dim EVM_RMS As Decimal
        Dim EVM_Peak As Decimal

        Dim RefSignalPower As Decimal
        Dim SyncSignalPower As Decimal

        Dim CarrierFreq As Decimal
        Dim CarrierFreqError As Decimal     'In Hertz
        Dim CarrierFreqErrorPPM As Decimal  'In PPM
        Dim CellID As Decimal
    End Structure

    ''' <summary>
    ''' Twelve Integer readings, V0 through V11, the same count as the channels of
    ''' SPASelfTestStruct, which stores its readings as Single instead.
    ''' </summary>
    Public Structure TGADCStruct
        Dim V0 As Integer
        Dim V1 As Integer
        Dim V2 As Integer
        Dim V3 As Integer
        Dim V4 As Integer
        Dim V5 As Integer
        Dim V6 As Integer
        Dim V7 As Integer
        Dim V8 As Integer
        Dim V9 As Integer
        Dim V10 As Integer
        Dim V11 As Integer
    End Structure

    ''' <summary>
    ''' Holds the same four Double fields as DVBTH_Power_All, ISDBTSFN_Channel_Power and
    ''' DVBTHSFN_Channel_Power, not always in the same order; the types are distinct, so one cannot
    ''' be assigned to another without copying field by field.
    ''' </summary>
    Public Structure ISDBT_Power_All
        Dim channelPower_dBm As Double
        Dim voltage_dBuV As Double
        Dim openVoltage_dBuVemf As Double
        Dim fieldStrength As Double
    End Structure

    ''' <summary>
    ''' Five spot phase-noise readings named by offset, plus one integrated value, all Double.
    ''' </summary>
    Public Structure ISDBT_PhaseNoise
        Dim phaseNoise_1k As Double
        Dim phaseNoise_2k As Double
        Dim phaseNoise_4k As Double
        Dim phaseNoise_10k As Double
        Dim phaseNoise_100k As Double
        Dim phaseNoise_Integral_100to6M As Double
    End Structure

    ''' <summary>
    ''' Twelve Doubles in three groups of four, one per layer A, B and C, each group in the same
    ''' order: before Viterbi, before RS, PER, then MER.
    ''' </summary>
    Public Structure ISDBT_BER
        Dim layerABeforeViterbiBER As Double
        Dim layerABeforeRSBER As Double
        Dim layerAPERBER As Double
        Dim layerAMER As Double
        Dim layerBBeforeViterbiBER As Double
        Dim layerBBeforeRSBER As Double
        Dim layerBPERBER As Double
        Dim layerBMER As Double
        Dim layerCBeforeViterbiBER As Double
        Dim layerCBeforeRSBER As Double
        Dim layerCPERBER As Double
        Dim layerCMER As Double
    End Structure

    ''' <summary>
    ''' totalMER is its own field and is not computed here from MER_DATA and MER_TPS.
    ''' </summary>
    Public Structure DVBTH_MER
        Dim totalMER As Double
        Dim MER_DATA As Double
        Dim MER_TPS As Double
    End Structure

    ''' <summary>
    ''' fieldStrength comes first here, whereas ISDBT_Power_All declares it last.
    ''' </summary>
    Public Structure ISDBTSFN_Channel_Power
        Dim fieldStrength As Double
        Dim channelPower_dBm As Double
        Dim voltage_dBuV As Double
        Dim openVoltage_dBuVemf As Double
    End Structure

    Public Structure DVBTHSFN_Channel_Power
        Dim fieldStrength As Double
        Dim channelPower_dBm As Double
        Dim voltage_dBuV As Double
        Dim openVoltage_dBuVemf As Double
    End Structure

    ''' <summary>
    ''' Keeps only two of the four power fields found in DVBTHSFN_Channel_Power.
    ''' </summary>
    Public Structure DVBTHSFN_MER_Power_Main
        Dim fieldStrength As Double
        Dim channelPower_dBm As Double
    End Structure

    ''' <summary>
    ''' Error counts are Double alongside the rates, so they are not bounded by Integer range but
    ''' nothing forces them to be whole numbers.
    ''' </summary>
    Public Structure DVBTH_BER
        Dim beforeViterbiErrorRate As Double
        Dim beforeRSErrorRate As Double
        Dim beforeRSErrorCount As Double
        Dim afterRSErrorRate As Double
        Dim afterRSErrorCount As Double
        Dim PERErrorRate As Double
        Dim PERErrorCount As Double
    End Structure

    Public Structure DVBTH_Power_All
        Dim channelPower_dBm As Double
        Dim voltage_dBuV As Double
        Dim openVoltage_dBuVemf As Double
        Dim fieldStrength As Double
    End Structure

#End Region

#Region "Public Enumerations"


    ''' <summary>
    ''' Members take implicit values 0, 1 and 2 in declaration order, so Fast is what an unassigned
    ''' field holds.
    ''' </summary>
    Public Enum FFTSweepModeEnum
        Fast
        Performance
        NoFFT
    End Enum

    ''' <summary>
    ''' Values run from None = 0 to C2I = 8, and Last evaluates to 9, the number of members before
    ''' it. Last is a sentinel rather than a measurement, so a loop from None to Last - 1 visits
    ''' every real entry, and each member inserted before Last raises Last by one.
    ''' </summary>
    Public Enum MeasureMaskEnum
        None
        FieldStrength
        OccupiedBandwidth
        AdjustedChannelPowerRatio
        ChannelPower
        EmissionBandwidth
        AMFMDemodulation
        PhaseNoise
        C2I
        Last  'Dont add anything after this line, if more than 9 then need change in the MeasureMaskEnum Length 
    End Enum

    Public Enum WCDMA_MaxSpreadingFactor
        LO_256
        HI_512
    End Enum

    Public Enum WalshCode
        Walsh_64
        Walsh_128
    End Enum

    ''' <summary>
    ''' Values are explicit; 19 through 22 are skipped, and DeviceIDSonic below gives some of the
    ''' same numbers to other devices.
    ''' </summary>
    Public Enum DeviceID
        DEV_CPU_FPGA_VERSION = 0
        DEV_CLK_VERSION = 1
        DEV_DEC_VERSION = 2
        DEV_BOARD_ID = 3
        DEV_MEZZ_BOARD_ID = 4
        DEV_MEZZ_FPGA_VERSION = 5
        DEV_SPA_SN = 6
        DEV_SPA_FPGA = 7
        DEV_DSP_FPGA = 8
        DEV_VNA_SN = 9
        DEV_TG_SN = 10
        DEV_TG_FPGA = 11
        DEV_SPA_ID = 12
        DEV_VNA_ID = 13
        DEV_VSG_ID = 14
        DEV_MWVNA_ID = 15
        DEV_MWVNA_SN = 16
        DEV_MWVNA_FPGA = 17
        DEV_MWVNA_DSP_FPGA = 18
        DEV_BER_SN = 23
        DEV_BER_BOARD_ID = 24
        DEV_TG_ANALOG_ID = 25
        DEV_SPA_DIGITAL_ID = 26
        DEV_TG_DIGITAL_ID = 27
        DEV_PIM_FPGA = 28
        DEV_KEYPAD_FPGA = 29
        DEV_KEYPAD_ID = 30
        DEV_CPRI_ID = 31
    End Enum
    ''' <summary>
    ''' Shares names and values 0, 9 and 13 with DeviceID, but puts the keypad ID at 23 and keypad
    ''' FPGA at 24, numbers DeviceID uses for BER entries while giving its keypad entries 30 and 29;
    ''' converting a value from one enum to the other by number therefore changes which device it
    ''' names.
    ''' </summary>
    Public Enum DeviceIDSonic
        DEV_CPU_FPGA_VERSION = 0
        DEV_VNA_SN = 9
        DEV_VNA_ID = 13
        DEV_BSP_VERSION = 19
        DEV_APP_VERSION = 20
        DEV_OPT_BOARD_ID = 21
        DEV_OPT_BOARD_SN = 22
        DEV_KEYPAD_ID = 23
        DEV_KEYPAD_FPGA = 24
    End Enum
    Public Enum PIMRFPath
        Low_Band
        High_Band
    End Enum

    ''' <summary>
    ''' Starts at 1, so 0, the value of an unassigned field, matches no member: Enum.IsDefined
    ''' returns False for it and ToString gives "0".
    ''' </summary>
    Public Enum IFBandwidthState
        NORMAL = 1
        BW_7MHz = 2
        BW_10MHz = 3
        BW_16MHz = 4
        BW_32MHz = 5
    End Enum

    Public Enum TGOutputMode
        CW
        TRACking
    End Enum

    ''' <summary>
    ''' Explicit values are not in order of width, since 32 MHz is 0 and 4 MHz is 1, so comparing
    ''' members with &lt; or &gt; does not compare bandwidths.
    ''' </summary>
    Public Enum SawFilterBandwidth
        SAW_32MHz = 0
        SAW_4MHz = 1
        SAW_16MHz = 2
        SAW_10MHz = 3
        SAW_600kHz = 4
        SAW_60kHz = 5
    End Enum

    Public Enum Color
        CLEAR
        RED
        GREEN
        GRAY
    End Enum

    Public Enum ChargeLEDColor
        OFF
        YELLOW
        GREEN
    End Enum

    Public Enum PowerLEDState
        _OFF
        _ON
        _INT
    End Enum

    ''' <summary>
    ''' Names begin with an underscore because a Visual Basic identifier cannot start with a digit;
    ''' THRU is 3, after the three filter widths.
    ''' </summary>
    Public Enum IFFilter2Enum
        _5_5MHz
        _800kHz
        _40kHz
        THRU
    End Enum

    Public Enum IFFilter1Enum
        _32MHz
        _16MHz
        _10MHz
    End Enum


    Public Enum DemodType
        FM_Wide
        FM_Narrow
        AM
        SSB1
        SSB2
    End Enum

    Public Enum DTPUnit
        METERs
        FEET
    End Enum

    Public Enum TGVNASwitchMode
        VNA_SWITCH_OFF
        VNA_SWITCH_INCIDENT
        VNA_SWITCH_REFLECTED
    End Enum

    Public Enum PIMAverageMode
        LOWNoise
        FAST
    End Enum

    ''' <summary>
    ''' Numerically F1_F2_ON (3) equals F1_ON Or F2_ON (1 Or 2), but the enum has no Flags
    ''' attribute, so 3 prints as F1_F2_ON and TX_OFF is the zero default.
    ''' </summary>
    Public Enum PIMTxState
        TX_OFF
        F1_ON
        F2_ON
        F1_F2_ON
    End Enum

    Public Enum PIMCalID
        Rx_Flatness
        Rx_Atten
        Tx_Flatness
        Tx_PowerVdac
    End Enum

    Public Enum TGNoisePattern
        PATTERN_1
        PATTERN_2
        PATTERN_3
        PATTERN_4
    End Enum

    Public Enum TGTemperatureRange
        N5_TO_P10
        P10_TO_P24
        P24_TO_P45
        OVER_P45
    End Enum

    ''' <summary>
    ''' Runs from 1 to 9 without gaps, so 0 matches no member.
    ''' </summary>
    Public Enum TCXOParameter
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
    ''' Members after the first take implicit values 1 through 18 in declaration order, 19 is
    ''' unused, and explicit values resume at 20 with further gaps. Inserting a member into the
    ''' implicit run shifts every later implicit value, and inserting two would make the last one
    ''' 20, which Visual Basic accepts silently as a duplicate of the next member.
    ''' </summary>
    Public Enum ModelNumberEnum
        MS2721A = 0 'MS2721A
        MS8911A 'MS8911A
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
        S332E = 21
        S361E = 22
        S362E = 23
        MS2712E = 24
        MS2713E = 25
        MT8212E = 26
        MT8222B = 27
        MP1026B = 28
        MS2028A = 29
        MS2038C = 30
        MT8213E = 33
        MT8221B = 34
        MS2026B = 35
        MS2723C = 36
        MS2724C = 37
        MS2725C = 38
        MS2726C = 39
        MS2722C = 41
        MS2026C = 42
        MS2028C = 43
        MS2036C = 44
        MS2024B = 45
        MS2034B = 46
        MS2025B = 47
        MS2035B = 48
        S412E = 51
        MS2711E = 52
        MW82119A = 54
        MS2720T = 55
        MW82119B = 57
        S331L = 100
    End Enum

    ''' <summary>
    ''' The measurement-mode enums for each standard all begin with SUMMARY = 0 and PASS_FAIL = 1,
    ''' but the members after those differ, so the same number means a different mode in each enum
    ''' and must not be converted between them by value.
    ''' </summary>
    Public Enum GSM_MeasurementMode
        SUMMARY
        PASS_FAIL
        SPECTRUM
        POWERVSTIME_FRAME
        POWERVSTIME_SLOT
        DEMODULATOR
        OVER_THE_AIR
    End Enum

    Public Enum GSM_ModulationType
        GMSK
        PSK_8
        UNKNOWN
    End Enum

    Public Enum WCDMA_MeasurementMode
        SUMMARY
        PASS_FAIL
        DEMOD_SUMMARY
        DEMOD_CDP
        DEMOD_CODOGRAM
        DEMOD_HSDPA
        OTA
        RF_SUMMARY
        RF_BANDSPECTRUM
        RF_CHANNELSPECTRUM
        RF_ACLR
        RF_EMISSIONMASK
    End Enum

    Public Enum TDSCDMA_MeasurementMode
        SUMMARY
        PASS_FAIL
        DEMOD_SUMMARY
        DEMOD_CDPDATA
        DEMOD_CDPTABLE
        RF_SUMMARY
        RF_CHANNELSPECTRUM
        RF_POWERVSTIME
        RF_SPECTRUMEMISSION
    End Enum

    Public Enum EVDO_MeasurementMode
        SUMMARY
        PASS_FAIL
        DEMOD_SUMMARY
        DEMOD_CDP
        RF_SUMMARY
        RF_CHANNELSPECTRUM
        RF_POWERVSTIME
        RF_ACPR
        RF_SPURIOUSEMISSION
    End Enum

    Public Enum LTE_MeasurementMode
        SUMMARY
        PASS_FAIL
        MOD_SUMMARY
        MOD_CONSTELLATION
        MOD_CTRLCHANNEL
        RF_SUMMARY
        RF_CHANNELSPECTRUM
        RF_ACLR
        RF_EMMISSIONMASK
        RF_POWERVSTIME
    End Enum

    ''' <summary>
    ''' AUTO is 1 and each later member adds one, so BW_10MHz is 5 and BW_20MHz is 7; values are
    ''' positions, not bandwidths, and 0 matches no member.
    ''' </summary>
    Public Enum LTE_Bandwidth
        AUTO = 1
        BW_1400kHz
        BW_3MHz
        BW_5MHz
        BW_10MHz
        BW_15MHz
        BW_20MHz
    End Enum

    Public Enum EVDO_SlotType
        AUTO
        ACTive
        IDLE
    End Enum

    Public Enum MeasSpeed
        FAST
        NORM
        SLOW
    End Enum

    Public Enum TGAmpPath
        AMP
        THRU
        ATTEN_A
        ATTEN_AB
        ATTEN_B
    End Enum

    Public Enum TGALCLoopMode
        OPEN_LOOP
        CLOSE_LOOP
        HOLD_MODE
        CLOSED_LOW
    End Enum

    ''' <summary>
    ''' Sixteen steps valued 0 to 15; each value is half the decibel figure in its name, so _10dB is
    ''' 5 and a value n stands for 2 × n dB.
    ''' </summary>
    Public Enum TGRFAttenuation
        _0dB
        _2dB
        _4dB
        _6dB
        _8dB
        _10dB
        _12dB
        _14dB
        _16dB
        _18dB
        _20dB
        _22dB
        _24dB
        _26dB
        _28dB
        _30dB
    End Enum

    ''' <summary>
    ''' The values behave as bits: _1A is 1, _1B is 2, _2A is 4 and _2B is 8, and each combined name
    ''' is their sum, so _1A_1B_2A is 1 + 2 + 4 = 7; no combination that includes _2B is named.
    ''' </summary>
    Public Enum TGRFSwitch
        NONE
        _1A
        _1B
        _1A_1B
        _2A
        _1A_2A
        _1B_2A
        _1A_1B_2A
        _2B
    End Enum

    Public Enum TGModMode
        TG_MOD_ON_TEST_WVFRM
        TG_MOD_ON_CARRIER
        TG_MOD_ON
        TG_MOD_OFF
    End Enum

    Public Enum TGModPattern
        PATTERN_1
        PATTERN_2
        PATTERN_3
        PATTERN_4
        PATTERN_5
    End Enum

    Public Enum TGCalState
        ALL_CAL_OFF
        ALC_CAL_ON
        ALL_CAL_ON
    End Enum

    Public Enum SystemLockLevel
        Normal_Locked
        Unlocked_Service
        Unlocked_Debug
    End Enum

    Public Enum DetectionMethodEnum
        POSitive
        RMS
        NEGative
        SAMPle
        QUASi
    End Enum

    Public Enum TraceAvgTypeEnum
        NONE
        MINimum
        MAXimum
        SCALar
    End Enum

    Public Enum VBWType
        LINear
        LOGarithmic
    End Enum

    Public Enum OccupiedBandwidthMethodEnum
        Percent
        dBc
    End Enum

    ''' <summary>
    ''' Each value is the figure in the name, with the digits after the underscore as its decimal
    ''' part, times 1000: RATE_614_4 is 614.4 × 1000 = 614400. Converting a member to Integer
    ''' therefore gives that number directly rather than a position.
    ''' </summary>
    Public Enum CPRI_LinkRate
        RATE_614_4 = 614400
        RATE_1228_8 = 1228800
        RATE_2457_6 = 2457600
        RATE_3072_0 = 3072000
        RATE_4915_2 = 4915200
        RATE_6144_0 = 6144000
        RATE_9830_4 = 9830400
        RATE_10137_6 = 10137600
    End Enum

    ''' <summary>
    ''' Values equal the bandwidth figure in each name, so 0 matches no member.
    ''' </summary>
    Public Enum CPRI_Bandwidth
        BW_5MHz = 5
        BW_10MHz = 10
        BW_15MHz = 15
        BW_20MHz = 20

    End Enum

    ''' <summary>
    ''' Implicit values count up from 1: BW_1250kHz is 1 and BW_10MHz is 11, so these are positions,
    ''' unlike CPRI_Bandwidth, whose values equal its figures.
    ''' </summary>
    Public Enum WiMAX_Bandwidth
        BW_1250kHz = 1
        BW_1500kHz
        BW_1750kHz
        BW_2500kHz
        BW_3MHz
        BW_3500kHz
        BW_5MHz
        BW_5500kHz
        BW_6MHz
        BW_7MHz
        BW_10MHz
    End Enum

    Public Enum WiMAX_CPRatio
        RATIO_1OVER4 = 1
        RATIO_1OVER8
        RATIO_1OVER16
        RATIO_1OVER32
    End Enum

    ''' <summary>
    ''' Same encoding as CPRI_LinkRate, and RATE_3072_0 and RATE_6144_0 carry identical numbers in
    ''' both, but they remain distinct types, which Option Strict Off converts between without a
    ''' cast.
    ''' </summary>
    Public Enum OBSAI_LinkRate
        RATE_768_0 = 768000
        RATE_1536_0 = 1536000
        RATE_3072_0 = 3072000
        RATE_6144_0 = 6144000
    End Enum

    Public Enum OBSAI_DisplayMode
        SING
        DUAL
    End Enum

    Public Enum OBSAI_MeasurementMode
        SPECTRUM
        SPECTROGRAM
    End Enum

    ''' <summary>
    ''' ISDBT_NONE is 2, not 0, so a fresh field holds ISDBT_UHF; DVBTH_ChannelMap instead puts its
    ''' NONE member at 0.
    ''' </summary>
    Public Enum ISDBT_ChannelMap
        ISDBT_UHF
        ISDBT_IF
        ISDBT_NONE
        ISDBT_UHF_BRAZIL
    End Enum

    Public Enum ISDBT_MeasurementMode
        ISDBT_SINGLE_MODE
        ISDBT_CONTINUOUS_MODE
        ISDBT_AVG_MODE
    End Enum

    Public Enum ISDBT_MeasurementType
        ISDBT_FIELD_STRENGTH
        ISDBT_MODULATION_ANALYSIS
        ISDBT_SPECTRUM_MSK
        ISDBT_PH_NOISE
        ISDBT_SPURIOUS_EMISSIONS
    End Enum

    Public Enum ISDBT_BrazilMaskType
        ISDBT_BRAZIL_CRITICAL
        ISDBT_BRAZIL_SUBCRITICAL
        ISDBT_BRAZIL_NONCRITICAL
    End Enum

    Public Enum ISDBT_BrazilMaskFilter
        BRAZIL_DEFAULT
        BRAZIL_USER1
        BRAZIL_USER2
        BRAZIL_USER3
    End Enum

    Public Enum DVBTH_ChannelMap
        DVBTH_NONE
        DVBTH_UHF_JAPAN
        DVBTH_UHF_EUROPE
        DVBTH_UHF_AUSTRALIA
    End Enum

    Public Enum DVBTH_MeasurementMode
        DVBTH_SINGLE_MODE
        DVBTH_CONTINUOUS_MODE
        DVBTH_AVG_MODE
        DVBTH_MOVING_AVG_MODE
        DVBTH_REPEAT
    End Enum

    Public Enum DVBTH_MeasurementType
        DVBTH_SIGNAL_POWER
        DVBTH_MODULATION_ANALYSIS
        DVBTH_SPECTRUM_MONITOR
        DVBTH_CARRIER_MER
        DVBTH_BER
    End Enum

    ''' <summary>
    ''' TriggerSource and TriggerType have identical member names and values 0 to 2, yet are
    ''' separate types, so a value of one passes to a parameter of the other only through a
    ''' conversion.
    ''' </summary>
    Public Enum TriggerSource
        IMMediate
        EXTernal
        VIDeo
    End Enum

    Public Enum TriggerType
        IMMediate
        EXTernal
        VIDeo
    End Enum

    Public Enum MarkerMode
        MarkerMode_Zone
        MarkerMode_Normal
    End Enum

    Public Enum MarkerZoom
        Marker_Zoom
        Marker_ALL
    End Enum

    Public Enum PNTriggerType
        NOTRig
        GPS
        EXT
    End Enum

    Public Enum RxTriggerSourceType
        FRE
        RF
    End Enum

    Public Enum BiasTeeCurrentSetting
        Low
        High
    End Enum

    Public Enum GPSBiasTeeVoltage
        V3_3
        V5_0
    End Enum

    Public Enum StorageLocation
        INTernal
        USB
    End Enum

    ''' <summary>
    ''' Apart from UNKNOWN and NORMAL, each value is a distinct power of two from 1 to 2048, so
    ''' several conditions fit in one number; RF_OVERPOWER Or SATURATION is 2 + 8 = 10, which has no
    ''' name and prints as 10 because the enum has no Flags attribute.
    ''' </summary>
    Public Enum NoiseDiodeCalStatus
        ''' <summary>
        ''' -1 has every bit set in two's complement, so a test such as (status And SATURATION)
        ''' &lt;&gt; 0 is true for UNKNOWN; check for UNKNOWN before testing single bits, while
        ''' NORMAL has no bits set.
        ''' </summary>
        UNKNOWN = -1
        NORMAL = 0
        DEBUG = 1
        RF_OVERPOWER = 2
        ADC_OUT_OF_RANGE = 4
        SATURATION = 8
        POOR_RANGE = 16
        LEVEL_UNDER = 32
        EXT_REF_NOT_PRESENT = 64
        REF_UNLOCKED = 128
        SAMPLER_PLL_UNLOCKED = 256
        LO1_PLL_UNLOCKED = 512
        LO2_PLL_UNLOCKED = 1024
        LO3_PLL_UNLOCKED = 2048
    End Enum

    ''' <summary>
    ''' Values are not consecutive: 3 is skipped before QAM_16 and UNKNOWN is 99, so looping over a
    ''' numeric range visits unnamed values.
    ''' </summary>
    Public Enum DataModulationType
        IDLE = 0
        QPSK = 1
        PSK_8 = 2
        QAM_16 = 4
        UNKNOWN = 99
    End Enum


    ''' <summary>
    ''' NORMAL is 0, so an unassigned field reads as NORMAL.
    ''' </summary>
    Public Enum TGADCStatus
        NORMAL
        LOW
        HIGH
        UNKNOWN
    End Enum

    ''' <summary>
    ''' All values are distinct, so a Select Case on a received code matches at most one member. For
    ''' most keys the UP code is the DOWN code plus 8: SOFT_KEY_1 goes from &amp;H1 to &amp;H9 and
    ''' ENTER from &amp;H33 to &amp;H3B.
    ''' </summary>
    Public Enum KeyPressEnum
        'Updating Hard Keys
        HARD_KEY_1_UP = &H4C
        HARD_KEY_2_UP = &H4B
        HARD_KEY_3_UP = &H4A
        HARD_KEY_4_UP = &H49
        HARD_KEY_5_UP = &H48
        ''' <summary>
        ''' Breaks the pattern of the other hard keys, which step down by one from &amp;H4C and sit
        ''' 8 above their DOWN codes; its UP and DOWN codes differ by 1 at the top of the byte
        ''' range.
        ''' </summary>
        HARD_KEY_6_UP = &HFF
        HARD_KEY_1_DOWN = &H44
        HARD_KEY_2_DOWN = &H43
        HARD_KEY_3_DOWN = &H42
        HARD_KEY_4_DOWN = &H41
        HARD_KEY_5_DOWN = &H40
        HARD_KEY_6_DOWN = &HFE

        'Updating Soft Keys
        SOFT_KEY_1_UP = &H9
        SOFT_KEY_2_UP = &HA
        SOFT_KEY_3_UP = &H2A
        SOFT_KEY_4_UP = &H29
        SOFT_KEY_5_UP = &H2C
        SOFT_KEY_6_UP = &H28
        SOFT_KEY_7_UP = &H1E
        SOFT_KEY_8_UP = &H3E
        SOFT_KEY_1_DOWN = &H1
        SOFT_KEY_2_DOWN = &H2
        SOFT_KEY_3_DOWN = &H22
        SOFT_KEY_4_DOWN = &H21
        SOFT_KEY_5_DOWN = &H24
        SOFT_KEY_6_DOWN = &H20
        SOFT_KEY_7_DOWN = &H16
        SOFT_KEY_8_DOWN = &H36

        'Updating Numeric Keys
        NUMERIC_KEY_0_UP = &H38
        NUMERIC_KEY_1_UP = &H39
        NUMERIC_KEY_2_UP = &H3D
        NUMERIC_KEY_3_UP = &H3A
        NUMERIC_KEY_4_UP = &H1D
        NUMERIC_KEY_5_UP = &H1B
        NUMERIC_KEY_6_UP = &H1A
        NUMERIC_KEY_7_UP = &H19
        NUMERIC_KEY_8_UP = &H1C
        NUMERIC_KEY_9_UP = &H18
        NUMERIC_KEY_SIGN_UP = &H2D
        NUMERIC_KEY_DECIMAL_UP = &H3C
        NUMERIC_KEY_0_DOWN = &H30
        NUMERIC_KEY_1_DOWN = &H31
        NUMERIC_KEY_2_DOWN = &H35
        NUMERIC_KEY_3_DOWN = &H32
        NUMERIC_KEY_4_DOWN = &H15
        NUMERIC_KEY_5_DOWN = &H13
        NUMERIC_KEY_6_DOWN = &H12
        NUMERIC_KEY_7_DOWN = &H11
        NUMERIC_KEY_8_DOWN = &H14
        NUMERIC_KEY_9_DOWN = &H10
        NUMERIC_KEY_SIGN_DOWN = &H25
        NUMERIC_KEY_DECIMAL_DOWN = &H34
        'Others
        ESCAPE_KEY_UP = &H8
        ''' <summary>
        ''' Zero is also the value of an unassigned field of this type, so an unset variable reads
        ''' as ESCAPE_KEY_DOWN; the UP code &amp;H8 still fits the plus-8 pairing.
        ''' </summary>
        ESCAPE_KEY_DOWN = 0 'No Code sent for take action on down key
        BACK_KEY_UP = &H2E
        BACK_KEY_DOWN = &H26
        SHIFT_KEY_UP = &H2B
        SHIFT_KEY_DOWN = &H23
        ENTER_KEY_UP = &H3B
        ENTER_KEY_DOWN = &H33
        UP_KEY_UP = &HE
        UP_KEY_DOWN = &H6
        DOWN_KEY_UP = &HD
        DOWN_KEY_DOWN = &H5
        LEFT_KEY_UP = &HB
        LEFT_KEY_DOWN = &H3
        RIGHT_KEY_UP = &HC
        RIGHT_KEY_DOWN = &H4

        ''' <summary>
        ''' Follows the same plus-8 pairing, &amp;H57 to &amp;H5F.
        ''' </summary>
        TWIDDLE_ENTER_KEY_UP = &H5F
        TWIDDLE_ENTER_KEY_DOWN = &H57

        'Special Keys
        DEBUG_MODE_KEY = &HA0
        ''' <summary>
        ''' The two mode keys have single codes, &amp;HA0 and &amp;HA1, with no UP and DOWN pair,
        ''' and sit above every other code except the two HARD_KEY_6 codes.
        ''' </summary>
        SERVICE_MODE_KEY = &HA1
        MENU_KEY_UP = &H4D
        MENU_KEY_DOWN = &H45
    End Enum


#End Region

End Class
