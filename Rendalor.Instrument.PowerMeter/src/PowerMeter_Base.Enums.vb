Partial Public MustInherit Class PowerMeter_Base
    Implements IPowerMeter

    ''' <summary>
    ''' Enumerates the Operation Mode types that are supported 
    ''' </summary>
    Public Enum OperationMode
        ''' <summary>
        ''' Power Meter mode to be used with one sensor
        ''' </summary>
        SingleSensorPowerMeter
        ''' <summary>
        ''' Power ratio mode to be used with two sensors
        ''' </summary>
        PowerRatio
        ''' <summary>
        ''' Power splicing mode to be used with two sensors
        ''' </summary>
        PowerSplicing
        ''' <summary>
        ''' TDD MSR mode to be used with two sensors
        ''' </summary>
        TDDMS_1TCS_41TDD
        ''' <summary>
        ''' TDD MSR mode to be used with two sensors and DUTY CYCLE 
        ''' </summary>
        TDDMS_1TCS_40TDD
        ''' <summary>
        ''' RFID mode to be used with one sensor
        ''' </summary>
        RFID_CPN
        ''' <summary>
        ''' Gated mode to be used with one sensor
        ''' </summary>
        GateMode
        ''' <summary>
        ''' EDGE Pulser mode
        ''' </summary>
        TDDEDGE
    End Enum

    ''' <summary>
    ''' Enumerates the Averaging Types that are supported 
    ''' </summary>
    Public Enum AveragingType
        ''' <summary>
        ''' Automatic averaging
        ''' </summary>
        AUTO
        ''' <summary>
        ''' Manual averaging
        ''' </summary>
        MANUAL
        ''' <summary>
        ''' Reset averaging
        ''' </summary>
        RESET
    End Enum

    ''' <summary>
    ''' Enumerates the available arming types to trigger the sensors
    ''' </summary>
    Public Enum TriggerSource
        ''' <summary>
        ''' Arms the trigger from the internal trigger
        ''' </summary>
        IMM
        ''' <summary>
        ''' Arms the trigger from the TTL trigger
        ''' </summary>
        EXT
        ''' <summary>
        ''' Arms the trigger from the HOST
        ''' </summary>
        BUS
        ''' <summary>
        ''' Arms the trigger from the Level trigger
        ''' </summary>
        LEV
    End Enum

    ''' <summary>
    ''' Enumerates the available Channel numbers that can be used
    ''' </summary>
    Public Enum ChannelNumber
        ''' <summary>
        ''' Channel number A 
        ''' </summary>
        A
        ''' <summary>
        ''' Channel number B 
        ''' </summary>
        B
    End Enum

    ''' <summary>
    ''' Enumerates the available Averaging modes 
    ''' </summary>
    Public Enum LowLevelAveragingMode
        ''' <summary>
        ''' Auto Averaging mode is ON
        ''' </summary>
        [ON]
        ''' <summary>
        ''' Auto Averaging mode is OFF
        ''' </summary>
        OFF
        ''' <summary>
        ''' Auto Averaging mode is Auto
        ''' </summary>
        AUTO
    End Enum

    ''' <summary>
    ''' IEEE data type
    ''' </summary>
    Public Enum IEEE488_2DataType
        ''' <summary>
        ''' Integer data
        ''' </summary>
        NR1
        ''' <summary>
        ''' Floating Point data
        ''' </summary>
        NR3
    End Enum

    ''' <summary>
    ''' Enumerates the available channel configurations
    ''' </summary>
    Public Enum ChannelConfiguration
        ''' <summary>
        ''' Channel configuration to read absolute power value of sensor A
        ''' </summary>
        AONLY
        ''' <summary>
        ''' Channel configuration to read absolute power value of sensor B
        ''' </summary>
        BONLY
        ''' <summary>
        ''' Channel configuration to read the power ratio (A/B) of sensors used 
        ''' </summary>
        ARELB
        ''' <summary>
        ''' Channel configuration to read the power ratio (B/A) of sensors used 
        ''' </summary>
        BRELA
        ''' <summary>
        ''' Channel configuration to read the relative (ZoneA-ZoneB) power of sensors used 
        ''' </summary>
        ZONE_A
        ''' <summary>
        ''' Channel configuration to read the relative (ZoneB-ZoneA) power of sensors used 
        ''' </summary>
        ZONE_B
        ''' <summary>
        ''' Channel configuration to read the gate averaged power values of sensor 
        ''' </summary>
        GAVG
        ''' <summary>
        ''' GOFF - Used in Gated mode to read the value of signal outside the gate.
        ''' </summary>
        GOFF
        ''' <summary>
        ''' Channel configuration to read the gated peak power values of sensor 
        ''' </summary>
        GPK
        ''' <summary>
        ''' Channel configuration to read the gate minimum power values of sensor 
        ''' </summary>
        GMIN
        ''' <summary>
        ''' Channel configuration to read the gate crest factor values of sensor 
        ''' </summary>
        GCRST
    End Enum

    ''' <summary>
    ''' Average or peak selection passed to SetChannelMeasurementMode. Members take implicit values
    ''' by declaration order, AVG = 0 and PK = 1, so reordering them changes any value stored or
    ''' cast as an integer.
    ''' </summary>
    Public Enum MeasurementMode
        AVG
        PK
    End Enum

    ''' <summary>
    ''' Enumerates the CW Mode available types
    ''' </summary>
    Public Enum CwMode
        ''' <summary>
        ''' CW mode set to 50 percent
        ''' </summary>
        CW50PER
        ''' <summary>
        ''' CW mode set to 99 percent
        ''' </summary>
        CW99PER
    End Enum

    ''' <summary>
    ''' Enumerates the available sensor Short or Open states
    ''' </summary>
    Public Enum SensorZeroState
        ''' <summary>
        ''' Sensor zero state is short or open
        ''' </summary>
        SHORT_OR_OPEN
        ''' <summary>
        ''' Sensor zero state is Short
        ''' </summary>
        SHORT_ONLY
        ''' <summary>
        ''' Sensor zero state is Open
        ''' </summary>
        OPEN_ONLY
    End Enum

    ''' <summary>
    ''' Enumerates the available sensor calibration states
    ''' </summary>
    Public Enum SensorCalState
        ''' <summary>
        ''' Sensor calibration state is CAL not needed
        ''' </summary>
        CAL_NOT_NEEDED
        ''' <summary>
        ''' Sensor calibration state is CAL needed
        ''' </summary>
        CAL_NEEDED
    End Enum

    ''' <summary>
    ''' Enumerates the Sensor ports available
    ''' </summary>
    Public Enum SensorPort
        ''' <summary>
        ''' Sensor port A is selected
        ''' </summary>
        A
        ''' <summary>
        ''' Sensor ports A and B are selected
        ''' </summary>
        AandB
        ''' <summary>
        ''' Sensor port B is selected
        ''' </summary>
        B
    End Enum

    ''' <summary>
    ''' Fast or slow setting passed to SetSensorOperationMode. By declaration order FAST = 0 and
    ''' SLOW = 1.
    ''' </summary>
    Public Enum SensorOperationMode
        FAST
        SLOW
    End Enum

    ''' <summary>
    ''' Measurement mode passed to SetSensorMeasurementMode. DEFAULT and STATIC are Visual Basic
    ''' keywords, so the brackets are needed to use them as member names, and callers still write
    ''' SensorMeasurementMode.DEFAULT.
    ''' </summary>
    Public Enum SensorMeasurementMode
        ''' <summary>
        ''' Implicit values follow declaration order: DEFAULT = 0, STATIC = 1, DYNAMIC = 2.
        ''' </summary>
        [DEFAULT]
        [STATIC]
        DYNAMIC
    End Enum

    ''' <summary>
    ''' Passed to SetRangeHold, where AUTO = 0 selects auto detector range and HOLD = 1 selects
    ''' range hold.
    ''' </summary>
    Public Enum SensorRangeMode
        AUTO
        HOLD
    End Enum
End Class
