' Controls a signal generator through the inherited session and command helpers, adding
' model-specific limits, pulse modulation, power sweep and diagnostic register access. OpenSession
' must run first. After the base session opens, it reads the option list, model, frequency and
' power limits and YIG type, caches them in private fields, and sets instrumentPropertiesAreKnown.
' Every capability getter except HighPowerOption checks that flag before returning. Setters build
' command strings and send them with WriteOPC or Write, some followed by an EMPIRICAL_DELAY sleep
' or a read-back check. The YIG shift register methods read a 16-bit hex value, change one bit and
' write it back, while the DPOT readers send a selection command and then fetch one hex byte from
' a module register.
Imports System.Threading
Imports Rendalor.Instrument


<Serializable()>
Partial Public Class Rendalor_MG36200x
   Inherits Rendalor.Instrument.SignalGenerator.SignalGenerator_Base
   Implements IRendalorSignalGenerator


   ''' <summary>
   ''' Returned verbatim by IdentityQuery whenever SimulationMode is on, so no identity query
   ''' reaches an instrument in that case.
   ''' </summary>
   Private SIMULATION_DEFAULT_IDN_RESPONSE As String = "Rendalor,MG36221A,12345678,V1.00"


   ''' <summary>
   ''' Both constructors only forward to the base; the cached instrument properties stay unknown
   ''' until OpenSession succeeds.
   ''' </summary>
   Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
      MyBase.New(interfaceType, address)
   End Sub

   Public Sub New(ByVal resourceName As String)
      MyBase.New(resourceName)
   End Sub

   Public Overrides Sub IdentityQuery(ByRef response As String)
      ' In simulation mode the base identity query is bypassed entirely; otherwise the base class
      ' fills response.
      If Me.SimulationMode Then response = Me.SIMULATION_DEFAULT_IDN_RESPONSE Else MyBase.IdentityQuery(response)
   End Sub

   ''' <summary>
   ''' Gate for the capability getters below. It turns True only when OpenSession finishes all its
   ''' queries without an exception. It is set False on the "UNKNOWN" model path and on any failure,
   ''' so getters throw instead of returning the -1 sentinels or initial zeros.
   ''' </summary>
   Private instrumentPropertiesAreKnown As Boolean = False
   ''' <summary>
   ''' Rated output in dBm, picked from the model and option table in OpenSession; it stays -1.0
   ''' when the model string matches none of the listed cases.
   ''' </summary>
   Private ratedPower As Double = 0.0
   ''' <summary>
   ''' Frequency limits in Hz, held as Decimal so values such as 70000000000 stay exact; both end up
   ''' filled from instrument queries in OpenSession.
   ''' </summary>
   Private maxFreq As Decimal = 0
   Private minFreq As Decimal = 0
   ''' <summary>
   ''' Power limits in dBm, queried from the instrument during OpenSession.
   ''' </summary>
   Private minPwr As Double = 0.0
   Private maxPwr As Double = 0.0
   ''' <summary>
   ''' Backing value for IgnoreRFUnleveled; holds whatever the caller last set, False by default.
   ''' </summary>
   Private ignoreUnleveledException As Boolean = False
   Private hasHETDC As Boolean = False
   Private hasDigitalDC As Boolean = False
   Private hasDDS As Boolean = False
   ''' <summary>
   ''' Set from option token "0015" in OpenSession; together with hasStepAtten it selects the rated
   ''' power.
   ''' </summary>
   Private highPowerOpt As Boolean = False
   ''' <summary>
   ''' Set from option token "0002" in OpenSession.
   ''' </summary>
   Private hasStepAtten As Boolean = False

   ''' <summary>
   ''' YTO band edge frequencies in MHz, chosen from the detected YIG type; each is -1.0 after
   ''' OpenSession if the type matches no listed case.
   ''' </summary>
   Private ytoLowBandLowCalFrequency As Double = 0.0
   Private ytoLowBandHighCalFrequency As Double = 0.0
   Private ytoHighBandLowCalFrequency As Double = 0.0
   Private ytoHighBandHighCalFrequency As Double = 0.0

   ''' <summary>
   ''' True if the signal generator has the High Power option installed
   ''' </summary>
   Public ReadOnly Property HighPowerOption() As Boolean
      Get
         ' No session check here, so before OpenSession this returns the initial False rather than
         ' throwing.
         Return highPowerOpt
      End Get
   End Property

   ''' <summary>
   ''' Throws InstrumentException until OpenSession has completed successfully, like the other
   ''' guarded getters.
   ''' </summary>
   Public ReadOnly Property HasHETDownConverter() As Boolean
      Get
         If (instrumentPropertiesAreKnown) Then
            Return hasHETDC
         Else
            Throw New InstrumentException("HET Down Converter property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property HasDigitalDownConverter() As Boolean
      Get
         If (instrumentPropertiesAreKnown) Then
            Return hasDigitalDC
         Else
            Throw New InstrumentException("Digital Down Converter property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property HasDirectDigitalSynthesis() As Boolean
      Get
         If (instrumentPropertiesAreKnown) Then
            Return hasDDS
         Else
            Throw New InstrumentException("Direct Digital Synthesis property queried before a session was opened.")
         End If
      End Get
   End Property

   ''' <summary>
   ''' Returns True if the signal generator has a Step Attenuator
   ''' Else the property returns False
   ''' </summary>
   Public ReadOnly Property HasStepAttenuator() As Boolean
      Get
         ' Reflects whether option token "0002" was found during OpenSession.
         If (instrumentPropertiesAreKnown) Then
            Return hasStepAtten
         Else
            Throw New InstrumentException("Direct Digital Synthesis property queried before a session was opened.")
         End If
      End Get
   End Property

   ''' <summary>
   ''' Maximum frequency of the signal generator in Hertz
   ''' </summary>
   Public Overrides ReadOnly Property MaxFrequency() As Decimal
      Get
         ' Filled by GetMinMaxFrequency with MAX_ during OpenSession, in Hz.
         If (instrumentPropertiesAreKnown) Then
            Return maxFreq
         Else
            Throw New InstrumentException("Max frequency property queried before a session was opened.")
         End If
      End Get
   End Property

   ''' <summary>
   ''' Minimum frequency of the signal generator in Hertz
   ''' </summary>
   Public Overrides ReadOnly Property MinFrequency() As Decimal
      Get
         If (instrumentPropertiesAreKnown) Then
            Return minFreq
         Else
            Throw New InstrumentException("Min frequency property queried before a session was opened.")
         End If
      End Get
   End Property

   ''' <summary>
   ''' Comes from the model and option table in OpenSession rather than from an instrument query.
   ''' </summary>
   Public Overrides ReadOnly Property RatedOutputPower() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return ratedPower
         Else
            Throw New InstrumentException("Rated power property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property MinPower() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return minPwr
         Else
            Throw New InstrumentException("Min power property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property MaxPower() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return maxPwr
         Else
            Throw New InstrumentException("Max power property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property MaxPower(ByVal freqInHz As Decimal) As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return maxPwr
         Else
            Throw New InstrumentException("Max power property queried before a session was opened.")
         End If
      End Get
   End Property

   ''' <summary>
   ''' In MHz; each YIG type listed in OpenSession sets this to 2000.
   ''' </summary>
   Public ReadOnly Property YtoLowBandLowCalibrationFrequencyMHz() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return ytoLowBandLowCalFrequency
         Else
            Throw New InstrumentException("YTO low-band low frequency calibration value property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property YtoLowBandHighCalibrationFrequencyMHz() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return ytoLowBandHighCalFrequency
         Else
            Throw New InstrumentException("YTO low-band high frequency calibration value property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property YtoHighBandLowCalibrationFrequencyMHz() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return ytoHighBandLowCalFrequency
         Else
            Throw New InstrumentException("YTO high-band low frequency calibration value property queried before a session was opened.")
         End If
      End Get
   End Property

   Public ReadOnly Property YtoHighBandHighCalibrationFrequencyMHz() As Double
      Get
         If (instrumentPropertiesAreKnown) Then
            Return ytoHighBandHighCalFrequency
         Else
            Throw New InstrumentException("YTO high-band high frequency calibration value property queried before a session was opened.")
         End If
      End Get
   End Property

   Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
      ' The base opens the connection first; everything below queries that live or simulated
      ' session, so this call must stay ahead of them.
      MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)

      ' The outer Finally clears status registers and the error queue on every exit path,
      ' including the early Exit Sub and a caught failure, so errors raised by these queries are
      ' not left pending for the next caller.
      Try
         Dim mfgModel As String
         Dim options As String

         Try
            options = GetOptions()

            'Check whether the SG has Step Attenuator
            hasStepAtten = options.Split(",").Contains("0002")

            highPowerOpt = options.Split(",").Contains("0015")

            ratedPower = 0.0
            mfgModel = ModelNumber

            ' default values
            ratedPower = -1.0
            ' Sentinels: -1 marks any limit that the steps below do not overwrite.
            maxFreq = -1
            minFreq = -1
            minPwr = -1.0
            maxPwr = -1.0
            ytoLowBandLowCalFrequency = -1.0
            ytoLowBandHighCalFrequency = -1.0
            ytoHighBandLowCalFrequency = -1.0
            ytoHighBandHighCalFrequency = -1.0

            ' observed only from a simulated instrument opening
            If (mfgModel.ToUpper.Contains("UNKNOWN")) Then
               instrumentPropertiesAreKnown = False
               ClearAllRegistersAndErrorQueue()
               Exit Sub
            End If

            ' set the rated power and max frequency values
            Select Case mfgModel
               Case "MG36221A"
                  maxFreq = 20000000000.0

                  ' For MG36221A only the step attenuator changes the result: 19.0 dBm with it and
                  ' 20.0 dBm without it, whatever highPowerOpt holds.
                  If hasStepAtten And highPowerOpt Then
                     ratedPower = 19.0

                  ElseIf hasStepAtten And Not highPowerOpt Then
                     ratedPower = 19.0

                  ElseIf Not hasStepAtten And highPowerOpt Then
                     ratedPower = 20.0

                  Else
                     ratedPower = 20.0

                  End If

               Case "MG36241A"
                  maxFreq = 43500000000.0

                  If hasStepAtten And highPowerOpt Then
                     ratedPower = 15.0

                  ElseIf hasStepAtten And Not highPowerOpt Then
                     ratedPower = 15.0

                  ElseIf Not hasStepAtten And highPowerOpt Then
                     ratedPower = 20.0

                  Else
                     ratedPower = 16.0

                  End If

               Case "MG36271A"
                  ' MG36271A takes 10 dBm regardless of either option.
                  ratedPower = 10
                  maxFreq = 70000000000.0

            End Select

            'Set the minimum frequency of the instrument
            minFreq = GetMinMaxFrequency(Rendalor_MG36200x.MinMax.MIN_)
            maxFreq = GetMinMaxFrequency(Rendalor_MG36200x.MinMax.MAX_)

            'Set the Min/Max power levels of the instrument
            minPwr = GetMinMaxPower(Rendalor_MG36200x.MinMax.MIN_)
            maxPwr = GetMinMaxPower(Rendalor_MG36200x.MinMax.MAX_)

            'Set the YTO values
            Dim ytoType As Rendalor_MG36200x.YigType

            ' The YIG type selects the four band edges; a type outside the three cases leaves them
            ' at -1.0 while the flag still becomes True.
            ytoType = GetYigType()
            Select Case ytoType
               Case Rendalor_MG36200x.YigType.RENDALOR

                  ' The bands split at 10000 MHz. The high band starts 0.000001 MHz above that, so
                  ' the boundary frequency belongs only to the low band.
                  ytoLowBandLowCalFrequency = 2000
                  ytoLowBandHighCalFrequency = 10000
                  ytoHighBandLowCalFrequency = 10000.000001
                  ytoHighBandHighCalFrequency = 20000

               Case Rendalor_MG36200x.YigType.ESFERA
                  ' Same layout as above with the split at 8000 MHz; the last two YIG types use
                  ' identical edges.
                  ytoLowBandLowCalFrequency = 2000
                  ytoLowBandHighCalFrequency = 8000
                  ytoHighBandLowCalFrequency = 8000.000001
                  ytoHighBandHighCalFrequency = 20000

               Case Rendalor_MG36200x.YigType.ULAMBDA
                  ytoLowBandLowCalFrequency = 2000
                  ytoLowBandHighCalFrequency = 8000
                  ytoHighBandLowCalFrequency = 8000.000001
                  ytoHighBandHighCalFrequency = 20000

            End Select

            ' Reached only if every query above returned without an exception.
            instrumentPropertiesAreKnown = True
         Catch ex As Exception
            ' Any exception from the queries is swallowed here. The session stays open, but
            ' guarded getters throw until a later OpenSession succeeds.
            instrumentPropertiesAreKnown = False
         End Try
      Finally
         ClearAllRegistersAndErrorQueue()
      End Try
   End Sub

   ''' <summary>
   ''' Ignore or allow leveled exception
   ''' </summary>
   Public Overrides Property IgnoreRFUnleveled() As Boolean
      Get
         Return ignoreUnleveledException
      End Get

      Set(ByVal value As Boolean)
         ignoreUnleveledException = value
      End Set
   End Property

   ''' <summary>
   ''' Set the Frequency (Hz) of the signal generator
   ''' </summary>
   Public Overrides Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
      ' The number is read in the given unit, and the default unit is Hz, as in the base. For example,
      ' SetFreq(2.5, GHz) sends ":SOURce:FREQuency:CW 2.5 GHz".
      WriteOPC(":SOURce:FREQuency:CW " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString, 60)
   End Sub

   ''' <summary>
   '''   The method is used to set the power level in dBm
   ''' </summary>
   Public Overrides Sub SetPower(ByVal powerInDBm As Double)
      ' InvariantCulture keeps '.' as the decimal separator whatever the machine locale; for
      ' example, -10.5 is sent as "-10.5". The 60 is passed to WriteOPC together with the command.
      WriteOPC(":SOURce:POWer:LEVel:IMMediate:AMPLitude " & powerInDBm.ToString(System.Globalization.CultureInfo.InvariantCulture), 60)

      ' Reads the same setting back and hands it, together with the requested level and the tag
      ' "SetPower", to ValidateQueryResponse, so any mismatch handling happens there.
      ValidateQueryResponse(":SOURce:POWer:LEVel:IMMediate:AMPLitude", powerInDBm, "SetPower")
   End Sub

   ''' <summary>
   '''   The method is used to set the RF ouput state when reset.
   ''' </summary>
   Public Overrides Sub SetRFStateAtReset(ByVal onOff As InstrumentObject.State)
      ' Always throws for this model; callers cannot fall back to the base behaviour through this
      ' class.
      Throw New NotSupportedException("Unsupported method in MG3200x Signal Generator.")
   End Sub

   ''' <summary>
   ''' The Method gets the temperature of the Signal Generator
   ''' </summary>
   ''' <returns>Returns the Temperature, in Degree Celsius</returns>
   Public Overrides Function GetTemperature() As Double
      Dim temp As Double = 0.0

      Try
         ' QueryDouble fills temp through its ByRef argument.
         QueryDouble(":SYSTem:TEMPerature?", temp)
      Catch ex As Exception
         ' Any query failure becomes an InstrumentException carrying the command; the original
         ' exception is not attached, and the message shows whatever value temp held at that
         ' point.
         Throw New InstrumentException("Invalid response received from 'GetTemperature' method (Response = " & temp.ToString & ")", ":SYSTem:TEMPerature?")
      End Try

      Return temp
   End Function

   ''' <summary>
   ''' Returns whether an unleveled error is flagged.
   ''' </summary>
   ''' <returns>True if RF output problem is flagged</returns>
   Public Overrides Function IsRFOutputUnleveled() As Boolean
      Dim errInfo As String = String.Empty

      ' The helper reports on the ALCLeveled bit, and negating its result gives True when the
      ' output is not leveled. errInfo is handed to the helper but not returned to the caller.
      Return Not GetCPUStatusBitsUsingModuleRegisters(errInfo, Rendalor_MG36200x.CPUStatusBits.ALCLeveled)
   End Function

   ''' <summary>
   ''' Sets Pulse Modulation Source
   ''' </summary>
   Public Overrides Sub SetPulseModulationSource(ByVal pulseSource As PulseModulationSource)
      ' The enum member name is sent unchanged, so the member names must be tokens the instrument
      ' accepts.
      WriteOPC(":PULM:SOURCE " & pulseSource.ToString, 60)
   End Sub

   ''' <summary>
   ''' Sets Pulse Modulation External Signal Polarity
   ''' </summary>
   Public Overrides Sub SetPulseModulationPolarity(ByVal polarity As PulseModulationPolarity)
      ' As with the pulse source, the polarity enum name is sent unchanged.
      WriteOPC(":PULM:POLarity " & polarity.ToString, 60)
   End Sub

   ''' <summary>
   ''' Turns on/off Pulse Modulation
   ''' </summary>
   Public Overrides Sub SetPulseModulationState(ByVal state As InstrumentObject.State)
      ' Remove(0, 1) drops the first character of the enum member name before it is sent.
      WriteOPC(":PULM:STATe " & state.ToString.Remove(0, 1), 60)
   End Sub

   ''' <summary>
   ''' Queries Pulse Modulation status
   ''' </summary>
   ''' <returns>ON if pulse modulation is on, OFF if off</returns>
   Public Overrides Function GetPulseModulationState() As InstrumentObject.State
      Dim response As String = String.Empty

      Query(":PULM:STATe?", response)
      ' Trimming and an upper-case compare accept both text and numeric replies; for example, "
      ' on" maps to ON and "0" maps to OFF. Anything else throws with the trimmed reply.
      response = response.Trim()

      Select Case response.ToUpper
         Case "ON", "1"
            Return InstrumentObject.State.ON
         Case "OFF", "0"
            Return InstrumentObject.State.OFF
         Case Else
            Throw New InstrumentException("Invalid response received from 'GetPulseModulationState' method (Response = " & response & ")", ":PULM:STATe?")
      End Select
   End Function

   ''' <summary>
   ''' If power protection has occurred, calling this method will clear the error.
   ''' </summary>
   Public Overrides Sub ClearPowerProtectionTrippedStatus()
      ' Plain Write does not wait for operation complete, so the fixed EMPIRICAL_DELAY sleep gives
      ' the instrument time to act before the caller continues.
      Write(":SOURce:POWer:PROTection:CLEar")
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' Reads a 16-bit register as hex text. The first two characters of the reply are dropped before
   ''' parsing; for example, "#H0028" becomes "0028", which parses to 40. A reply shorter than two
   ''' characters makes Substring throw, and values from 8000 to FFFF parse as negative Short
   ''' values.
   ''' </summary>
   Protected Function ReadYIGShiftRegister() As Short
      Dim cmdStr As String = ":DIAG:DEB:REG? MISC,#H188"
      Dim response As String = ""
      SendQueryCommand(cmdStr, response)
      Dim subStr As String = response.Substring(2, response.Length - 2)

      Return Int16.Parse(subStr, Globalization.NumberStyles.HexNumber)
   End Function
   ''' <summary>
   ''' Sends the value as exactly four upper-case hex digits; for example, 40 becomes "0028" and -1
   ''' becomes "FFFF", matching the 16-bit width of the read side.
   ''' </summary>
   Protected Sub WriteYIGShiftRegister(ByVal regValue As Short)
      Dim cmdStr As String = ":DIAG:DEB:REG YIG,#H0,#H"
      SendWriteCommand(cmdStr & regValue.ToString("X4"))
   End Sub

   ''' <summary>
   ''' Sets FM Enable Line State
   ''' </summary>
   ''' <remarks>This will access the shift register for YIG</remarks>
   Public Overridable Sub SetFMEnableLineState(ByVal state As InstrumentObject.State) Implements IRendalorSignalGenerator.SetFMEnableLineState
      ' Read-modify-write: every bit except the one changed below is written back as it was read.
      Dim regValue As Int16 = ReadYIGShiftRegister()

      Select Case state
         Case InstrumentObject.State.ON
            ' Bit 5 (value 32) is cleared for ON and set for OFF. For example, 0x0028 becomes
            ' 0x0008 for ON and stays 0x0028 for OFF. Any other state leaves the value unchanged,
            ' but it is still written back.
            regValue = (regValue And (Not 32S))
         Case InstrumentObject.State.OFF
            regValue = (regValue Or 32S)
      End Select

      WriteYIGShiftRegister(regValue)
   End Sub

   ''' <summary>
   ''' Sets CW Filter Mode 
   ''' </summary>
   ''' <remarks>This will access the shift register for YIG</remarks>
   Public Overridable Sub SetCWFilterModeState(ByVal state As InstrumentObject.State) Implements IRendalorSignalGenerator.SetCWFilterModeState
      Dim regValue As Int16 = ReadYIGShiftRegister()
      ' Bit 3 (value 8) holds the CW filter state. The register is written only when the requested
      ' state differs, so a repeated call with the same state performs only the read.
      Dim isCWFilterOn As Boolean = (regValue And 8S) <> 0

      Select Case state
         Case InstrumentObject.State.ON
            If Not isCWFilterOn Then
               regValue = (regValue Or 8S)
               WriteYIGShiftRegister(regValue)
            End If
         Case InstrumentObject.State.OFF
            If isCWFilterOn Then
               regValue = (regValue And (Not 8S))
               WriteYIGShiftRegister(regValue)
            End If
      End Select
   End Sub

   ''' <summary>
   ''' Sets EXT FM mode State
   ''' </summary>
   Public Overridable Sub SetEXTFMModeState(ByVal state As InstrumentObject.State) Implements IRendalorSignalGenerator.SetEXTFMModeState

   End Sub

   ''' <summary>
   ''' Set power protection on or off
   ''' </summary>
   Public Overrides Sub SetPowerProtectionState(ByVal state As InstrumentObject.State)
      ' The state name loses its first character, as in SetPulseModulationState, and a fixed
      ' EMPIRICAL_DELAY sleep follows the write.
      WriteOPC("OUTPut:PROTection " & state.ToString.Remove(0, 1), 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' Sets the Start Power in dBm for Power Sweep
   ''' </summary>
   Public Overridable Sub SetPowerSweepStart(ByVal powerdBm As Decimal)
      ' The sweep setters use Write, which does not wait for operation complete. The "0.00" format
      ' rounds to two decimals in the current culture; for example, -10.456 is sent as "-10.46".
      Write(":SOURce:POWer:STARt " & powerdBm.ToString("0.00"))
   End Sub

   ''' <summary>
   ''' Sets the Stop Power in dBm for Power Sweep
   ''' </summary>
   Public Overridable Sub SetPowerSweepStop(ByVal powerdBm As Decimal)
      Write(":SOURce:POWer:STOP " & powerdBm.ToString("0.00"))
   End Sub

   Public Overridable Sub SetPowerSweepStep(ByVal step_dB As Decimal)
      ' The step in dB goes to the SWEep2 subsystem, with the same two-decimal formatting and no
      ' completion wait.
      Write(":SOURce:SWEep2:STEP " & step_dB.ToString("0.00"))
   End Sub

   Public Overridable Sub SetPowerSweepPoints(ByVal points As Integer)
      ' The point count is sent as a plain integer with no completion wait.
      Write(":SOURce:SWEep2:POINTs " & points.ToString())
   End Sub

   ''' <summary>
   ''' The Method facilitates setting the value for Everest DSA
   ''' </summary>
   ''' <remarks>
   ''' Digital Step Attenuator is a 7-Bit SA used to adjust RF Signal Level seperately for SWF and FEM. 
   ''' The valid values are between 0 to 63.75 dB(step of 0.25 dB)
   ''' </remarks>
   Public Overridable Sub SetDSA(ByVal digSA As DSA_ModuleRegister, ByVal DSAValue As Double)
      ' Builds a command such as "DIAGnostic:DEbug:SWF:DSA 12.25". An enum value outside the two
      ' cases leaves only the prefix. DSAValue.ToString uses the current culture.
      Dim cmdStr As String = "DIAGnostic:DEbug:"
      Select Case digSA
         Case Rendalor_MG36200x.DSA_ModuleRegister.SWF_DSA
            cmdStr = cmdStr & "SWF:DSA"
         Case Rendalor_MG36200x.DSA_ModuleRegister.FEM_DSA
            cmdStr = cmdStr & "FEM:DSA"
      End Select

      WriteOPC(cmdStr & " " & DSAValue.ToString, 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' The Method facilitates getting the valued stored in the Everest DSA
   ''' </summary>
   ''' <returns>DSA value in double</returns>
   ''' <remarks>Reading bac DSA value is currently not implemented.SW doesn't support read back from DSA</remarks>
   Public Overridable Function GetDSA(ByVal digSA As DSA_ModuleRegister) As Double
      Throw New NotImplementedException("DSA Read back Not Implemented: Everest SW does not support read back from the DSA device")
   End Function


   ''' <summary>
   ''' This method is used to set the DPOT value
   ''' </summary>
   ''' <remarks>
   ''' Digital Potentiometer is Dual 8-bit DAC is used to control gain, 
   ''' bias and other parameters of several blocks with Everest
   ''' </remarks>
   Public Overridable Sub SetDPOT(ByVal dacPot As DPOT_ModuleRegister, ByVal RDACNum As DPOT_Channel, ByVal DPotValue As Integer)
      ' Builds the module token, the channel number and the value into one command, sends it with
      ' WriteOPC, then sleeps EMPIRICAL_DELAY.
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String

      moduleStr = String.Empty
      channelStr = String.Empty

      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPA
            moduleStr = "SWF:DP A"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPB
            moduleStr = "SWF:DP B"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPC
            moduleStr = "SWF:DP C"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPD
            moduleStr = "SWF:DP D"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPE
            moduleStr = "SWF:DP E"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPF
            moduleStr = "SWF:DP F"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPA
            moduleStr = "FEM:DP A"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPB
            moduleStr = "FEM:DP B"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPC
            moduleStr = "FEM:DP C"
      End Select

      Dim channelNum As Integer
      ' CStr of an enum yields its numeric value, so the channel suffix is that number; if parsing
      ' fails, TryParse leaves channelNum at 0.
      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString

      ' For example, FEM_DPB with a channel of value 1 and DPotValue 200 sends
      ' "DIAGnostic:DEbug:FEM:DP B1, 200".
      WriteOPC(writeCmd & moduleStr & channelStr & ", " & DPotValue.ToString, 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' This method provides value from Everest DAC-Pot RDAC or EEPROM location.
   ''' </summary>
   ''' <returns>Integer data between 0-255</returns>
   ''' <remarks>
   ''' Digital Potentiometer is Dual 8-bit DAC is used to control gain, 
   ''' bias and other parameters of several blocks with Everest
   ''' </remarks>
   Public Overridable Function GetDPOT(ByVal dacPot As DPOT_ModuleRegister, ByVal RDACNum As DPOT_Channel, ByVal registerLocation As DPOT_RegisterLocation) As Integer
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String
      Dim channelNum As Integer
      Dim regCmd As String
      Dim readCmd As String
      Dim rdacValue As Decimal
      Dim regResp As String
      ' Records which module was chosen, so the register read below targets FEM rather than SWF.
      Dim FEM As Boolean = False

      moduleStr = String.Empty
      channelStr = String.Empty

      ' Adding 20 in hex to every query statement below because the STB value in HEX is address in register model
      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPA
            moduleStr = "SWF:DP? A"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPB
            moduleStr = "SWF:DP? B"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPC
            moduleStr = "SWF:DP? C"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPD
            moduleStr = "SWF:DP? D"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPE
            moduleStr = "SWF:DP? E"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPF
            moduleStr = "SWF:DP? F"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPA
            moduleStr = "FEM:DP? A"
            FEM = True
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPB
            moduleStr = "FEM:DP? B"
            FEM = True
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPC
            moduleStr = "FEM:DP? C"
            FEM = True
      End Select

      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString

      readCmd = String.Empty

      Select Case registerLocation
         Case Rendalor_MG36200x.DPOT_RegisterLocation.DACPOTVALUE
            readCmd = writeCmd & moduleStr & channelStr & ", RDAC"
         Case Rendalor_MG36200x.DPOT_RegisterLocation.EEPROMVALUE
            readCmd = writeCmd & moduleStr & channelStr & ", EEPROM"
      End Select

      ' Reading takes two steps: this write selects the RDAC or EEPROM value, and the result is
      ' then taken from register #H20 of the same module rather than from a reply to this write.
      Write(readCmd)

      regCmd = String.Empty

      If FEM Then
         regCmd = "DIAG:DEB:REG? FEM, #H20"
      Else
         regCmd = "DIAG:DEB:REG? SWF, #H20"
      End If

      regResp = String.Empty
      ' The module register read goes through QueryOPC with 20 as its extra argument, unlike the
      ' plain Write above.
      QueryOPC(regCmd, regResp, 20)

      ' Trimming and removing CR and LF ensure that Strings.Right below takes the last two data
      ' characters rather than a line ending.
      regResp = regResp.Trim
      regResp = regResp.Replace(ControlChars.Cr, "")
      regResp = regResp.Replace(ControlChars.Lf, "")

      Dim FEMDC_RDAC1 As String = String.Empty

      ' Only the last two characters, one byte in hex, are used; for example, a reply ending in
      ' "7F" yields "7F". A reply shorter than two characters is taken whole.
      FEMDC_RDAC1 = Strings.Right(regResp, 2)

      rdacValue = -1 'Invalid DAC value inithialized

      ' ConvertHex replaces the -1 initial value.
      rdacValue = ConvertHex(FEMDC_RDAC1)

      ' A result outside 0 to 255 becomes an InstrumentException that quotes the reply and both
      ' commands sent.
      If (rdacValue < 0) Or (rdacValue > 255) Then
         Throw New InstrumentException("Invalid response received from Everest DAC-Pot Read Method (Response = " & regResp & ")", " Write Command sent is '" & writeCmd & moduleStr & channelStr & " Read back command sent is '" & regCmd & "...")
      End If

      Return Convert.ToInt32(rdacValue)
   End Function

   ''' <summary>
   ''' The Method facilitates to save the setpoint of last called RDAC value to EEPROM memory location
   ''' </summary>
   Public Overridable Sub SaveDPOT(ByVal dacPot As DPOT_ModuleRegister, ByVal RDACNum As DPOT_Channel)

      ' The command carries the module token and the channel number but no value, e.g.
      ' "DIAGnostic:DEbug:SWF:DP:SAVE A" followed by the channel number. An unmatched enum leaves
      ' only the prefix. EMPIRICAL_DELAY follows.
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String

      moduleStr = String.Empty
      channelStr = String.Empty

      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPA
            moduleStr = "SWF:DP:SAVE A"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPB
            moduleStr = "SWF:DP:SAVE B"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPC
            moduleStr = "SWF:DP:SAVE C"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPD
            moduleStr = "SWF:DP:SAVE D"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPE
            moduleStr = "SWF:DP:SAVE E"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.SWF_DPF
            moduleStr = "SWF:DP:SAVE F"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPA
            moduleStr = "FEM:DP:SAVE A"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPB
            moduleStr = "FEM:DP:SAVE B"
         Case Rendalor_MG36200x.DPOT_ModuleRegister.FEM_DPC
            moduleStr = "FEM:DP:SAVE C"
      End Select

      Dim channelNum As Integer
      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString

      WriteOPC(writeCmd & moduleStr & channelStr, 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' Sets the FEM-70 DAC-Pot with input value
   ''' </summary>
   ''' <remarks>
   ''' Digital Potentiometer is Dual 8-bit DAC is used to control gain, 
   ''' bias and other parameters of several blocks with Everest
   ''' </remarks>
   Public Overridable Sub SetDPOTFEM70(ByVal dacPot As DPOT_ModuleRegFEM70, ByVal RDACNum As DPOT_Channel, ByVal DPotValue As Integer)
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String

      moduleStr = String.Empty
      channelStr = String.Empty

      ' FEM-70 selections map onto "FEM:DP" tokens with letters A to J, skipping I, so writes use
      ' the same command path as the FEM entries of SetDPOT.
      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPA
            moduleStr = "FEM:DP A"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPB
            moduleStr = "FEM:DP B"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPC
            moduleStr = "FEM:DP C"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPD
            moduleStr = "FEM:DP D"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPE
            moduleStr = "FEM:DP E"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPF
            moduleStr = "FEM:DP F"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPG
            moduleStr = "FEM:DP G"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPH
            moduleStr = "FEM:DP H"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPJ
            moduleStr = "FEM:DP J"
      End Select

      Dim channelNum As Integer
      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString

      ' Same layout as SetDPOT; for example, FEM70_DPJ with a channel of value 2 and DPotValue 64
      ' sends "DIAGnostic:DEbug:FEM:DP J2, 64".
      WriteOPC(writeCmd & moduleStr & channelStr & ", " & DPotValue.ToString, 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

   ''' <summary>
   ''' Gets the value from Everest FEM-70 DAC-Pot RDAC or EEPROM location.
   ''' </summary>
   ''' <remarks>
   ''' Digital Potentiometer is Dual 8-bit DAC is used to control gain, 
   ''' bias and other parameters of several blocks with Everest
   ''' </remarks>
   Public Overridable Function GetDPOTFEM70(ByVal dacPot As DPOT_ModuleRegFEM70, ByVal RDACNum As DPOT_Channel, ByVal registerLocation As DPOT_RegisterLocation) As Integer
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String
      Dim channelNum As Integer
      Dim readCmd As String
      Dim rdacValue As Decimal
      Dim regResp As String

      moduleStr = String.Empty
      channelStr = String.Empty

      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPA
            moduleStr = "FEM:DP? A"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPB
            moduleStr = "FEM:DP? B"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPC
            moduleStr = "FEM:DP? C"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPD
            moduleStr = "FEM:DP? D"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPE
            moduleStr = "FEM:DP? E"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPF
            moduleStr = "FEM:DP? F"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPG
            moduleStr = "FEM:DP? G"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPH
            moduleStr = "FEM:DP? H"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPJ
            moduleStr = "FEM:DP? J"
      End Select

      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString

      readCmd = String.Empty

      Select Case registerLocation
         Case Rendalor_MG36200x.DPOT_RegisterLocation.DACPOTVALUE
            readCmd = writeCmd & moduleStr & channelStr & ", RDAC"
         Case Rendalor_MG36200x.DPOT_RegisterLocation.EEPROMVALUE
            readCmd = writeCmd & moduleStr & channelStr & ", EEPROM"
      End Select

      ' As in GetDPOT, this write only selects the value; the value itself comes from the register
      ' read that follows.
      Write(readCmd)

      regResp = String.Empty

      ' Always reads register #H20 of the FEM70 module, whereas GetDPOT chooses between FEM and
      ' SWF.
      QueryOPC("DIAG:DEB:REG? FEM70, #H20", regResp, 20)

      regResp = regResp.Trim
      regResp = regResp.Replace(ControlChars.Cr, "")
      regResp = regResp.Replace(ControlChars.Lf, "")

      Dim FEM70DC_RDAC1 As String = String.Empty

      ' The same single-byte extraction as GetDPOT: the last two characters after CR and LF are
      ' removed.
      FEM70DC_RDAC1 = Strings.Right(regResp, 2)

      rdacValue = -1 'Invalid DAC value inithialized

      rdacValue = ConvertHex(FEM70DC_RDAC1)

      ' The same 0 to 255 range check as GetDPOT, quoting the FEM70 register command in the
      ' message.
      If (rdacValue < 0) Or (rdacValue > 255) Then
         Throw New InstrumentException("Invalid response received from Everest FEM-70 DAC-Pot Read Method (Response = " & regResp & ")", " Write Command sent is '" & writeCmd & moduleStr & channelStr & " Read back command sent is 'DIAG:DEB:REG? FEM70, #H20...")
      End If

      Return Convert.ToInt32(rdacValue)
   End Function

   ''' <summary>
   ''' This function saves the values to Everest FEM-70 DAC-Pot
   ''' </summary>
   Public Overridable Sub SaveDPOTFEM70(ByVal dacPot As DPOT_ModuleRegFEM70, ByVal RDACNum As DPOT_Channel)
      Dim writeCmd As String = "DIAGnostic:DEbug:"
      Dim moduleStr As String
      Dim channelStr As String
      moduleStr = String.Empty
      channelStr = String.Empty
      ' Uses the same letters A to J as SetDPOTFEM70, placed under the "FEM:DP:SAVE" token.
      Select Case dacPot
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPA
            moduleStr = "FEM:DP:SAVE A"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPB
            moduleStr = "FEM:DP:SAVE B"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPC
            moduleStr = "FEM:DP:SAVE C"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPD
            moduleStr = "FEM:DP:SAVE D"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPE
            moduleStr = "FEM:DP:SAVE E"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPF
            moduleStr = "FEM:DP:SAVE F"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPG
            moduleStr = "FEM:DP:SAVE G"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPH
            moduleStr = "FEM:DP:SAVE H"
         Case Rendalor_MG36200x.DPOT_ModuleRegFEM70.FEM70_DPJ
            moduleStr = "FEM:DP:SAVE J"
      End Select
      Dim channelNum As Integer
      Integer.TryParse(CStr(RDACNum), channelNum)
      channelStr = channelNum.ToString
      ' For example, FEM70_DPJ with a channel of value 2 sends "DIAGnostic:DEbug:FEM:DP:SAVE J2",
      ' followed by the EMPIRICAL_DELAY sleep.
      WriteOPC(writeCmd & moduleStr & channelStr, 60)
      Thread.Sleep(EMPIRICAL_DELAY)
   End Sub

End Class
