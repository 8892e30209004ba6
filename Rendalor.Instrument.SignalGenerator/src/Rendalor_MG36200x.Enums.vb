' Nested enumerations declared in one part of the partial class Rendalor_MG36200x, naming modes,
' states, hardware components, bit masks and ADC channels as integer values. Most enums take
' implicit values counted from zero in declaration order, so inserting or reordering a member
' changes every later value. Several start at 1 or set explicit values instead. YIGBits is the
' only enum built from single-bit powers of two.
Imports Rendalor.Instrument


Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator


#Region "Enumerations"

    ''' <summary>
    ''' Numbering starts at 1, so the type's default value 0 matches no named member.
    ''' </summary>
    Public Enum SystemDefaultResetType
        Factory = 1
        Master = 2
    End Enum


    ''' <summary>
    ''' Each member is a distinct power of two, so values combine with Or and are tested with And.
    ''' For example, SWEEP Or BAND_12 gives 5. Because the enum has no Flags attribute, ToString on
    ''' a combined value returns "5" rather than the member names.
    ''' </summary>
    Public Enum YIGBits
        SWEEP = 1
        H_CW = 2
        BAND_12 = 4
        CW_FILTER = 8
        BAND_11 = 16
        _FM_ENABLE = 32
        YIG_FILTER = 64
        _FM_SWP_ENA = 128
    End Enum


    ''' <summary>
    ''' LOW is 0, so it is also the value an uninitialised YTOBand holds.
    ''' </summary>
    Public Enum YTOBand
        ' These values with carefully selected to match the 
        ' bit definition in the YIG driver board.
        LOW = 0       '   00
        HIGH = 1      '   01
    End Enum


    Public Enum YigType
        RENDALOR = 0
        ESFERA = 1
        ULAMBDA = 2
    End Enum


    ''' <summary>
    ''' The values are AUTO=0, INTernal=1, EXTernal=2. These agree with ReferenceType below, but not
    ''' with LFRefSrcOscMode, where EXTernal is 4. A numeric cast between those two enums would
    ''' therefore pick the wrong member.
    ''' </summary>
    Public Enum RefSrcOscMode
        AUTO
        INTernal
        EXTernal
    End Enum

    Public Enum LFRefSrcOscMode
        AUTO
        INTernal
        IRUBidium
        GPPS
        EXTernal
        EPPS
        RPPS
    End Enum


    ''' <summary>
    ''' The values run from LOCK=0 to OFF=4, so a zero value reads as LOCK.
    ''' </summary>
    Public Enum RefHighFreqOscLoopLockState
        LOCK
        FREE
        ACQUIRING
        ERR
        OFF
    End Enum

    Public Enum LockLoopState
        OPEN
        CLOSED
    End Enum

    Public Enum RefOscState
        Ref1PPS
        Ref10MHz
        Ref100MHz
        Ref1600MHz
    End Enum

    ''' <summary>
    ''' Setting INTernal=1 and EXTernal=2 explicitly keeps the same numbers as the like-named
    ''' members of RefSrcOscMode.
    ''' </summary>
    Public Enum ReferenceType
        INTernal = 1
        EXTernal = 2
    End Enum



    ''' <summary>
    ''' The twelve members take the values 0 through 11 in order, running from LEXTernal_100MHz=0 to
    ''' ECOL=11.
    ''' </summary>
    Public Enum RefOscLoopLockState
        LEXTernal_100MHz
        LEXTernal_10MHz
        LRUBidium_10MHz
        LGPS_10MHz
        FREE_100MHz
        FREE_10MHz
        EEXTernalNotLocked_100MHz
        EEXTernalNotLocked_10MHz
        ERUBidium_10MHz
        EGPS_10MHz
        ACQ
        ECOL
    End Enum

    Public Enum HighFreqRefBandwidth
        WIDE
        NARRow
    End Enum

    Public Enum IncludeRefOSCPreSet
        YES
        NO
    End Enum

    Public Enum FMHPFFilterCouplingMode
        DC
        HP63HZ
        HP1KHZ
    End Enum

    Public Enum FMPLLMode
        Locked
        Locked1
        Locked2
        Unlocked
    End Enum

    Public Enum FMCalTuneGainPosition
        GFM_0L
        GFM_1L
        GFM_2L
        GFM_3L
        GFM_4H
        GFM_5H
        GFM_6H
        GFM_7H
    End Enum


    Public Enum SystemLockLevel
        Normal
        Service
        Debug
    End Enum

    Public Enum LanguageType
        SCPI
        NATIVE
    End Enum

    ''' <summary>
    ''' The values are MIN_=1, MAX_=2 and DEFAULT_=3, since the implicit members count on from the
    ''' explicit 1.
    ''' </summary>
    Public Enum MinMax
        MIN_ = 1
        MAX_
        DEFAULT_
    End Enum


    ''' <summary>
    ''' The module identifiers take the values 0 through 6 in declaration order.
    ''' </summary>
    Public Enum ModuleToRead
        REFERENCE_ID
        DDC_ID
        SYNTHESIZER_ID
        ALC_ID
        YIG_ID
        SWITCHED_FILTER_ID
        FREQUENCY_EXTENSION_ID
    End Enum


    ''' <summary>
    ''' The values are implicit: _CW=0, _FIXed=1, _LIST=2, _SWEEP=3. Adding or moving a member would
    ''' shift these numbers.
    ''' </summary>
    Public Enum SweepMode
        ' These values with carefully selected to match the 
        ' bit definition in the frontend Controller board.
        _CW
        _FIXed
        _LIST
        _SWEEP
    End Enum


    Public Enum TriggerMode
        Sweep
        Point
    End Enum

    Public Enum TriggerSource
        BUS
        IMMediate
        EXTernal
    End Enum

    ''' <summary>
    ''' This enum has the same names and values as FMModulationSource further down, running from
    ''' INTernal1=0 to EXTernal2=3.
    ''' </summary>
    Public Enum PMModulationSource
        INTernal1
        EXTernal
        EXTernal1
        EXTernal2
    End Enum

    ''' <summary>
    ''' Starting at 1 gives SineWave=1 through UniformNoise=7, so 0 names no waveform.
    ''' </summary>
    Public Enum PMModulationWaveForm
        SineWave = 1
        GaussianNoise
        NegativeRamp
        PositiveRamp
        SquareWave
        TriangleWave
        UniformNoise
    End Enum

    Public Enum PMMode
        LNOise
        WDEViation
    End Enum

    Public Enum PMPolarity
        POSitive = 1
        NEGative
    End Enum


    ''' <summary>
    ''' The brackets only escape the identifier. The member is still named PTP and has the value 0.
    ''' </summary>
    Public Enum FMMeterDetection
        [PTP]
        POS
        NEG
        AVG
    End Enum

    Public Enum SweepFailureInfoType
        AllFailureInformation
        LastFailureInformation
    End Enum

    ''' <summary>
    ''' Because numbering starts at 1, each member's value equals its suffix, for example
    ''' ShaperDAC8=8.
    ''' </summary>
    Public Enum ShaperDACNumber
        ShaperDAC1 = 1
        ShaperDAC2
        ShaperDAC3
        ShaperDAC4
        ShaperDAC5
        ShaperDAC6
        ShaperDAC7
        ShaperDAC8
    End Enum

