Imports Rendalor.Instrument

''' <summary>
''' Base class for Rendalor Vector Signal Generator
''' </summary>
<Serializable()> _
Public Class VectorSignalGenerator_Base
    Inherits InstrumentObject
    Implements IVectorSignalGenerator


#Region "Constants"
    ''' <summary>
    ''' Simulation model ID
    ''' </summary>
    Protected SIMULATION_MODEL_ID As String = "Rendalor,MG3700A,12345678,V0.00"
    ''' <summary>
    ''' Simulation power range in dBm, from -120 to 20. It is passed to
    ''' SetSimulationNumericRange lower bound first.
    ''' </summary>
    Protected SIMULATION_DEFAULT_POWER_UPPER_BOUND As Double = 20.0
    Protected SIMULATION_DEFAULT_POWER_LOWER_BOUND As Double = -120.0

#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' Constructs a VectorSignalGenerator object.
    ''' </summary>
    ''' <param name="interfaceType">Hardware interface type.</param>
    ''' <param name="address">Instrument address.</param>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        ' InitializeForSimulation is Overridable and runs from the constructor. A derived
        ' override therefore runs before the derived class's own field initializers.
        MyBase.New(interfaceType, address)
        Me.InitializeForSimulation()
    End Sub

    ''' <summary>
    ''' Constructs a VectorSignalGenerator object
    ''' </summary>
    ''' <param name="resourceName">Instrument resource name.</param>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        Me.InitializeForSimulation()
    End Sub

    ''' <summary>
    ''' Derived models override this to set their own simulation range. It must not rely on
    ''' fields that the derived class initializes.
    ''' </summary>
    Protected Overridable Sub InitializeForSimulation()
        SetSimulationNumericRange(SIMULATION_DEFAULT_POWER_LOWER_BOUND, SIMULATION_DEFAULT_POWER_UPPER_BOUND)
    End Sub


#End Region

#Region " Properties & Methods "
    ''' <summary>
    ''' Sets the signal generator frequency.
    ''' </summary>
    ''' <param name="frequency">frequency value to set</param>
    ''' <param name="unit">unit of the value</param>
    Public Overridable Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As FrequencyUnit = 0) Implements ISignalGenerator.SetFreq
        ' The unit's enum name is appended with no space. Convert.ToString uses the invariant
        ' culture, so the decimal separator is always a period.
        Me.WriteOPC("FREQ " & Convert.ToString(frequency, System.Globalization.CultureInfo.InvariantCulture) & unit.ToString, 60)
    End Sub

    ''' <summary>
    ''' Sets the signal generator RF output power
    ''' </summary>
    ''' <param name="powerInDBm">power in dBm to set</param>
    Public Overridable Sub SetPower(ByVal powerInDBm As Double) Implements ISignalGenerator.SetPower
        ' For example, -10.5 is sent as "OLVL -10.5DBM" under a culture that uses a period as
        ' the decimal separator.
        Me.WriteOPC("OLVL " & Convert.ToString(powerInDBm, System.Globalization.CultureInfo.InvariantCulture) & "DBM", 60)
    End Sub

    ''' <summary>
    ''' Sets the power on and off state after reset
    ''' </summary>
    ''' <param name="onOff">On/Off state to set</param>
    Public Overridable Sub SetRFStateAtReset(ByVal onOff As State) Implements ISignalGenerator.SetRFStateAtReset
        Throw New NotSupportedException("Unsupported method in HP8648x Signal Generator.")
    End Sub

    ''' <summary>
    ''' Turns the RF output on.
    ''' </summary>
    Public Overridable Sub SetRFOutputOn() Implements ISignalGenerator.SetRFOutputOn
        Me.WriteOPC("LVL ON", 60)
    End Sub

    ''' <summary>
    ''' Turns RF output off.
    ''' </summary>
    Public Overridable Sub SetRFOutputOff() Implements ISignalGenerator.SetRFOutputOff
        Me.WriteOPC("LVL OFF", 60)
    End Sub

    ''' <summary>
    ''' Both arguments are ignored and nothing is sent to the instrument.
    ''' </summary>
    Public Overridable Sub VerifyAndSelectMode(ByVal appNumber As SignalGenerator_Base.ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60) Implements ISignalGenerator.VerifyAndSelectMode
        ' Do Nothing
    End Sub


    ''' <summary>
    ''' Sets Modulation (IQ Modulation)On or Off.
    ''' </summary>
    ''' <param name="state">The state (On or Off).</param>
    Public Overridable Sub SetDigitalModState(ByVal state As InstrumentObject.State) Implements IVectorSignalGenerator.SetDigitalModState
        ' The first character of the State member name is dropped before sending. Renaming the
        ' State members changes the command text.
        WriteOPC("DMOD " & state.ToString.Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Sets the signal generator to the selected screen
    ''' </summary>
    ''' <param name="screenMode">screen to select</param>
    Private Sub SetScreen(ByVal screenMode As ScreenMode)
        ' The ScreenMode member name is sent verbatim, so each name must match the
        ' instrument's screen token.
        Me.WriteOPC("SCREEN " & screenMode.ToString, 60)
        ' Every call pays this 500 ms pause, including both screen changes in
        ' SetModulationPattern.
        System.Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' Switches to the load-pattern screen and asks about the pattern. The reply then decides
    ''' what happens. EXIST selects the pattern. ENABLE loads it, waits up to the session timeout
    ''' for EXIST (else throws InstrumentTimeoutException) and then selects it.
    ''' DELETE_PATTERN clears all patterns and asks again. Any other reply throws. The screen
    ''' goes back to BB_TOP only when no exception is thrown.
    ''' </summary>
    Public Overridable Sub SetModulationPattern(ByVal param As VectorSignalGenerator_Base.PatternParameter) Implements IVectorSignalGenerator.SetModulationPattern
        SetScreen(ScreenMode.BB_LOADPT)
        Dim strResponse As String = ""

        ' Package and pattern names are placed inside single quotes, so they must not contain
        ' one. Replies are compared trimmed and upper-cased.
        Me.QueryOPC("LDPAT? " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", strResponse, 20)

        If (strResponse.ToUpper.Trim = "DELETE_PATTERN") Then
            ' This removes every pattern in every memory, not just the requested one. The
            ' second reply then goes through the same checks below.
            DeleteAllModulationPatterns()
            Me.QueryOPC("LDPAT? " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", strResponse, 20)
        End If


        If strResponse.ToUpper.Trim = "EXIST" Then
            Me.WriteOPC("PAT " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", 60)
        ElseIf (strResponse.ToUpper.Trim = "ENABLE") Then
            Me.WriteOPC("LDPAT " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", 20)
            ' Polls every 2 s until the reply is EXIST, for at most the session timeout.
            Dim timer As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            Do
                System.Threading.Thread.Sleep(2000)
                strResponse = ""
                Me.QueryOPC("LDPAT? " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", strResponse, 20)
            Loop Until strResponse.ToUpper.Trim = "EXIST" Or timer.ElapsedMilliseconds > Me.Timeout
            If strResponse.ToUpper.Trim <> "EXIST" Then
                Throw New InstrumentTimeoutException(param.PatternName & " pattern load timed out." & vbCrLf & "Response = " & strResponse, "LDPAT?")
            End If
            Me.WriteOPC("PAT " & param.MemorySource & ",'" & param.PackageName & "','" & param.PatternName & "'", 60)
        ElseIf strResponse.ToUpper.Trim = "NO_PATTERN_HDD" Then
            ' The raw reply is included in the exception message. The command name is passed
            ' as the second argument.
            Throw New InstrumentException(param.PatternName & " pattern doesn't exist in device hard drive!" & vbCrLf & "Response = " & strResponse, "LDPAT?")
        Else
            Throw New InstrumentException(strResponse, "LDPAT?")
        End If

        SetScreen(ScreenMode.BB_TOP)
    End Sub

    Public Overridable Sub DeleteModulationPattern(ByVal patternParam As VectorSignalGenerator_Base.PatternParameter) Implements IVectorSignalGenerator.DeleteModulationPattern
        ' MemorySource is a string in PatternParameter and is inserted without checking.
        Me.WriteOPC("DELPATWM " & patternParam.MemorySource & ",'" & patternParam.PackageName & "','" & patternParam.PatternName & "'", 60)
    End Sub

    Public Overridable Sub DeleteAllModulationPatterns() Implements IVectorSignalGenerator.DeleteAllModulationPatterns
        Me.WriteOPC("DELPATWM ALL, 'ALL','ALL'", 60)
        ' Waits 2 s after the delete before returning. SetModulationPattern queries again
        ' right after this call.
        System.Threading.Thread.Sleep(2000)
    End Sub

    Public Overridable Sub SetFreqOffset(ByVal memorySource As MemorySource, ByVal frequencyOffset As Decimal, Optional ByVal unit As FrequencyUnit = 0)
        ' The memory name is joined into the command word. For example, WMA with offset 1.5
        ' sends "PATWMAFOF 1.5" followed by the unit's enum name.
        Me.WriteOPC("PAT" & memorySource.ToString & "FOF " & frequencyOffset.ToString & unit.ToString, 60)
    End Sub

    ''' <summary>
    ''' Specifies the number of patterns which will be registered to the modulation pattern list.
    ''' </summary>
    ''' <param name="patternQuantity">Pattern Quantity  </param>
    Public Overridable Sub SetPatternQuantity(ByVal patternQuantity As PatternQuantity)
        ' Only the two defined members send a command. Any other integer cast to
        ' PatternQuantity sends nothing.
        Select Case patternQuantity
            Case VectorSignalGenerator_Base.PatternQuantity.Pattern_ADD
                Me.WriteOPC("PATADD ADD", 60)
            Case VectorSignalGenerator_Base.PatternQuantity.Pattern_SINGLE
                Me.WriteOPC("PATADD SINGLE", 60)
        End Select
    End Sub

    Public Overridable Sub SetStartOffset(ByVal startOffset As Integer)
        Me.WriteOPC("PatSof " & startOffset, 60)
    End Sub

    Public Overridable Sub SetPowerRatio(ByVal powerRatio As Double)
        Me.WriteOPC("PatWmPowRatio " & powerRatio, 60)
    End Sub

    Public Overridable Sub SetWaveformOutput(ByVal waveformOutput As WaveformOutput)
        ' Each member sends its own token. Values outside the enum send nothing and do not
        ' throw.
        Select Case waveformOutput
            Case VectorSignalGenerator_Base.WaveformOutput.WMA
                Me.WriteOPC("PatWMOut WMA", 60)
            Case VectorSignalGenerator_Base.WaveformOutput.WMB
                Me.WriteOPC("PatWMOut WMB", 60)
            Case VectorSignalGenerator_Base.WaveformOutput.WMAB
                Me.WriteOPC("PatWMOut WMAB", 60)
        End Select
    End Sub

    ''' <summary>
    ''' This and the members below throw NotSupportedException on every call. Generic
    ''' ISignalGenerator callers must expect that exception.
    ''' </summary>
    Public Overridable Function GetTemperature() As Double Implements ISignalGenerator.GetTemperature
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Function


    Public Overridable Function IsRFOutputUnleveled() As Boolean Implements ISignalGenerator.IsRFOutputUnleveled
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Function


    Public Overridable ReadOnly Property MaxFrequency() As Decimal Implements ISignalGenerator.MaxFrequency
        Get
            Throw New NotSupportedException("Unimplemented property MaxFrequency in MG3700A Signal Generator.")
        End Get
    End Property


    Public Overridable ReadOnly Property MinFrequency() As Decimal Implements ISignalGenerator.MinFrequency
        Get
            Throw New NotSupportedException("Unimplemented property MinFrequency in MG3700A Signal Generator.")
        End Get
    End Property

    ''' <summary>
    ''' Unlike the members above, this and the following members are not Overridable, so derived
    ''' models cannot override them.
    ''' </summary>
    Public ReadOnly Property RatedOutputPower() As Double Implements ISignalGenerator.RatedOutputPower
        Get
            Throw New NotSupportedException("Unsupported Property RatedOutputPower in MG3700A Signal Generator.")
        End Get
    End Property

    Public Function GetPulseModulationState() As InstrumentObject.State Implements ISignalGenerator.GetPulseModulationState
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Function


    Public Sub SetPulseModulationPolarity(ByVal polarity As SignalGenerator_Base.PulseModulationPolarity) Implements ISignalGenerator.SetPulseModulationPolarity
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub


    Public Sub SetPulseModulationSource(ByVal pulseSource As SignalGenerator_Base.PulseModulationSource) Implements ISignalGenerator.SetPulseModulationSource
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub


    Public Sub SetPulseModulationState(ByVal state As InstrumentObject.State) Implements ISignalGenerator.SetPulseModulationState
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub

    Public Property IgnoreRFUnleveled() As Boolean Implements ISignalGenerator.IgnoreRFUnleveled
        Get
            Throw New NotSupportedException("Unsupported Property IgnoreRFUnleveled in MG3700A Signal Generator.")
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException("Unsupported Property IgnoreRFUnleveled in MG3700A Signal Generator.")
        End Set
    End Property

    Public Property CheckStatusByte() As Boolean Implements ISignalGenerator.CheckStatusByte
        Get
            Throw New NotSupportedException("Unsupported Property CheckStatusByte in MG3700A Signal Generator.")
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException("Unsupported Property CheckStatusByte in MG3700A Signal Generator.")
        End Set
    End Property

    Public Sub SetStepAttenuatorCouplingState(ByVal attenState As InstrumentObject.State) Implements ISignalGenerator.SetStepAttenuatorCouplingState
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub


    Public Sub ClearPowerProtectionTrippedStatus() Implements ISignalGenerator.ClearPowerProtectionTrippedStatus
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub


    Public Sub SetPowerProtectionState(ByVal state As InstrumentObject.State) Implements ISignalGenerator.SetPowerProtectionState
        Throw New NotSupportedException("Unsupported method in MG3700A Signal Generator.")
    End Sub

    ''' <summary>
    ''' Sets the memory source where the modulation pattern file exists
    ''' </summary>
    ''' <remarks>
    ''' User extension if needed for newer products;
    ''' </remarks>
    Public Enum MemorySource
        ''' <summary>
        ''' These names are used by SetFreqOffset to build the command word.
        ''' </summary>
        WMA
        WMB
    End Enum

    ''' <summary>
    ''' Structure defines modulation pattern parameters
    ''' </summary>
    ''' <remarks>
    ''' User extension if needed for newer products;
    ''' </remarks>
    Public Structure PatternParameter
        ''' <summary>
        ''' These fields are copied verbatim into the LDPAT, PAT and DELPATWM commands.
        ''' </summary>
        Dim MemorySource As String
        Dim PackageName As String
        Dim PatternName As String
    End Structure


    ''' <summary>
    ''' Specifies the number of patterns which will be registered to the modulation pattern list.
    ''' </summary>
    ''' <remarks>
    ''' User extension if needed for newer products;
    ''' </remarks>
    Public Enum PatternQuantity
        Pattern_ADD
        Pattern_SINGLE
    End Enum

    ''' <summary>
    '''  Specifies the one of signal generator screen where instruction is going to send
    ''' </summary>
    ''' <remarks>
    ''' User extension if needed for newer products;
    ''' </remarks>
    Public Enum ScreenMode
        ''' <summary>
        ''' Member names are sent as-is by SetScreen, so renaming one changes the command.
        ''' </summary>
        FREQ_TOP
        CHAN_TOP
        CHAN_EDIT
        LVL_TOP
        BB_TOP
        BB_ADVANCE
        BB_LOADPT
        BB_IOSETUP
        BB_IQTUNING
        UTIL_TOP
        UTIL_PARAMSR
        UTIL_ALARMMON
        UTIL_IFSET
        UTIL_NETSET
        UTIL_COMSET
        UTIL_MNTCHK
        UTIL_HDCHK
        UTIL_PRDINF
        UTIL_INSTTOP
        UTIL_INSTFRM
        UTIL_INSTWV
        UTIL_BERT
    End Enum

    ''' <summary>
    ''' Specifies waveform pattern which will be used to compose the modulation waveform
    ''' </summary>
    ''' <remarks>
    ''' User extension if needed for newer products;
    ''' </remarks>
    Public Enum WaveformOutput
        ''' <summary>
        ''' The member names match the tokens sent by SetWaveformOutput.
        ''' </summary>
        WMA
        WMB
        WMAB
    End Enum
#End Region

End Class
