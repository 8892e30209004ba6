Imports Rendalor.Instrument

''' <summary>
''' This default is for generators that need only frequency, power, RF output on/off and pulse
''' on/off. Every other member throws NotSupportedException until a derived class overrides it.
''' </summary>
<Serializable()> Public Class SignalGenerator_Base
    Inherits InstrumentObject
    Implements ISignalGenerator

    Enum ApplicationNumber As Integer
        CWSG = 1
    End Enum

    Enum PulseModulationPolarity As Integer
        NORmal = 0
        INVerted = 1
    End Enum

    Enum PulseModulationSource As Integer
        INTernal1 = 0
        INTernal2 = 1
        EXTernal1 = 2
        EXTernal2 = 3
    End Enum

    ''' <summary>
    ''' Field initializers run before the constructor body, so these values are already set when
    ''' InitializeForSimulation reads them.
    ''' </summary>
    Protected SIMULATION_DEFAULT_IDN_RESPONSE As String = "Agilent,HP8648D,12345678,V0.00"
    ''' <summary>
    ''' The simulated power range is -120 to 20 dBm, passed to SetSimulationNumericRange as
    ''' lower bound, then upper bound.
    ''' </summary>
    Protected SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20
    Protected SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -120

    Protected Const CMD_FREQ As String = ":FREQuency:CW"
    Protected Const CMD_POWER As String = ":POWer:AMPLitude"
    Protected Const CMD_RF_OUTPUT_STATE As String = ":OUTPut:STATe"

    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
        ' This is an overridable call made from the constructor. A derived override runs here
        ' before the derived class's own field initializers, so it must not depend on them.
        InitializeForSimulation()
    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub

    Protected Overridable Sub InitializeForSimulation()
        SetSimulationNumericRange(SIMULATION_DEFAULT_POWER_LOWER_BOUND, _
                                  SIMULATION_DEFAULT_POWER_UPPER_BOUND)
    End Sub

    ''' <summary>
    ''' Queries identity of the instrument
    ''' </summary>
    ''' <param name="response">String containing instrument response</param>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        ' In simulation the instrument is not queried; the response comes from the field,
        ' which a derived class may set to its own text.
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

    ''' <summary>
    ''' Sets the CW frequency
    ''' </summary>
    ''' <param name="frequency">Frequency value to be set</param>
    ''' <param name="unit">Units of frequency</param>
    Public Overridable Sub SetFreq(ByVal frequency As Decimal, _
                                   Optional ByVal unit As FrequencyUnit = FrequencyUnit.Hz) Implements ISignalGenerator.SetFreq
        ' The unit is sent as the enum member name. For example, 1000000 with the default
        ' FrequencyUnit.Hz gives ":FREQuency:CW 1000000 Hz".
        WriteOPC(":FREQuency:CW " & Convert.ToString(frequency, System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)
    End Sub

    ''' <summary>
    ''' RF Output State set Default
    ''' </summary>
    Public Overridable Sub SetRFStateAtReset(ByVal onOff As State) Implements ISignalGenerator.SetRFStateAtReset
        ' This throws on every call; a derived class must override it to offer the feature.
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Sets the output power
    ''' </summary>
    ''' <param name="powerInDBm">Power value to be set in DBM</param>
    Public Overridable Sub SetPower(ByVal powerInDBm As Double) Implements ISignalGenerator.SetPower
        ' Power is always sent in dBm. For example, -10 gives ":POWer:AMPLitude -10 DBM".
        WriteOPC(":POWer:AMPLitude " & Convert.ToString(powerInDBm, System.Globalization.CultureInfo.InvariantCulture) & " DBM", 60)
    End Sub

    ''' <summary>
    ''' Sets the RF output on
    ''' </summary>
    Public Overridable Sub SetRFOutputOn() Implements ISignalGenerator.SetRFOutputOn
        ' There is no state check, so sending ON while already on just repeats the command.
        WriteOPC(":OUTPut:STATe ON", 60)
    End Sub

    ''' <summary>
    ''' Sets RF output off
    ''' </summary>
    Public Overridable Sub SetRFOutputOff() Implements ISignalGenerator.SetRFOutputOff
        WriteOPC(":OUTPut:STATe OFF", 60)
    End Sub

    ''' <summary>
    ''' Gets temperature of the signal generator module
    ''' </summary>
    ''' <returns>Temperature of the signal generator module</returns>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Function GetTemperature() As Double Implements ISignalGenerator.GetTemperature
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Function

    ''' <summary>
    ''' Verifies and selects the application mode; no action for this generator
    ''' </summary>
    ''' <param name="appNumber">Application number value to be set</param>
    Public Overridable Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60) Implements ISignalGenerator.VerifyAndSelectMode
    End Sub

    ''' <summary>
    ''' Checks if the RF output state is in unleveled condition
    ''' </summary>
    ''' <returns>
    ''' <para>False - when RF output is at fixed leveled condition.</para> 
    ''' <para>True - when RF output is in unleveled condition.</para>
    ''' </returns>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Function IsRFOutputUnleveled() As Boolean Implements ISignalGenerator.IsRFOutputUnleveled
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Function

    ''' <summary>
    ''' The maximum allowed frequency value
    ''' </summary>
    Public Overridable ReadOnly Property MaxFrequency As Decimal Implements ISignalGenerator.MaxFrequency
        Get
            ' The limit properties throw instead of returning a default, so callers cannot
            ' read frequency or power limits from this class.
            Throw New NotSupportedException("Unimplemented property MaxFrequency was queried.")
        End Get
    End Property

    ''' <summary>
    ''' The minimum allowed frequency value
    ''' </summary>
    Public Overridable ReadOnly Property MinFrequency As Decimal Implements ISignalGenerator.MinFrequency
        Get
            Throw New NotSupportedException("Unimplemented property MinFrequency was queried.")
        End Get
    End Property

    ''' <summary>
    ''' The maximum allowed power value
    ''' </summary>
    Public Overridable ReadOnly Property RatedOutputPower As Double Implements ISignalGenerator.RatedOutputPower
        Get
            Throw New NotSupportedException("Unimplemented property RatedOutputPower was queried.")
        End Get
    End Property

    ''' <summary>
    ''' Checks whether to explicitly check status byte after each command
    ''' </summary>
    Public Overridable Property CheckStatusByte As Boolean Implements ISignalGenerator.CheckStatusByte
        Get
            ' Both the getter and the setter throw, so even reading this flag fails unless it
            ' is overridden.
            Throw New NotSupportedException("Unimplemented property CheckStatusByte was queried.")
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException("Unimplemented property CheckStatusByte was set.")
        End Set
    End Property

    ''' <summary>
    ''' Shows if the application should ignore RF output unleveled condition
    ''' </summary>
    Public Overridable Property IgnoreRFUnleveled As Boolean Implements ISignalGenerator.IgnoreRFUnleveled
        Get
            Throw New NotSupportedException("Unimplemented property IgnoreRFUnleveled was queried.")
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException("Unimplemented property IgnoreRFUnleveled was set.")
        End Set
    End Property

    ''' <summary>
    ''' Gets whether the pulse modulation is on or off.
    ''' </summary>
    ''' <returns>
    ''' <para>Returns OFF when Pulse Modulation is turned off.</para> 
    ''' <para>Returns ON when Pulse Modulation is turned on.</para>
    ''' </returns>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Function GetPulseModulationState() As State Implements ISignalGenerator.GetPulseModulationState
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Function

    ''' <summary>
    ''' Sets Pulse modulation polarity
    ''' </summary>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Sub SetPulseModulationPolarity(ByVal polarity As PulseModulationPolarity) Implements ISignalGenerator.SetPulseModulationPolarity
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Sets Pulse modulation source
    ''' </summary>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Sub SetPulseModulationSource(ByVal pulseSource As PulseModulationSource) Implements ISignalGenerator.SetPulseModulationSource
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Sets pulse modulation state
    ''' </summary>
    ''' <param name="state">State to be set</param>
    Public Overridable Sub SetPulseModulationState(ByVal state As State) Implements ISignalGenerator.SetPulseModulationState
        ' Any state other than ON sends the OFF command.
        If state = InstrumentObject.State.ON Then
            WriteOPC("PULM:STAT ON", 60)
        Else
            WriteOPC("PULM:STAT OFF", 60)
        End If
    End Sub

    ''' <summary>
    ''' Sets step attenuator state
    ''' </summary>
    ''' <param name="attenState">State to be set</param>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Sub SetStepAttenuatorCouplingState(ByVal attenState As State) Implements ISignalGenerator.SetStepAttenuatorCouplingState
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Clears the status of the power protection.
    ''' </summary>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Sub ClearPowerProtectionTrippedStatus() Implements ISignalGenerator.ClearPowerProtectionTrippedStatus
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Set the state of the power protection.
    ''' </summary>
    ''' <param name="state">The state of the Power Protection to set.</param>
    ''' <remarks>Not supported.</remarks>
    Public Overridable Sub SetPowerProtectionState(ByVal state As State) Implements ISignalGenerator.SetPowerProtectionState
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub
End Class