#End Region

#Region "Miscellaneous Commands"

    Public Enum FMModulationSource
        INTernal1
        EXTernal
        EXTernal1
        EXTernal2
    End Enum

    Public Enum FMModulationWaveForm
        SineWave = 1
        GaussianNoise
        NegativeRamp
        PositiveRamp
        SquareWave
        TriangleWave
        UniformNoise
    End Enum

    Public Enum FMPolarity
        POSitive = 1
        NEGative
    End Enum

    ''' <summary>
    ''' The units take the values 0 through 6, from picoseconds up to hours.
    ''' </summary>
    Public Enum PulseUnits
        PS_PicoSecs
        NS_NanoSecs
        US_microSecs
        MS_milliSecs
        S_Secs
        MIN_minutes
        HR_hour
    End Enum

    Public Enum PulseModulationTriggerType
        FREerun
        GATed
        DELayed
        TRIGgered
        TRGDelay
        COMPosite
    End Enum

    ''' <summary>
    ''' Both names begin with an underscore because an identifier cannot start with a digit.
    ''' </summary>
    Public Enum HPRefDACType
        _16bit
        _14bit
    End Enum
#End Region


#Region "ENUMS"

    ''' <summary>
    ''' There are eleven components, valued from SYSTem=0 to MISCellaneous=10.
    ''' </summary>
    Public Enum HWComp
        SYSTem
        CPU
        SYN
        ALC
        SWF
        DDC
        REFerence
        YIG
        MODulation
        FEM
        MISCellaneous
    End Enum

    ''' <summary>
    ''' The Rendalor MG369xB instrument has several ADC's mounted on the 
    ''' Frontend control board.  This enum identifies the specific ADC channel
    ''' that is to be read.
    ''' </summary>
    Public Enum SF_STDPWR_ADC_Channel
        ''' <summary>
        ''' The channels are valued 0 through 13 in declaration order, so inserting a channel
        ''' renumbers every one after it.
        ''' </summary>
        SWF_STDPWR_P2_5V
        SWF_STDPWR_P3_3V
        SWF_STDPWR_P5_0V
        SWF_STDPWR_P8_0V
        SWF_STDPWR_P10_0V
        SWF_STDPWR_PD_Current
        SWF_STDPWR_DA_Current
        SWF_STDPWR_PA_Current
        SWF_STDPWR_BOARD_ID
        SWF_STDPWR_M2_5V
        SWF_STDPWR_M5_0V
        SWF_STDPWR_M32_0V
        SWF_STDPWR_M37_0V
        SWF_STDPWR_M3_3V
    End Enum

    ''' <summary>
    ''' There are eighteen channels valued 0 through 17. The layout differs from the standard-power
    ''' list, for example P28_0V is 5 here while PD_Current is 5 there.
    ''' </summary>
    Public Enum SF_HIGHPWR_ADC_Channel
        SWF_HIGHPWR_P2_5V
        SWF_HIGHPWR_P3_3V
        SWF_HIGHPWR_P5_0V
        SWF_HIGHPWR_P8_0V
        SWF_HIGHPWR_P10_0V
        SWF_HIGHPWR_P28_0V
        SWF_HIGHPWR_ALC1_MON
        SWF_HIGHPWR_ALC2_MON
        SWF_HIGHPWR_DA1_Current
        SWF_HIGHPWR_DA2_Current
        SWF_HIGHPWR_PA1_Current
        SWF_HIGHPWR_PA2_Current
        SWF_HIGHPWR_PA3_Current
        SWF_HIGHPWR_M2_5V
        SWF_HIGHPWR_M5_0V
        SWF_HIGHPWR_M32_0V
        SWF_HIGHPWR_M37_0V
        SWF_HIGHPWR_M3_3V
    End Enum

    ''' <summary>
    ''' Both values are set explicitly rather than left to implicit numbering.
    ''' </summary>
    Public Enum Synthesizer_Board_ADC_Channel
        YIG_LOOP_MON = 0
        YIG_LOOP_MON_PHASE_DEVIATION = 1
    End Enum

    ''' <summary>
    ''' There are twenty-three channels valued 0 through 22, from REG_BRD_BOARD_ID=0 to
    ''' REG_BRD_M40_0V=22.
    ''' </summary>
    Public Enum Regulator_Board_ADC_Channel
        REG_BRD_BOARD_ID
        REG_BRD_VFAN
        REG_BRD_P1_5V
        REG_BRD_P3_3V
        REG_BRD_P3_9V
        REG_BRD_P6_STDBY
        REG_BRD_P6_0V
        REG_BRD_P9_0V
        REG_BRD_P10_0V
        REG_BRD_P13_0V
        REG_BRD_P13_CURRENT
        REG_BRD_P15_0V
        REG_BRD_P16_0V
        REG_BRD_P24_0V
        REG_BRD_P25_0V
        REG_BRD_P30_0V
        REG_BRD_M6_STDBY
        REG_BRD_M6_0V
        REG_BRD_M13_STDBY
        REG_BRD_M15_0V
        REG_BRD_M16_0V
        REG_BRD_M30_0V
        REG_BRD_M40_0V
    End Enum

    ''' <summary>
    ''' The Rendalor MG369xB instrument has several ADC's mounted on the 
    ''' Modulation Processor board.  This enum identifies the specific ADC channel
    ''' that is to be read.
    ''' </summary>
    Public Enum ModProcBoard_ADC_Channel
        ''' <summary>
        ''' The four channels take the values 0 through 3.
        ''' </summary>
        P2_5_Volt_Supply
        P3_3_Volt_Supply
        AM_Meter
        AM_OUT
    End Enum

    ''' <summary>
    ''' The Rendalor MG369xB instrument has several ADC's mounted on the 
    ''' Frontend control board.  This enum identifies the specific ADC channel
    ''' that is to be read.
    ''' </summary>
    Public Enum FEM_ADC_Channel
        ''' <summary>
        ''' There are fifteen channels valued 0 through 14. This list does not match
        ''' SF_STDPWR_ADC_Channel by number: value 3 is P5_0V_Mult here but P8_0V there.
        ''' </summary>
        P2_5V
        P3_3V
        P5_0V
        P5_0V_Mult
        P5_0V_PA
        VGA1_Current
        VGA2_Current
        DA_Current
        PA_Current
        BOARD_ID_Voltage
        M2_5V
        M5_0V
        M37_0V
        M3_3V
        P24_0V
    End Enum

#End Region


End Class
