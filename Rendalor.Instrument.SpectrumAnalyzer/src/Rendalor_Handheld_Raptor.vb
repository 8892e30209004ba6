Option Explicit On

Imports System.IO


Imports Rendalor.Instrument


''' <summary>
''' Provides remote interface control for Raptor instruments
''' </summary>
''' <remarks>Section numbers refer to the S332E Vector Spectrum Analyzer Operation Manual.</remarks>
<Serializable()> _
Public Class Rendalor_Handheld_Raptor

    Inherits Rendalor_Handheld

#Region " Public Enumerations "
    ''' <summary>
    ''' VSA temperature sensors
    ''' </summary>
    ''' <remarks>S332E 10-48</remarks>
    Public Enum VsaTemperatureSensor
        ''' <summary>
        ''' The numeric value is the sensor index sent in the TEMP_SENSOR register query, so
        ''' Mixer must stay 0 and the order must not change.
        ''' </summary>
        Mixer = 0
        IF_Filter
        PreAmp
        DownConverter
    End Enum

    Enum ComponentVersions
        ''' <summary>
        ''' This only selects which label GetComponentVersions searches for. The values are
        ''' never sent to the instrument.
        ''' </summary>
        MB_Id
        MB_FPGA
        VSA_Id
        VSA_FPGA
        MB_BOOT
        VSA_DIGITAL_ID
    End Enum

    Public Enum LTE_Bandwidth
        AUTO = 1
        BW_1400kHz
        BW_3MHz
        BW_5MHz
        BW_10MHz
        BW_15MHz
        BW_20MHz
    End Enum


    Public Enum ModulationType
        ''' <summary>
        ''' These values are not sent. LTE_GetRMSEVM maps each member to a JSON key fragment
        ''' such as "qam16".
        ''' </summary>
        QPSK = 1
        QAM_16
        QAM_64
        QAM_256
    End Enum

    Public Enum LDVSPortDirection
        ''' <summary>
        ''' These numeric values do not match the LVDS register, which uses 1 for INPUT and 0
        ''' for OUTPUT. The get and set methods translate explicitly and never cast this enum.
        ''' </summary>
        INPUT = 0
        OUTPUT
    End Enum
    Public Enum LDVSDataOutState
        ''' <summary>
        ''' These values are written unchanged to LVDS register 1 and read back by matching "0"
        ''' to "3". The members must keep the values 0 to 3.
        ''' </summary>
        [OFF] = 0
        PATTERN_1
        PATTERN_2
        PATTERN_3
    End Enum

    Public Enum DuplexType
        ''' <summary>
        ''' The member name is sent as the duplex text.
        ''' </summary>
        FDD
        TDD
    End Enum

    Public Enum SawFilterFrequency
        ''' <summary>
        ''' The name after the underscore is the filter value sent by SetSawFilterSelection. The
        ''' numeric values are only positions, so the list need not be in frequency order.
        ''' </summary>
        _750000
        _7500000
        _14000000
        _32000000
        _100000000
        _40000
        _800000
        _5500000
        _20000000
        _40000000
    End Enum

    Public Enum ReferenceSource
        ''' <summary>
        ''' The names are sent as command text. On reads, only EXT is matched and everything
        ''' else falls back to INT.
        ''' </summary>
        INT
        EXT
    End Enum

    Public Enum RaptorSelfTestType
        ''' <summary>
        ''' The member name is the JSON key searched for in the self-test reply, so renaming a
        ''' member changes what is matched.
        ''' </summary>
        SYSTEM
        SPA
        VNA
    End Enum
    ''' <summary>
    ''' Possible USB or internal storage locations for saving or recall instrument setup information.
    ''' </summary>
    Public Enum StorageLocation
        ''' <summary>
        ''' The internal storage device
        ''' </summary>
        ''' <remarks></remarks>
        INTernal
        ''' <summary>
        ''' A USB storage device installed to the Host Device
        ''' </summary>
        ''' <remarks></remarks>
        USB
    End Enum

    Public Enum VsaAppMode
        ''' <summary>
        ''' The names are sent and parsed verbatim as mode text, so they must match the
        ''' instrument's replies exactly.
        ''' </summary>
        SPEC
        NRAD
        RFNR
        RTSA
        LTE
        EMFM
        PAN
        IASP
        IART
        CSC
        WCDM
    End Enum
    Public Enum GPSBiasTeeVoltage
        ''' <summary>
        ''' Member names are not sent; SetGPSBiasTee maps each member to its voltage text.
        ''' </summary>
        V3_3
        V5_0
    End Enum

#End Region


#Region " Special Functions "
    ''' <summary>
    ''' Initializes a new instance of the <see cref="Rendalor_Handheld_Raptor"/> class.
    ''' </summary>
    ''' <param name="interfaceType">The instrument interface</param>
    ''' <param name="address">the instrument VISA address</param>
    ''' <remarks>This should be used to open a link to the instrument</remarks>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Rendalor_Handheld_Raptor"/> class.
    ''' </summary>
    ''' <param name="resourceName">Resource name of the instrument. VenderId::ModelString::SerialNumber Eg TCPIP::Raptor_114A2937</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)

    End Sub

#End Region


#Region " General VSA - Start Sweep"

    ''' <summary>
    ''' Write PRLN Cal command and Wait unitil Done
    ''' </summary>
    ''' <remarks>Execute LO Null Cal, Wait for Completion, and return the results of the test when complete. </remarks>
    Public Overridable Sub PerformLoNullCal(ByRef calStatus As Integer, ByRef measStatus As Integer)

        ' These are set before any I/O, so a caller that catches a failure sees -1 instead of
        ' stale values.
        calStatus = -1
        measStatus = -1
        Me.Write("DEBug:CALibration:LONullcal?")
        ' The query starts the calibration, and its reply is read only after a fixed 5 s wait.
        Threading.Thread.Sleep(5000)

        Dim loNullResult As String = String.Empty
        Me.Read(loNullResult)

        ' The reply is "calStatus,measStatus". With fewer than two fields this throws
        ' IndexOutOfRangeException, and both outputs stay -1.
        Dim loNullResults() As String = Split(loNullResult, ",")
        ' Each field is trimmed before conversion, and CType throws if a field is not a whole
        ' number.
        calStatus = CType(loNullResults(0).Trim(), Integer)
        measStatus = CType(loNullResults(1).Trim(), Integer)

    End Sub

    ''' <summary>
    ''' Download PRLN Calibration Data
    ''' </summary>
    Public Overridable Sub DownloadRefLevelCalData(ByVal calData As String)
        Me.WriteUnchangedCommand(":DEBug:CALibration:RLCal:FACTors " + calData)
        ' This is a fixed 90 s wait with no completion check, so the call blocks for the full
        ' time.
        Threading.Thread.Sleep(90000)
    End Sub

    ''' <summary>
    ''' Gets PRLN Calibration Data
    ''' </summary>
    ''' <remarks>PRLN Provides support for ANP-96. </remarks>
    Public Overridable Function GetRefLevelCalData() As String

        Dim calData As String = String.Empty
        Me.Query(":DEBug:CALibration:RLCal:FACTors?", calData)
        Return calData

    End Function

    ''' <summary>
    ''' Get LONull Cal IDAC Value before Cal
    ''' </summary>
    Public Overridable Function GetLoNullIdacValue() As Integer

        Dim idac As Integer

        Me.QueryInteger(":DEBug:CALibration:LONullcal:IDAC?", idac)

        Return idac

    End Function

    ''' <summary>
    ''' Get LONull Cal QDAC Value before Cal
    ''' </summary>
    Public Overridable Function GetLoNullQdacValue() As Integer

        Dim qdac As Integer

        Me.QueryInteger(":DEBug:CALibration:LONullcal:QDAC?", qdac)

        Return qdac

    End Function

    ''' <summary>
    ''' Get LONull Cal Attenuation Value before Cal
    ''' </summary>
    Public Overridable Function GetLoNullAttenuationValue() As Integer

        Dim atten As Integer
        Me.QueryInteger(":DEBug:CALibration:LONullcal:ATTenuation?", atten)
        Return atten

    End Function

    ''' <summary>
    ''' Get LONull Cal Amplifier State before Cal
    ''' </summary>
    Public Overridable Function GetLoNullAmpState() As State

        Dim amptstr As String = String.Empty
        Me.Query("DEBug:CALibration:LONullcal:AMPLifer?", amptstr)
        ' The reply is trimmed, and only "1" maps to On.
        Dim amp As String = Trim(amptstr)
        If amp = "1" Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function


    ''' <summary>
    ''' Set VSA RF Frequency
    ''' </summary>
    ''' <remarks>Add specific frequency band at SA mode</remarks>
    Public Overridable Sub SetRfFrequencyBand(ByVal band As String)

        Me.Write(":DEBug:CALibration:RF:BAND " + band)
        ' The read-back must equal the band text exactly; it is not trimmed. Any difference
        ' throws.
        If band <> Me.GetRfFrequencyBand Then
            Throw New InstrumentException("Failed to set RF Frequency Band to " + band)
        End If

    End Sub

    ''' <summary>
    ''' Get VSA RF Frequency
    ''' </summary>
    ''' <remarks>Return specific frequency band at SA mode</remarks>
    Public Overridable Function GetRfFrequencyBand() As String

        Dim band As String = String.Empty
        Me.Query(":DEBug:CALibration:RF:BAND?", band)
        Return band

    End Function

    ''' <summary>
    ''' Gets Pre-Tune Calibration Data
    ''' </summary>
    Public Overridable Function GetPreTuneCalData() As String

        Dim calData As String = String.Empty
        Me.Query(":DEBug:CALibration:PRETunecal:FACTors?", calData)
        Return calData

    End Function

    ''' <summary>
    ''' Gets IF Gain Calibration Data
    ''' </summary>
    Public Overrides Function GetIFGainCalData() As String

        Dim calData As String = String.Empty
        Me.Query(":DEBug:CALibration:IFGCal:FACTors?", calData)
        Return calData

    End Function

    ''' <summary>
    ''' Set the cal state of IF Shape.
    ''' </summary>
    ''' <remarks>Section 4E-268 of the 2007 manual</remarks>
    Public Overridable Sub SetIfShapeCalSate(ByVal calState As State)

        If calState = State.On Then
            Me.Write("DEBug:CALibration:SHAPe:STATe 1")
        Else
            Me.Write("DEBug:CALibration:SHAPe:STATe 0")
        End If

        If calState <> Me.GetIfShapeCalSate Then
            Throw New InstrumentException("Failed to set IF Shape cal state to " + calState.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Get the cal state of IF Shape.
    ''' </summary>
    ''' <remarks>Section 4E-268 of the 2007 manual</remarks>
    Public Overridable Function GetIfShapeCalSate() As State

        Dim response As String = String.Empty
        Me.Query("DEBug:CALibration:SHAPe:STATe?", response)

        ' Only an exact "1" reply is On; anything else, including an empty reply, reads as
        ' Off. The IF output, reference output and 200 MHz getters follow the same rule.
        If response = "1" Then
            Return State.On
        End If

        Return State.Off

    End Function

    ''' <summary>
    ''' Set IF Output State
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetIFOutputState(ByVal ifState As State)

        If ifState = State.On Then
            Me.Write(":OUTPut:IF:STATe 1")
        Else
            Me.Write(":OUTPut:IF:STATe 0")
        End If

        If ifState <> Me.GetIFOutputState Then
            Throw New InstrumentException("Failed to set IF Output state to " + ifState.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Set the state of the internal reference oscillator output.
    ''' </summary>
    ''' <remarks>Section 4F-64 of the 2007 manual</remarks>
    Public Overrides Sub SetReferenceOutputState(ByVal refState As State)

        If refState = State.On Then
            Me.Write(":OUTPut:ROSCillator:STATe 1")
        Else
            Me.Write(":OUTPut:ROSCillator:STATe 0")
        End If

        If refState <> Me.GetReferenceOutputState Then
            Throw New InstrumentException("Failed to set Reference Output state to " + refState.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Get the state of the internal reference oscillator output.
    ''' </summary>
    ''' <remarks>Section 4F-64 of the 2007 manual</remarks>
    Public Overrides Function GetReferenceOutputState() As State

        Dim response As String = String.Empty
        Me.Query(":OUTPut:ROSCillator:STATe?", response)

        If response = "1" Then
            Return State.On
        End If

        Return State.Off

    End Function

    ''' <summary>
    ''' Sets DCM serial number -- non-volatile memory storage. 
    ''' </summary>
    Public Overridable Sub SetDCMSerialNumber(ByVal serialNumber As String)

        Me.Write("DEB:VSA:DCM:SER '" + serialNumber + "'")

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Gets DCM serial number -- non-volatile memory storage. 
    ''' </summary>
    Public Overridable Function GetDCMSerialNumber() As String

        Dim sn As String = String.Empty
        Me.Query("DEB:VSA:DCM:SER?", sn)

        Return sn.Trim()

    End Function

    ''' <summary>
    ''' Sets DCM revision number -- non-volatile memory storage. 
    ''' </summary>
    Public Overridable Sub SetDCMRevisionNumber(ByVal revisionNumber As String)

        Me.Write("DEB:VSA:DCM:REV '" + revisionNumber + "'")

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Gets DCM revision number -- non-volatile memory storage. 
    ''' </summary>
    Public Overridable Function GetDCMRevisionNumber() As String

        Dim rev As String = String.Empty
        Me.Query("DEB:VSA:DCM:REV?", rev)

        Return rev.Trim()

    End Function

    ''' <summary>
    ''' Get IF Output State
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetIFOutputState() As State

        Dim response As String = String.Empty
        Me.Query(":OUTPut:IF:STATe?", response)

        If response = "1" Then
            Return State.On
        End If

        Return State.Off

    End Function

    ''' <summary>
    ''' Sets ETT MODE DCM
    ''' </summary>
    ''' <param name="dmcMicrowaveModuleType"></param>
    ''' <param name="dcmValue"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetDownConverterParameters(ByVal dmcMicrowaveModuleType As Integer, ByVal dcmValue As Integer)

        Me.Write("DEB:REG:SING MMW_MODULE, " & CType(dmcMicrowaveModuleType, String) & ", " & CType(dcmValue, String))
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Set Spur Dodging Mode
    ''' </summary>
    ''' <param name="loSideMix">DCM Supports following values</param>
    ''' <remarks>
    ''' '0= 0ff
    ''' '1= LOW SIDE LO
    ''' '2= HIGH SIDE LO
    ''' </remarks>
    Public Overridable Sub SetSpurDodgingMode(ByVal loSideMix As Integer)

        Me.Write("DEB:REG:SING SPUR_DODGE_MODE, 0, " & CType(loSideMix, String))
        Threading.Thread.Sleep(1000)

    End Sub

    Public Overridable Sub SetSawFilterBandWidth(ByVal bwInHz As Double)
        Try
            Me.WriteOPC("deb:stub16 " & bwInHz, 60)
        Catch ex As Threading.ThreadAbortException
            'catch thread abort caused by operation complete.
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when setting saw filter BW ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets IF filter auto selection state.
    ''' </summary>
    ''' <param name="ifState"></param>
    ''' <remarks>
    ''' Possible Issue: May not set instrument to Spectrum analyzer mode.
    ''' </remarks>
    Public Overridable Sub SetIFFilterAutoSelectionState(ByVal ifState As State)

        If ifState = State.On Then
            Me.Write("DEB:REG:SING IF_FILT_AUTO, 0, 1")
        Else
            Me.Write("DEB:REG:SING IF_FILT_AUTO, 0, 0")
        End If

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub

    Public Overridable Sub SetSawFilterSelection(ByVal sawFilter As SawFilterFrequency)
        Dim sCmd As String = "DEB:REG:SING IF_FILT, 0, "
        ' The enum name minus its leading underscore is the value sent; for example, _7500000
        ' sends "7500000". The member's numeric value, which is just its position, is not
        ' used.
        Me.Write(sCmd & CType(sawFilter, SawFilterFrequency).ToString.Substring(1))
        Threading.Thread.Sleep(2500)
    End Sub

    ''' <summary>
    ''' Gets IF filter auto selection values.
    ''' </summary>
    Public Overridable Function GetSawFilterSelection() As SawFilterFrequency

        Dim respStr As String = String.Empty
        Me.Query("DEB:REG:SING? VSA_PARAMS,0,0", respStr)

        'Parse for relavent values
        Dim sfca() As String = Split(respStr, "IF Filter:")

        Dim vals1 As String() = Nothing
        ' The reply is split at "IF Filter:". If the text before it contains a comma, the
        ' value runs to the next comma; otherwise it runs to the next line feed. A reply
        ' without "IF Filter:" throws IndexOutOfRangeException.
        If InStr(sfca(0), ",") > 0 Then
            ' it is a raptor
            vals1 = Split(sfca(1), ",")
            Return CType([Enum].Parse(GetType(SawFilterFrequency), "_" & vals1(0).Trim()), SawFilterFrequency)
        Else
            Dim vals2 As String() = Split(sfca(1), Chr(10))
            Return CType([Enum].Parse(GetType(SawFilterFrequency), "_" & vals2(0).Trim()), SawFilterFrequency)
        End If

    End Function

    ''' <summary>
    ''' Perform IF Shape Calibration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub PerformIFShapeCal(ByRef calData As String)

        calData = ""
        Me.Query("DEBug:CALibration:SHAPe?", calData)

    End Sub

    ''' <summary>
    ''' Download IF Calibration Data
    ''' </summary>
    Public Overridable Sub DownloadIfShapeCalData(ByVal calData As String)

        Me.WriteUnchangedCommand("DEBug:CALibration:SHAPe:FACTors " + calData)

        ' This is a fixed 10 s wait with no read-back of the factors.
        Threading.Thread.Sleep(10000)

    End Sub

    ''' <summary>
    ''' Gets IF Shape Calibration Data
    ''' </summary>
    Public Overridable Function GetIfShapeCalData() As String

        Dim calData As String = String.Empty
        Me.Query("DEBug:CALibration:SHAPe:FACTors?", calData)
        Return calData

    End Function

    ''' <summary>
    ''' Set the Maximum frequency of the EMI Tester Box
    ''' </summary>
    Public Overridable Sub SetMaxOverrideFreq(ByVal frequency As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.MHz)

        Me.Write("DEBug:FREQuency:MAX " + frequency.ToString + " " + units.ToString)

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

        ' The write carries the units text, but the read-back is compared in hertz. For
        ' example, 6000 with MHz expects 6000000000.
        Dim expected As Decimal = InstrumentObject.ConvertToHertz(frequency, units)
        Me.ValidateQueryResponse("DEBug:FREQuency:MAX", expected, "Set Max Override Frequency")

    End Sub

    ''' <summary>
    ''' Get the Max Override RF Frequency if DEBug:FREQuency:MAXOver:STATE is Enabled
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetMaxOverrideFreq() As Decimal

        Dim frequency As Decimal
        Me.QueryDecimal("DEBug:FREQuency:MAX?", frequency)
        Return frequency

    End Function

    ''' <summary>
    ''' Get Measured VSA Temperatures
    ''' </summary>
    ''' <remarks>S332E 10-48</remarks>
    Public Overridable Function GetVsaTemperature(ByVal sensor As VsaTemperatureSensor) As Double

        Dim response As String = String.Empty
        ' The first reading is discarded. Only the second, taken 100 ms later, is returned,
        ' rounded to two decimals; for example, 41.236 becomes 41.24.
        Me.Query("DEB:REG:SING? TEMP_SENSOR, 0," & CType(sensor, Integer), response)
        Threading.Thread.Sleep(100)
        Me.Query("DEB:REG:SING? TEMP_SENSOR, 0," & CType(sensor, Integer), response)

        Return Math.Round(Convert.ToDouble(response), 2)

    End Function

    ''' <summary>
    ''' Set the VSA Serial Number
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetVSASN(ByVal serialNumber As String)

        ' IsNumeric also accepts signs, decimals and exponents. This check rejects only text
        ' that is not a number at all.
        If Not IsNumeric(serialNumber) Then
            Throw New InstrumentException("VSA Serial number is invalid", New ArgumentException("VSA serial number is not numeric: " & serialNumber, "VSA Serial Number"))
        End If

        Me.Write(":DEBug:VSA:BOARd:SERial " & Chr(34) & serialNumber & Chr(34))

    End Sub

    ''' <summary>
    ''' Get the VSA Serial Number
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetVSASN() As String

        Dim sRes As String = String.Empty
        Me.Query(":DEBug:VSA:BOARd:SERial?", sRes)
        Return Trim(sRes)

    End Function

    ''' <summary>
    ''' Sets wide band detector state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetWideBandDetectorState(ByVal state As State)
        Try
            ' The text sent is the State member name without its first character. The GPS,
            ' gain-range, decode, phase and DSS setters use the same form, so all of them
            ' depend on those names.
            Me.Write("DEBug:WB:DETect:STATe " & state.ToString.Remove(0, 1))
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when setting wide band detector state ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the status of WB trigger 
    ''' </summary>
    Public Overridable Function GetWideBandDetectorTriggerState() As State
        Dim responseOfWBTriggerState As String = String.Empty
        Try
            Me.Query("DEBug:WB:DETect:TRIGger:STATe?", responseOfWBTriggerState)
            If Trim(responseOfWBTriggerState) = "1" Then
                Return State.On
            ElseIf Trim(responseOfWBTriggerState) = "0" Then
                Return State.Off
            Else
                Throw New InstrumentException("Unexpected response " & responseOfWBTriggerState & " when querying wide band trigger state.")
            End If
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when querying wide band trigger state ", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sets the min and max dac value for wide band triggering
    ''' </summary>
    ''' <param name="dacValue"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetWideBandDetectorDAC(ByVal dacValue As Integer)
        Try
            ' Only the two end values, 0 and 4000, are accepted. The ArgumentException is
            ' caught below and rethrown as InstrumentException with it as inner.
            If (dacValue <> 0) And (dacValue <> 4000) Then
                Throw New ArgumentException("Incorrect DAC value.")
            Else
                Me.Write("DEBug:WB:DETect:DAC " & dacValue.ToString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when setting wide band detector dac value to " & dacValue.ToString & "  ", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the state of the External reference oscillator output.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Set200MHzRefOutputState(ByVal refState As State)

        If refState = State.On Then
            Me.Write(":OUTPut:REXTernal:STATe 1")
        Else
            Me.Write(":OUTPut:REXTernal:STATe 0")
        End If

        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)

        If refState <> Me.Get200MHzRefOutputState Then
            Throw New InstrumentException("Failed to set 200 MHz Reference Output state to " + refState.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Gets the state of the External reference oscillator output.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function Get200MHzRefOutputState() As State

        Dim response As String = String.Empty
        Me.Query(":OUTPut:REXTernal:STATe?", response)

        If response = "1" Then
            Return State.On
        End If

        Return State.Off

    End Function
#End Region

#Region " LVDS "


    Protected Overridable Function ReadLVDSCtrlReg(ByVal regNumber As Integer, ByVal val As Integer) As String
        Dim resp As String = String.Empty
        Dim scommQ As String
        ' Every LVDS read is one query of the form LVDS_CTRL,register,value. The second number
        ' is an index only for register 5 and is 0 everywhere else.
        scommQ = "DEBug:REGister:SINGle? LVDS_CTRL," & CType(regNumber, String) & "," & CType(val, String)
        Me.Query(scommQ, resp)
        Return resp
    End Function
    ''' <summary>
    ''' Initialize LVDS port
    ''' </summary>
    ''' <returns>0=success, -1=failure</returns>
    ''' <remarks></remarks>
    Public Overridable Function InitLVDSPort() As Integer
        Dim sres As String = String.Empty
        Dim res As Integer
        sres = ReadLVDSCtrlReg(0, 0)
        ' Register 0 is read here, not written; it is the same register the direction getter
        ' reads. CType throws InvalidCastException if the reply is not a whole number.
        res = CType(sres, Integer)
        Return res
    End Function

    ''' <summary>
    ''' Turn off the LVDS port
    ''' </summary>
    ''' <returns>0=Success, -1=failure</returns>
    ''' <remarks></remarks>
    Public Overridable Function TurnOffLVDSPort() As Integer
        Dim sres As String = String.Empty
        Dim res As Integer
        sres = ReadLVDSCtrlReg(1, 0)
        res = CType(sres, Integer)
        Return res
    End Function


    ''' <summary>
    ''' LVDS self test 
    ''' </summary>
    ''' <returns> 0=Pass, 1=failure</returns>
    ''' <remarks></remarks>
    Public Overridable Function LVDSSelfTest() As Boolean
        Dim sres As String = String.Empty
        sres = ReadLVDSCtrlReg(2, 0)
        sres = sres.Trim()
        If (sres = "1") Then
            Return True
        ElseIf (sres = "0") Then
            Return False
        Else
            Throw New InstrumentException("Invalid response LVDSSElfTest" & sres)
        End If
    End Function

    Protected Overridable Sub WriteLVDSCtrlReg(ByVal regNumber As Integer, ByVal val As Integer)
        Dim s As String = String.Empty
        Me.Write("DEBug:REGister:SINGle LVDS_CTRL," + CType(regNumber, String) + "," + CType(val, String))
    End Sub
    ''' <summary>
    ''' Get LVDS port direction (one port)
    ''' </summary>
    ''' <returns> 1=input, 0=output</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetLVDSCtrlPortDirection() As LDVSPortDirection

        Dim sres As String = String.Empty
        sres = ReadLVDSCtrlReg(0, 0)
        sres = sres.Trim()
        ' Register 0 reads 1 for INPUT and 0 for OUTPUT, the opposite of the enum values. Any
        ' other reply throws.
        If (sres = "1") Then
            Return LDVSPortDirection.INPUT
        ElseIf (sres = "0") Then
            Return LDVSPortDirection.OUTPUT
        Else
            Throw New InstrumentException("Invalid Response from GetLVDSCtrlPortDirection")
        End If
    End Function

    Public Overridable Sub SetLVDSCtrlPortDirection(ByVal direction As LDVSPortDirection)
        ' The register encoding is the reverse of the enum values: INPUT is written as 1 and
        ' OUTPUT as 0. Keep this explicit mapping instead of casting.
        If (direction = LDVSPortDirection.INPUT) Then
            WriteLVDSCtrlReg(0, 1)
        Else
            WriteLVDSCtrlReg(0, 0)
        End If
    End Sub

    Public Overridable Function GetLVDSCtrlDataOutState() As LDVSDataOutState
        Dim sres As String = String.Empty
        sres = ReadLVDSCtrlReg(1, 0)
        sres = sres.Trim()
        Select Case sres
            Case "0"
                Return LDVSDataOutState.OFF
            Case "1"
                Return LDVSDataOutState.PATTERN_1
            Case "2"
                Return LDVSDataOutState.PATTERN_2
            Case "3"
                Return LDVSDataOutState.PATTERN_3
            Case Else
                Throw New InstrumentException("Invalid Response from GetLVDSCtrlDataOutState")
        End Select
    End Function

    Public Overridable Sub SetLVDSDataOutState(ByVal state As LDVSDataOutState)
        Dim res As Integer
        ' Unlike the port direction, the data-out state is written as its enum value, straight
        ' into register 1.
        res = CType(state, Integer)
        WriteLVDSCtrlReg(1, res)
    End Sub

    Public Overridable Function GetLVDSFPGAId() As String
        Return ReadLVDSCtrlReg(3, 0)
    End Function


    Public Overridable Function GetLVDSVersion() As String
        Return ReadLVDSCtrlReg(4, 0)
    End Function

    Public Overridable Function GetLVDSDataRegister(ByVal regIndex As Integer) As UInteger
        Dim sres As String
        Dim res As UInteger = 0

        sres = String.Empty
        sres = ReadLVDSCtrlReg(5, regIndex)
        ' The register reply is parsed as hexadecimal, so "1F" gives 31.
        ' NumberStyles.HexNumber accepts no "0x" prefix and no sign; such a reply throws
        ' FormatException.
        res = UInteger.Parse(sres, Globalization.NumberStyles.HexNumber)
        Return res
    End Function
#End Region

#Region " Frequency and Reference "

    ''' <summary>
    ''' Set reference source
    ''' </summary>
    Public Overridable Sub SetReferenceSource(ByVal source As ReferenceSource)

        Me.Write("SYST:REF:SOUR " + source.ToString)
        Threading.Thread.Sleep(1000)

        If source <> Me.GetReferenceSource Then
            Throw New InstrumentException("Failed to set reference source to " + source.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Get refrence   source
    ''' </summary>
    Public Overridable Function GetReferenceSource() As ReferenceSource

        Dim source As String = String.Empty
        Me.Query("SYST:REF:SOUR?", source)

        ' Only "EXT", after trimming and ignoring case, maps to EXT. Any other reply,
        ' including an empty one, reads as INT.
        If UCase(source.Trim) = "EXT" Then
            Return ReferenceSource.EXT
        End If

        Return ReferenceSource.INT

    End Function

    ''' <summary>
    ''' Toggle the state of the GPS
    ''' </summary>
    Public Overrides Sub ToggleGPS(ByVal gpsState As State)

        Me.Write("SYST:GPS:STAT " & gpsState.ToString.Substring(1))
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)

        If gpsState <> Me.GetGPSState Then
            Throw New InstrumentException("Failed to toggle GPS  to" + gpsState.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Get the GPS state
    ''' </summary>
    Public Overridable Function GetGPSState() As State

        Dim response As String = String.Empty
        Me.Query("SYST:GPS:STAT?", response)

        If Trim(response) = "1" Then
            Return State.On
        End If

        Return State.Off

    End Function


#End Region

#Region " External Bias Tee Drive "

    ''' <summary>
    ''' Turns ON/OFF External Bias Tee Drive
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub SetExternalBiasTeeDriveState(ByVal extBiasState As State)
        If extBiasState = State.On Then
            Me.Write("SENSe:BIAS:EXT:STAT 1")
        Else
            Me.Write("SENSe:BIAS:EXT:STAT 0")
        End If
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sets voltage on external bias tee drive
    ''' </summary>
    ''' <param name="voltage"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetExternalBiasTeeDriveVoltage(ByVal voltage As Double)
        ' The voltage is rounded to one decimal before sending; for example, 12.34 sends 12.3.
        Me.WriteOPC("SENSe:BIAS:EXT:VOLTage " & CType(Math.Round(voltage, 1), String), 60)
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub


    Public Overridable Sub SetExternalBiasTeeDriveCurrentLimit(ByVal currentLimit As Double)

    End Sub

    ''' <summary>
    ''' GetsExternal Bias Tee Drive Voltage
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetExternalBiasTeeDriveVoltage() As Double
        Dim voltage As String = ""
        Me.Query("SENSe:BIAS:EXT:VOLTage?", voltage)
        Return Convert.ToDouble(voltage.Trim())
    End Function

    ''' <summary>
    ''' Gets external bias tee drive current
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetExternalBiasTeeDriveCurrent() As Double
        Dim current As String = ""
        Me.Query("SENSe:BIAS:EXT:CURRent?", current)
        Return Convert.ToDouble(current.Trim())
    End Function


    Public Overridable Function IsExternalBiasTeeDriveOverCurrentTripped() As Boolean
        Dim tripState As String = ""
        Me.Query("SENSe:BIAS:EXT:TRIPped:STATe?", tripState)

        If tripState.Trim() = "1" Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Overridable Sub ClearExternalBiasTeeTripState()
        Me.Write(":SENSe:BIAS:EXTernal:TRIPped:STATe:CLEar")
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub


#End Region


#Region " General System - GPIB Server Setting "

    Public Overrides Sub SetExtRefState(ByVal state As Rendalor.Instrument.InstrumentObject.State)
        Dim refScrStr As String
        If state <> InstrumentObject.State.Off Then
            refScrStr = "EXT"
        Else
            refScrStr = "INT"
        End If
        ' Any state other than Off selects EXT. This writes the same setting as
        ' SetReferenceSource but waits on OPC instead of reading the source back.
        Me.WriteOPC(":SYSTem:REFerence:SOURce " & refScrStr, 60)
    End Sub


    Public Overridable Sub SetFanSpeed(ByVal speed As Integer)
        ' The bounds are inclusive, so 0 and 100 are accepted. The volume and brightness
        ' setters use the same range.
        If speed < 0 Or speed > 100 Then
            Throw New InstrumentException("Fan speed is invalid", New ArgumentException("Fan speed must be between 0 and 100", "speed"))
        End If
        Me.Write("syst:fan:spe " & CType(speed, String))
    End Sub


    ''' <summary>
    ''' Sets temperature value used when internal reference oscillator was calibrated at the factory.
    ''' </summary>
    ''' <param name="temperature">The temperature (Celcius) when the internal reference oscillator was calibrated</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCalibrationTemperature(ByVal temperature As Double)

        Me.WriteOPC(":DEBug:TEMPerature:CALibration " & temperature.ToString, 60)
    End Sub

    ''' <summary>
    ''' Gets temperature value used when internal reference oscillator was calibrated at the factory.
    ''' </summary>
    ''' <returns>The temperature (Celcius) when the internal reference oscillator was calibrated</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetCalibrationTemperature() As Double
        Dim sRes As String = String.Empty
        Me.Query(":DEBug:TEMPerature:CALibration?", sRes)
        Return Convert.ToDouble(sRes)

    End Function

    Public Overridable Sub SetFilterTuningCapValues(ByVal capNum As Integer, ByVal value As Integer)

        ' Cap values run from 0 to 31 inclusive. capNum is not checked and goes straight into
        ' the header; for example, 3 and 17 give "DEBug:TUNing:CAP3 17".
        If value < 0 Or value > 31 Then
            Throw New InstrumentException("Cap value is invalid", New ArgumentException("Cap value must be between 0 and 31", "Cap Value"))
        End If
        Me.Write("DEBug:TUNing:CAP" & capNum.ToString & " " & value.ToString)
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub
    Public Overridable Function GetFilterTuningCapValues(ByVal capNum As Integer) As Integer
        Dim sRes As String = String.Empty
        Me.Query("DEBug:TUNing:CAP" & capNum.ToString & "?", sRes)
        Return Convert.ToInt32(sRes)

    End Function

    Public Overridable Sub StoreCurrentFilterCapValues()
        Me.Write(":DEBug:STORe:TUNing:CAP")
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub


#Region " VOLUME "
    Public Overridable Sub SetVolume(ByVal level As Integer)

        If level < 0 Or level > 100 Then
            Throw New InstrumentException("Volume level is invalid", New ArgumentException("Volume level must be between 0 and 100", "level"))
        End If
        Me.Write(":SYSTem:AUDio:VOLume " + CType(level, String))
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetVolume() As Integer
        Dim sRes As String = String.Empty
        Me.Query(":SYSTem:AUDio:VOLume?", sRes)
        Return Convert.ToInt32(sRes)
    End Function
#End Region

#Region " BRIGHTNESS "
    Public Overridable Sub SetBrightnessLevel(ByVal level As Integer)

        If level < 0 Or level > 100 Then
            Throw New InstrumentException("Brightness level is invalid", New ArgumentException("Brightness level must be between 0 and 100", "level"))
        End If
        Me.Write(":DISPlay:BRIGhtness " + CType(level, String))
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetBrightnessLevel() As Integer
        Dim sRes As String = String.Empty
        Me.Query(":DISPlay:BRIGhtness?", sRes)
        Return Convert.ToInt32(sRes)
    End Function
#End Region
    Public Overridable Function GetFanSpeed(ByRef tachometer As Integer) As Integer
        Dim speedValues() As String
        Dim res As String = String.Empty
        Me.Query("syst:fan:spe?", res)
        speedValues = Split(res, ",")
        ' The reply is "speed,tachometer"; for example, "45,3200" returns 45 and sets
        ' tachometer to 3200. A reply without a comma throws IndexOutOfRangeException.
        tachometer = Convert.ToInt32(speedValues(1))
        Return Convert.ToInt32(speedValues(0))
    End Function
#End Region

#Region " GPS Bias Tee "

    Public Overridable Sub SetGPSBiasTee(ByVal voltage As GPSBiasTeeVoltage)
        Dim strVoltage As String
        ' Any value other than V3_3 sends "5.0".
        If voltage = GPSBiasTeeVoltage.V3_3 Then
            strVoltage = "3.3"

        Else
            strVoltage = "5.0"

        End If
        Me.Write(":SYSTem:GPS:VOLTage " & strVoltage)
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetGPSBiasTee() As GPSBiasTeeVoltage
        Dim voltageStr As String = String.Empty
        Dim voltage As GPSBiasTeeVoltage
        Me.Query(":SYSTem:GPS:VOLTage?", voltageStr)
        ' This accepts "3.3" and "5" only, not the "5.0" the setter sends. Any other reply
        ' throws with the raw text.
        If Trim(voltageStr) = "3.3" Then
            voltage = GPSBiasTeeVoltage.V3_3
        ElseIf Trim(voltageStr) = "5" Then
            voltage = GPSBiasTeeVoltage.V5_0
        Else
            Throw New InstrumentException("Failed to get GPS voltage (Response: " & voltageStr & ")")
        End If
        Return voltage
    End Function

#End Region

#Region " Battery Voltage"

    ''' <summary>
    ''' Gets the battery information from dut for the Raptor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>The instrument returns the battery information as a Json string.</remarks>
    Public Overridable Function GetBatteryInfoRaptor(ByRef battKeyValues() As String) As Dictionary(Of String, Object)
        Dim battInfoRes As String = String.Empty
        Dim tempDcs As New Dictionary(Of String, Object)
        Dim dcs As New Dictionary(Of String, Object)
        Try
            ' This is checked before any instrument traffic. The catch below still wraps it,
            ' with an empty response text in the message.
            If ((battKeyValues Is Nothing) OrElse (battKeyValues.Length < 1)) Then
                Throw New ArgumentException("No key values passed to get information.")
            End If

            'Get Battery Information
            Query(":SYSTem:BATTery:INFormation?", battInfoRes)

            'Decode the response 
            tempDcs = DecodeJsonString(battInfoRes)


            Dim keyForDeviceInformation As String = String.Empty
            ' An empty decoded object is reported as a possibly unplugged battery. A single
            ' missing key is reported separately below.
            If tempDcs.Count >= 1 Then
                ' Each requested key must be one of the seven names listed; an unknown name
                ' aborts the whole call. The result is keyed by the caller's strings, and a
                ' key requested twice makes Dictionary.Add throw.
                For Each c As String In battKeyValues
                    Select Case c
                        Case "current"
                            keyForDeviceInformation = "current"
                            Exit Select
                        Case "designCapacity"
                            keyForDeviceInformation = "designCapacity"
                            Exit Select
                        Case "relativeCharge"
                            keyForDeviceInformation = "relativeCharge"
                            Exit Select
                        Case "serialNumber"
                            keyForDeviceInformation = "serialNumber"
                            Exit Select
                        Case "absoluteCharge"
                            keyForDeviceInformation = "absoluteCharge"
                            Exit Select
                        Case "fullChargeCapacity"
                            keyForDeviceInformation = "fullChargeCapacity"
                            Exit Select
                        Case "temperature"
                            keyForDeviceInformation = "temperature"
                            Exit Select
                        Case Else
                            Throw New ArgumentException("No key values are matching to get information. Key value passed :  " & c)

                    End Select

                    ' A valid key name that is absent from the reply fails the whole call; no
                    ' partial dictionary is returned.
                    If tempDcs.ContainsKey(keyForDeviceInformation) Then
                        dcs.Add(c, tempDcs(keyForDeviceInformation))
                    Else

                        Throw New Exception("Battery info does not contain Key Value : " & keyForDeviceInformation)
                    End If
                Next
            Else
                Throw New Exception("DUT returned nothing. Battery may be unplugged.")
            End If


        Catch ex As Exception
            ' Every failure, including the argument checks, surfaces as InstrumentException.
            ' It carries the raw reply, with the original as inner exception.
            Throw New InstrumentException("Failed to get battery information (Response: " & battInfoRes & ") : ", ex)
        End Try


        Return dcs
    End Function

#End Region

#Region " GET WCDMA Existing Call Measurement "

    ''' <summary>
    ''' Gets the plot data
    ''' </summary>
    ''' <remarks>The instrument returns the measurement as a Json string.</remarks>
    Public Overridable Function GetWCDMASyncMeasurement(ByRef syncKeyValues() As String) As Dictionary(Of String, Object)
        Dim syncRes As String = String.Empty
        Dim tempDcs As New Dictionary(Of String, Object)
        Dim dcs As New Dictionary(Of String, Object)
        Dim data As String = String.Empty
        Dim strLen As Integer
        Dim startIndex As Integer
        Dim keyForDeviceInformation As String
        Try
            If ((syncKeyValues Is Nothing) OrElse (syncKeyValues.Length < 1)) Then
                Throw New ArgumentException("No key values passed to get information.")
            End If

            Query(":FETCh:WCDMa:SYNC?", syncRes)

            ' The reply may come as an IEEE 488.2 definite-length block. That is "#", then one
            ' digit giving how many length digits follow, then the length, then the payload.
            ' For "#3120{...", strLen is 3 and startIndex is 5, so Mid starts at character 6,
            ' the "{". A reply without a leading "#" is decoded as it stands.
            If Mid(syncRes, 1, 1) = "#" Then
                strLen = CType(Mid(syncRes, 2, 1), Integer)
                startIndex = 2 + strLen
                data = Mid(syncRes, startIndex + 1, syncRes.Length)
            Else
                data = syncRes
            End If

            tempDcs = DecodeJsonString(data)


            keyForDeviceInformation = String.Empty
            If tempDcs.Count >= 1 Then
                ' This has the same contract as the battery query. Only the ten listed keys
                ' are accepted, output keys are the caller's strings, duplicates throw, and
                ' any failure is wrapped with the raw reply.
                For Each c As String In syncKeyValues
                    Select Case c
                        Case "FrequencyErrorStats"
                            keyForDeviceInformation = "FrequencyErrorStats"
                            Exit Select
                        Case "carrierId"
                            keyForDeviceInformation = "carrierId"
                            Exit Select
                        Case "correctedCarrierFrequency"
                            keyForDeviceInformation = "correctedCarrierFrequency"
                            Exit Select
                        Case "frameStart"
                            keyForDeviceInformation = "frameStart"
                            Exit Select
                        Case "frequencyError"
                            keyForDeviceInformation = "frequencyError"
                            Exit Select
                        Case "gps"
                            keyForDeviceInformation = "gps"
                            Exit Select
                        Case "ppmFrequencyError"
                            keyForDeviceInformation = "ppmFrequencyError"
                            Exit Select
                        Case "previousFrameStart"
                            keyForDeviceInformation = "previousFrameStart"
                            Exit Select
                        Case "scramblingCode"
                            keyForDeviceInformation = "scramblingCode"
                            Exit Select
                        Case "status"
                            keyForDeviceInformation = "status"
                            Exit Select
                        Case Else
                            Throw New ArgumentException("No key values are matching to get information. Key value passed :  " & c)

                    End Select

                    If tempDcs.ContainsKey(keyForDeviceInformation) Then
                        dcs.Add(c, tempDcs(keyForDeviceInformation))
                    Else

                        Throw New Exception("WCDMA Sync measurement does not contain Key Value : " & keyForDeviceInformation)
                    End If
                Next
            Else
                Throw New Exception("DUT returned nothing.")
            End If


        Catch ex As Exception
            Throw New InstrumentException("Failed to get WCDMA Sync measurement (Response: " & syncRes & ") : ", ex)
        End Try


        Return dcs
    End Function

#End Region

#Region "DNS Server"
    ''' <summary>
    ''' Sets the DNS server address
    ''' </summary>
    ''' <param name="address"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SetDNSServer(ByVal address As String)
        Try
            Me.WriteOPC(":SYSTem:COMMunicate:LAN:DNSServer:APPend " & address, 60)
        Catch ex As Threading.ThreadAbortException
            'catch thread abort caused by operation complete.
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when setting DNS Server ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes DNS server address
    ''' </summary>
    ''' <param name="address"></param>
    ''' <remarks></remarks>
    Public Overridable Sub DeleteDNSServer(ByVal address As String)
        Try
            Me.WriteOPC(":SYSTem:COMMunicate:LAN:DNSServer:DELete " & address, 60)
        Catch ex As Threading.ThreadAbortException
            'catch thread abort caused by operation complete.
        Catch ex As Exception
            Throw New InstrumentException("Exception detected when deleting DNS Server ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the DNS server listed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetDNSServerList() As String
        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:LAN:DNSServer:LIST?", response)
        Return response
    End Function

#End Region

#Region " IO Extensions "

    ''' <summary>
    ''' Determines if the I-91x is currently running on a battery
    ''' </summary>
    ''' <returns>A Boolean value indicating running on a battery or not</returns>
    ''' <remarks></remarks>
    Public Overridable Function IsBatteryPowered() As Boolean

        Dim res As String = String.Empty
        Me.Query("BASe:POWerinfo?", res)
        ' Convert.ToBoolean accepts only "True" or "False", in any case. A numeric reply such
        ' as "1" throws FormatException.
        Return Convert.ToBoolean(res.Trim())

    End Function


    ''' <summary>
    ''' Delete folder in Internal or USB storage destination
    ''' </summary>
    ''' <param name="folderName">The entire path for the folder</param>
    ''' <remarks>Deletion disabled by default</remarks>
    Public Overridable Sub IO_DeleteFolder(ByVal folderName As String)
        Me.Write("BASe:DIRectory:DELete " + ControlChars.Quote + folderName + ControlChars.Quote)
    End Sub


    ''' <summary>
    ''' Returns file existence status
    ''' </summary>
    ''' <returns>True if file found otherwise false</returns>
    ''' <param name="fileName"> The File Name with complete path</param>
    Public Function IO_FileExists(ByVal fileName As String) As Boolean

        ' use this when 30005.8884 or greater
        Me.Write("BASe:FILe:EXIST? " + ControlChars.Quote + fileName + ControlChars.Quote)

        ' read result
        Dim res As String = String.Empty
        Dim attemptCount As Integer = 5
        Dim attempt As Integer = 0
        ' The reply is read up to five times, 1 s apart, while it is empty, and then the last
        ' reply is used. Only exactly "2" means the file exists, so a reply that stays empty
        ' gives False after about 5 s.
        Do
            Me.Read(res)
            If res = "" Then ' try again
                Threading.Thread.Sleep(1000)
                attempt = attempt + 1
            Else 'exit loop with result
                Exit Do
            End If
        Loop Until attempt >= attemptCount

        Return (res = "2") ' this is the response for instrument 31281.01 and above.

    End Function

    ''' <summary>
    ''' Reads a text file.
    ''' </summary>
    ''' <param name="fileName">The File Name with path relative to the base path.</param>
    ''' <remarks></remarks>
    Public Overridable Function IO_ReadTextFile(ByVal fileName As String) As String

        Me.Write("BASe:FILe:GET " + ControlChars.Quote + fileName + ControlChars.Quote)
        Dim textLinetoParse As String = String.Empty
        Me.Read(textLinetoParse)

        Dim textContents As String

        Try
            ' This skips a definite-length block header by position. The digit after "#" says
            ' how many length digits follow, so the text starts at that digit plus 3
            ' (1-based). For "#215..." the digit is 2 and the contents start at character 5.
            ' If the second character is not a digit, the parse fails and is rethrown as
            ' InstrumentException.
            textContents = Mid(textLinetoParse, (Integer.Parse(Mid(textLinetoParse, 2, 1)) + 3))
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse data when getting file", ex)
        End Try

        Return textContents

    End Function

    ''' <summary>
    ''' Writes a file with given data to the instrument.
    ''' </summary>
    ''' <param name="targetFile">The directory relative to the base that will contain the file.</param>
    ''' <param name="data">The data that rx will program.</param>
    ''' <remarks></remarks>
    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As String)

        ' prepare write
        Dim dataLength As String = CType(data.Length, String)


        'SEND Command as BIN 
        Me.Write("BASe:FILe:PUT " + ControlChars.Quote + targetFile + ControlChars.Quote + "," + dataLength + _
                      ",0,#" + CType(dataLength.Length, String) + dataLength + data)

        ' Get write complete status
        Dim response As String = String.Empty
        ' The PUT command above carries the length twice: once as a plain field and once
        ' inside a definite-length block header. For example, 1234 characters of data go out
        ' as ",1234,0,#41234" followed by the data. The length is String.Length, which is a
        ' character count. The instrument must then answer exactly "1"; anything else,
        ' including an empty read, throws.
        Me.Read(response)
        If response <> "1" Then
            Throw New InstrumentException("Response after writing file was not '1'")
        End If

    End Sub

    ''' <summary>
    ''' Set the type of storage location (internal storage or USB) to be used to store the instrument setup file.
    ''' </summary>
    ''' <remarks>Will exception if both locations are disabled or the USB drive is not inserted.</remarks>
    Public Overridable Sub SetStorageLocation(ByVal location As StorageLocation)

        Me.Write(":MMEMory:MSIS " + location.ToString)

    End Sub

    ''' <summary>
    ''' Save the current setup configuration to the instrument's internal or USB storage location.
    ''' </summary>
    ''' <param name="fileName">The desired file name (8 character limit, .stp will be appended to the file name).</param>
    ''' <remarks>Some semicolon-delimited commands are faster than separate commands over RI.</remarks>
    Public Overridable Sub SaveSetup(ByVal fileName As String)

        Me.Write(":MMEMory:STORe:STATe 0," & ControlChars.Quote & fileName & ControlChars.Quote)

    End Sub

    ''' <summary>
    ''' Recall the current setup configuration from the instrument's internal or USB storage location.
    ''' </summary>
    ''' <param name="fileName">The desired file name (8 character limit).</param>
    ''' <remarks>Does not support viewing files from a USB folder.</remarks>
    Public Overridable Sub RecallSetup(ByVal fileName As String)

        ' add extension if needed
        If Path.GetExtension(fileName) <> ".stp" Then fileName += ".stp"

        ' Unlike SaveSetup, this gets ".stp" appended when the extension differs. The check is
        ' case-sensitive, so "CAL.STP" becomes "CAL.STP.stp".
        Me.Write(":MMEMory:LOAD:STATe 1," & ControlChars.Quote & fileName & ControlChars.Quote)

    End Sub

#End Region

#Region " System Temperature "


    Public Overridable Function GetCpuTemperature() As Double

        Dim response As String = ""
        Me.Query("syst:temp?", response)
        Return Math.Round(Convert.ToDouble(response), 2)

    End Function

    Public Overridable Function GetFanTemperature() As Double

        Dim response As String = ""
        Me.Query("syst:temp:mb?", response)
        Return Math.Round(Convert.ToDouble(response), 2)

    End Function


    Public Overridable Function GetRefCircuitTemperature() As Double

        Dim response As String = ""
        Me.Query("syst:temp:ref?", response)
        Return Math.Round(Convert.ToDouble(response), 2)

    End Function

    ''' <summary>
    ''' Get the main temperature value
    ''' </summary>
    ''' <returns>The main temperature value / Double value representing celcius degree</returns>
    ''' <remarks>S332E Page 10-37</remarks>
    Public Overrides Function GetOverallTemperature() As Double
        'System temperatures 
        'S332E Page 10-37
        'Pressing down on the main knob selects the current system temperature.  The other value selected will be the reference temperature.
        Return GetRefCircuitTemperature()
    End Function

    Public Overrides Function GetMixerTemperature() As Double
        Return GetVsaTemperature(VsaTemperatureSensor.Mixer)
    End Function
    Public Overridable Function GetComponentVersions(ByVal componentId As ComponentVersions) As String

        Dim strResponse As String = String.Empty
        Dim strId As String = String.Empty
        Dim ComponentString() As String
        Dim strMbId As String, strVerId(), strIdstr() As String
        Dim strMbFpgaId As String, strFpgaId(), strFpga() As String
        Dim strBootId As String, strBid(), strBootstr() As String
        Dim strVsaFpgaId() As String, strVsaFpgaStr As String, strVsaFid(), strVsaFpga() As String
        Dim strVsaId() As String, strVsaVer As String, strVsaBoardId(), strVsaIdStr() As String
        Dim strVsaDigitalId() As String, strVsaDigitalVer As String, strVsaDigitalBoardId(), strVsaDigitalIdStr() As String

        Me.Write("syst:comp:vers?")
        ' The reply is read after a fixed delay instead of through Query.
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
        Me.Read(strResponse)
        Select Case componentId
            Case ComponentVersions.MB_Id

                ' The reply is cut into fragments at "},". The first fragment that contains
                ' the label wins. For the motherboard entries the whole reply is searched.
                ComponentString = Split(strResponse, "},")
                For Each strMbId In ComponentString
                    If InStr(strMbId, "Board ID") > 0 Then
                        strVerId = Split(strMbId, "Board ID")

                        ' The value is the text after the first colon following the label,
                        ' with quotes removed. The fragment "Board ID": "7" gives "7". A value
                        ' that itself contains a colon is cut off at it.
                        strIdstr = Split(strVerId(1), ":")
                        strId = strIdstr(1).Replace(Chr(34), "").Trim()
                        Exit For
                    End If
                Next

            Case ComponentVersions.MB_FPGA
                ComponentString = Split(strResponse, "},")

                For Each strMbFpgaId In ComponentString

                    If InStr(strMbFpgaId, "FPGA version") > 0 Then
                        strFpgaId = Split(strMbFpgaId, "FPGA version")
                        strFpga = Split(strFpgaId(1), ":")
                        strId = strFpga(1).Replace(Chr(34), "").Trim()
                        Exit For
                    End If
                Next
            Case ComponentVersions.MB_BOOT
                ComponentString = Split(strResponse, "},")
                For Each strBootId In ComponentString
                    If InStr(strBootId, "Boot version") > 0 Then
                        strBid = Split(strBootId, "Boot version")

                        strBootstr = Split(strBid(1), ":")

                        strId = strBootstr(1).Replace(Chr(34), "").Trim()
                        Exit For
                    End If
                Next
            Case ComponentVersions.VSA_FPGA
                ' VSA entries are searched only in the text after the first "SPA". "}" and "]"
                ' are stripped because the last field of a list keeps its closing brackets
                ' after the "}," split.
                strVsaFpgaId = Split(strResponse, "SPA")
                ComponentString = Split(strVsaFpgaId(1), "},")

                For Each strVsaFpgaStr In ComponentString
                    If InStr(strVsaFpgaStr, "FPGA version") > 0 Then
                        strVsaFid = Split(strVsaFpgaStr, "FPGA version")
                        strVsaFpga = Split(strVsaFid(1), ":")
                        strId = strVsaFpga(1).Replace(Chr(34), "").Trim()
                        strId = strId.Replace("}", "")
                        strId = strId.Replace("]", "")
                        Exit For
                    End If
                Next
            Case ComponentVersions.VSA_Id
                strVsaId = Split(strResponse, "SPA")
                ComponentString = Split(strVsaId(1), "},")
                For Each strVsaVer In ComponentString

                    If InStr(strVsaVer, "Board ID") > 0 Then
                        strVsaBoardId = Split(strVsaVer, "Board ID")
                        strVsaIdStr = Split(strVsaBoardId(1), ":")
                        strId = strVsaIdStr(1).Replace(Chr(34), "").Trim()
                        strId = strId.Replace("}", "")
                        strId = strId.Replace("]", "")
                        Exit For
                    End If
                Next

            Case ComponentVersions.VSA_DIGITAL_ID
                strVsaDigitalId = Split(strResponse, "SPA") 'There are two boards SPA and SPB. SPA is the one that is working on S332E
                ComponentString = Split(strVsaDigitalId(1), "},")
                For Each strVsaDigitalVer In ComponentString

                    If InStr(strVsaDigitalVer, "Digital Board ID") > 0 Then
                        strVsaDigitalBoardId = Split(strVsaDigitalVer, "Digital Board ID")
                        strVsaDigitalIdStr = Split(strVsaDigitalBoardId(1), ":")
                        strId = strVsaDigitalIdStr(1).Replace(Chr(34), "").Trim()
                        strId = strId.Replace("}", "")
                        strId = strId.Replace("]", "")
                        Exit For
                    End If
                Next

            Case Else
                Throw New InstrumentException("Invalid Component Id. Id = " + componentId.ToString)

        End Select
        ' If no fragment contains the label, an empty string is returned, not an exception. A
        ' reply with no "SPA" makes the VSA cases throw IndexOutOfRangeException.
        Return strId
    End Function

    ''' <summary>
    ''' Set reference Dac
    ''' </summary>
    ''' <param name="dac">1-4095</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetReferenceDac(ByVal dac As Integer)
        Me.Write(":SYSTem:REFerence:DAC " & CType(dac, String))
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub


    ''' <summary>
    ''' Save TCXO Cal Values
    ''' </summary>
    ''' <param name="tcxoDac">2048</param>
    ''' <param name="refTemperature">from -45-85</param>
    ''' <param name="tuningSensitivity">0-37000</param>
    ''' <remarks></remarks>
    Public Overridable Sub SaveTCXOCalValues(ByVal tcxoDac As Integer, ByVal refTemperature As Double, ByVal tuningSensitivity As Double)
        'Command is with out command and also with out query
        Me.Write(":DEBug:CALibration:XOCal:PARameter " & CType(tcxoDac, String) & "," & CType(refTemperature, String) & "," & CType(tuningSensitivity, String))
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub
    ''' <summary>
    ''' Run the raptor selftest for system/vna,spa
    ''' </summary>
    ''' <param name="testType">"SYS","VNA","SPA"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Overridable Function RaptorSelfTest(ByVal testType As RaptorSelfTestType, ByRef selfTestData As List(Of String)) As Boolean

        Dim success As Boolean = True
        Dim sucFound As Boolean = False

        Dim respStr As String = String.Empty
        Me.Write(":TEST:SELFtest?")
        Threading.Thread.Sleep(2000)
        Me.Read(respStr)

        Dim SerObj As New Web.Script.Serialization.JavaScriptSerializer()
        Dim arr() As Object
        arr = CType(SerObj.DeserializeObject(respStr), Object())
        ' The reply is a JSON array of objects. Only the first object with a key equal to the
        ' test type name (SYSTEM, SPA or VNA) is used; later objects are ignored.
        For i As Integer = 0 To arr.Length - 1
            Dim dict As Dictionary(Of String, Object) = CType(arr(i), Dictionary(Of String, Object))

            If dict.ContainsKey(testType.ToString) Then
                Dim arr2() As Object = CType(dict.Item(testType.ToString), Object())

                sucFound = True
                For x As Integer = 0 To arr2.Length - 1
                    Dim dictR As Dictionary(Of String, Object) = CType(arr2(x), Dictionary(Of String, Object))
                    ' Each result entry is flattened to one line. For example,
                    ' {"name":"Overall Status","result":"FAIL"} becomes "Overall Status<::>
                    ' result,FAIL :: ". An entry without "name" throws KeyNotFoundException.
                    Dim keyfd As String = dictR.Item("name").ToString & "<::> "
                    For Each keyV As KeyValuePair(Of String, Object) In dictR
                        If keyV.Key.ToUpper <> "NAME" Then
                            keyfd += keyV.Key & "," & keyV.Value.ToString & " :: "
                        End If
                    Next
                    ' Lines are appended to the caller's list. The list must not be Nothing,
                    ' and it is not cleared first.
                    selfTestData.Add(keyfd)
                    ' The test fails when any flattened line contains both "OVERALL STATUS"
                    ' and "FAIL", ignoring case and anywhere in the line, including the name.
                    ' A line with only one of the two does not fail the test.
                    If InStr(keyfd.ToUpper, "OVERALL STATUS") > 0 AndAlso InStr(keyfd.ToUpper, "FAIL") > 0 Then
                        success = False
                    End If
                Next

                Exit For


            Else
                Continue For

            End If
        Next

        ' If no object carries the requested test type, the call throws. A matching object
        ' with an empty result list returns True.
        If sucFound = False Then
            Throw New InstrumentException(testType.ToString & "  Self Test data was not returned from unit!")

        End If

        Return success
    End Function

    ''' <summary>
    ''' Run the raptor selftest for Trigger
    ''' </summary>
    ''' <param name="triggerTestData"></param>
    ''' <remarks></remarks>
    Public Overridable Sub TriggerTest(ByRef triggerTestData As List(Of String), ByRef [success] As Boolean)
        Dim respStr As String = String.Empty
        Dim keyfd As String = String.Empty
        Try
            Me.Query(":TEST:TRIGger?", respStr)

            ' A reply without the text "Overall Status" is rejected before JSON decoding. In
            ' that case success keeps the caller's value, because it is only set below.
            If Not respStr.Contains("Overall Status") Then
                Throw New InstrumentException("Not Valid output ...'Overall Status' not detacted'...")
            End If
            [success] = True
            Dim SerObj As New Web.Script.Serialization.JavaScriptSerializer()
            Dim arrTy() As Object
            arrTy = CType(SerObj.DeserializeObject(respStr), Object())
            For type As Integer = 0 To arrTy.Length - 1
                Dim dictTy As Dictionary(Of String, Object) = CType(arrTy(type), Dictionary(Of String, Object))
                ' Objects holding "Overall Status" decide the result. keyfd is not reset
                ' between them, so once a FAIL has been appended, every later status object
                ' also reads as failed.
                If dictTy.ContainsKey("Overall Status") Then
                    For Each keyHash As KeyValuePair(Of String, Object) In dictTy
                        If keyHash.Key.ToUpper = "OVERALL STATUS" Then
                            keyfd += keyHash.Key & "," & keyHash.Value.ToString & " :: "

                        End If
                    Next

                    If InStr(keyfd.ToUpper, "OVERALL STATUS") > 0 Then
                        If InStr(keyfd.ToUpper, "FAIL") > 0 Then
                            [success] = False
                        ElseIf InStr(keyfd.ToUpper, "PASS") > 0 Then
                            [success] = True
                        Else
                            Throw New InstrumentException("Unexpected Overall Status from the Trigger Test command")
                        End If

                    End If
                Else
                    ' The first object without "Overall Status" is taken to hold a "Trigger"
                    ' array. Its entries are listed and then the loop stops, so no later
                    ' object is examined.
                    Dim arr As Object() = CType(dictTy.Item("Trigger"), Object())
                    For i As Integer = 0 To arr.Length - 1
                        Dim dict As Dictionary(Of String, Object) = CType(arr(i), Dictionary(Of String, Object))

                        ' Each line starts with the status value and then repeats it as
                        ' "status,value", for example "PASS :: status,PASS :: ".
                        keyfd = dict.Item("status").ToString & " :: "
                        For Each keyV As KeyValuePair(Of String, Object) In dict
                            If keyV.Key.ToUpper = "STATUS" Then
                                keyfd += keyV.Key & "," & keyV.Value.ToString & " :: "

                            End If
                        Next
                        triggerTestData.Add(keyfd)

                    Next
                    'Key For Loop at Type Level
                    Exit For
                End If


            Next
        Catch ex As Exception
            ' Every failure is rewrapped, including the InstrumentExceptions raised above. The
            ' message carries the full exception text, and no inner exception is kept.
            Throw New InstrumentException(ex.ToString & " Trigger Test data was not returned from unit!")
        End Try

    End Sub

#End Region

#Region " General System - Mode Setup (MSIS) "

    Public Overloads Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
        MyBase.VerifyAndSelectMode(appNumber, waitTimeInSec)
        ' After the base class selects the application, the VSA mode is forced to SPEC if it
        ' is anything else.
        If Me.GetVSAMode() <> VsaAppMode.SPEC Then
            Me.SetVSAMode(VsaAppMode.SPEC)
        End If


    End Sub

#Region " Mode Select "
    Public Overridable Sub SetVSAMode(ByVal vsaMode As VsaAppMode)
        Me.Write("SENSe:MODe " + vsaMode.ToString)
        ' There is a fixed 4 s wait for the mode change before it is read back.
        Threading.Thread.Sleep(4000)
        If vsaMode <> Me.GetVSAMode Then
            Throw New InstrumentException("Failed to set VSA Application mode to " + vsaMode.ToString)
        End If
    End Sub


    Public Overridable Function GetVSAMode() As VsaAppMode
        Dim response As String = String.Empty
        Me.Query("SENSe:MODe?", response)
        ' The reply must be one of the VsaAppMode names; any other text makes Enum.Parse throw
        ' ArgumentException.
        Return DirectCast([Enum].Parse(GetType(VsaAppMode), response), VsaAppMode)
    End Function
#End Region

#End Region


#Region " General VSA Spectrum Measurements "

    '   Control the Levle Adjusts Resolution settings  
    '       Resolution Setting 
#Region "Resolution Setting"
    ''' <summary>
    ''' Set Density reolsution 
    ''' </summary>
    ''' <remarks>S331E: 4-151</remarks>
    Public Overridable Sub SetDensityResolution(resolutionMode As DensityRes)
        Me.Write("DENS:DISP:RES " + resolutionMode.ToString)

        'poll the command
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)

        'validate the command
        If resolutionMode <> Me.GetDensityResolution Then
            Throw New InstrumentException("Failed to set Density Resolution Mode to " + resolutionMode.ToString)
        End If
    End Sub

    Public Enum DensityRes
        ''' <summary>
        ''' The names are sent and parsed as command text, so a reply outside NORM and HIGH
        ''' throws.
        ''' </summary>
        NORM
        HIGH
    End Enum
    ''' <summary>
    ''' Get Density resolutionMode
    ''' </summary>
    Public Overridable Function GetDensityResolution() As DensityRes
        Dim sRes As String = String.Empty
        'perform the query
        Me.Query("DENS:DISP:RES?", sRes)

        Return DirectCast([Enum].Parse(GetType(DensityRes), sRes), DensityRes)

    End Function
#End Region
#End Region

#Region " General Instrument Control "

    ''' <summary>
    ''' Perform a general preset on the instrument
    ''' </summary>
    ''' <remarks></remarks>
    Overrides Sub Preset()
        Me.Write(":SYSTem:PRESet")
        ' After 5 s, the identity query checks that the instrument answers again. Its text is
        ' discarded.
        Threading.Thread.Sleep(5000)
        Dim sres As String = String.Empty
        Me.IdentityQuery(sres)
    End Sub

    ''' <summary>
    ''' Preset the mode of instrument.
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub ModePreset()
        Me.Write("SYSTem:PRESet:MODe")
        Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Sub SetHostName(ByVal hostName As String)
        Me.Write(":SYSTem:COMMunicate:LAN:HOSTname '" & hostName & "'")
        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetHostName() As String
        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:LAN:HOSTname?", response)
        Return Trim(response)
    End Function
#End Region


#Region " General VSA LTE"

    Public Overridable Function LTE_GetRMSEVM(ByVal qamEnum As ModulationType) As String
        Dim strRes As String = String.Empty
        Dim strModulation As String = String.Empty
        Dim rmsEVM As String = String.Empty
        Try
            Query("fetch:pdsch?", strRes)

            Dim pdschDict As Dictionary(Of String, Object) = DecodeJsonString(strRes)
            Select Case qamEnum
                Case ModulationType.QPSK
                    strModulation = "qpsk"
                Case ModulationType.QAM_16
                    strModulation = "qam16"
                Case ModulationType.QAM_64
                    strModulation = "qam64"
                Case ModulationType.QAM_256
                    strModulation = "qam256"
            End Select

            ' This picks the entries whose key contains the modulation text and uses the first
            ' match. If qamEnum is outside the four members, strModulation stays empty, every
            ' key matches, and the first entry is taken.
            Dim pdschmodulationData As Object = (From s In pdschDict
                                                 Where s.Key.Contains(strModulation) _
                                                 Select s.Value).ToList

            ' With no matching key this indexing throws, and the catch turns it into the
            ' generic failure. The original exception is not kept as inner.
            Dim PDSCHCarrierValue As Dictionary(Of String, Object) = pdschmodulationData(0)

            ' A matching entry without "rmsEvm" returns an empty string instead of throwing.
            If PDSCHCarrierValue.ContainsKey("rmsEvm") = True Then
                rmsEVM = PDSCHCarrierValue.Item("rmsEvm").ToString()
            End If

        Catch ex As Exception
            Throw New InstrumentException("Failed to get LTE rms evm.")
        End Try
        Return rmsEVM
    End Function

    ''' <summary>
    ''' Gets the reference signal power in dBm, for scrambled LTE data
    ''' </summary>
    ''' <param name="refSigPower">The reference signal power</param>
    ''' <returns>boolean true if it is valid data</returns>
    ''' <remarks>Does not decode unscrambled LTE data</remarks>
    Public Overridable Function LTE_GetReferenceSignalPower(ByRef refSigPower As Double) As Boolean
        Dim response As String
        Dim dcs As Dictionary(Of String, Object)
        Dim valid As Boolean = True

        response = String.Empty
        ' The query sits outside the Try, so transport errors propagate unwrapped. Only a
        ' decode failure becomes InstrumentException, and it has no inner exception.
        Query("fetch:rrm?", response)
        dcs = Nothing
        Try
            dcs = DecodeJsonString(response)
        Catch ex As Exception
            Throw New InstrumentException("Failed to get LTE Channel reference signal power.")
        End Try
        ' If "crsRsrp" is absent, the result stays True and refSigPower keeps the caller's
        ' value. Only an empty or null value makes the result False.
        If (dcs.ContainsKey("crsRsrp")) Then
            If ((String.IsNullOrEmpty(dcs.Item("crsRsrp"))) = False) Then
                refSigPower = CDbl(dcs.Item("crsRsrp").ToString)
            Else
                valid = False
            End If
        End If

        Return valid
    End Function

    Public Overridable Sub SetDuplexType(ByVal duplexType As DuplexType)
        Me.WriteOPC(":SENSe:DUPLex " & duplexType.ToString, 60)
    End Sub

    Public Overridable Sub LTE_SetAutoGainRangeState(ByVal autoGainRangeState As State)
        Me.Write(":SENSe:POWer:RF:GAIN:AUTO " & autoGainRangeState.ToString.Substring(1))
        If (autoGainRangeState <> Me.LTE_GetAutoGainRangeState) Then
            Throw New InstrumentException("Failed to set LTE Channel auto gain range state to " & autoGainRangeState.ToString)
        End If
    End Sub

    Public Overridable Function LTE_GetAutoGainRangeState() As State
        Dim response As String = String.Empty

        Me.Query(":SENSe:POWer:RF:GAIN:AUTO?", response)
        If (Trim(response) = "1") Then
            Return State.On
        ElseIf (Trim(response) = "0") Then
            Return State.Off
        Else
            Throw New InstrumentException("Invalid Auto Gain range state " & response.ToString)
        End If

    End Function
#End Region


#Region " General VSA 5G"
    ''' <summary>
    ''' Sets bandwidth for 5G mode
    ''' </summary>
    ''' <param name="bandwidthHz"></param>
    ''' <remarks></remarks>
    Public Overridable Sub FiveG_SetChannelBandwidth(ByVal bandwidthHz As Decimal)


        Me.Write("CBWidth " & bandwidthHz.ToString)

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
        ' The value is compared as given, with no unit conversion, unlike SetMaxOverrideFreq.
        ValidateQueryResponse("CBWidth", bandwidthHz, "Set 5G Channel Bandwidth")
    End Sub

    ''' <summary>
    ''' Enquery Sent for Bandwidth for 5G mode
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetChannelBandwidth() As Decimal
        Dim _Bw As Decimal
        Me.QueryDecimal("CBWidth?", _Bw)
        Return _Bw
    End Function


    ''' <summary>
    ''' Set the sub-carrier spacing.
    ''' </summary>
    ''' <param name="carrierSpacingHz">Sub-carrier spacing (Hz)</param>
    ''' <remarks></remarks>
    Public Overridable Sub FiveG_SetSubCarrierSpacing(ByVal carrierSpacingHz As Decimal)

        Me.Write("SCSPacing " & carrierSpacingHz.ToString)

        Threading.Thread.Sleep(Me.EMPIRICAL_DELAY)
        ValidateQueryResponse("SCSPacing", carrierSpacingHz, "Set 5G Sub Carrier Spacing")
    End Sub
    ''' <summary>
    ''' Enquery sent for  Set the sub-carrier spacing.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetSubCarrierSpacing() As Decimal
        Dim _Sp As Decimal
        Me.QueryDecimal("SCSPacing?", _Sp)
        Return _Sp
    End Function

    ''' <summary>
    ''' Enables/Disables Phase Compensation 
    ''' </summary>
    ''' <param name="phaseCompensationState">Phase Compensation State</param>
    ''' <remarks></remarks>
    Public Overridable Sub FiveG_SetPhaseCompensationState(ByVal phaseCompensationState As State)
        Me.WriteOPC(":phas:comp " & phaseCompensationState.ToString.Substring(1), 60)
    End Sub
    ''' <summary>
    ''' Query sent for enable/disable phase compensation 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetPhaseCompensationState() As State
        Dim response As String = String.Empty

        Me.Query(":phas:comp?", response)
        If (Trim(response) = "1") Then
            Return State.On
        ElseIf (Trim(response) = "0") Then
            Return State.Off
        Else
            Throw New InstrumentException("Invalid Phase Compensation State " & response.ToString)
        End If
    End Function


#Region " DSS Detection "

    ''' <summary>
    ''' Sets the DSS detection mode state.
    ''' </summary>
    Public Overridable Sub SetDSSDetectionState(ByVal dssDetectionState As State)
        Try
            Me.WriteOPC(":DSS:DET " & dssDetectionState.ToString.Substring(1), 60)
        Catch ex As Threading.ThreadAbortException
            'Exception thrown for threading when wrtieOPC finished before poleFOrOPCWithTimeout thread what started.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected exception when setting DSS dectection state.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the current state of DSS detection mode.
    ''' </summary>
    Public Overridable Function GetDSSDetectionState() As State
        Try
            Dim sRes = String.Empty
            Me.Query(":DSS:DET?", sRes)

            If (Trim(sRes) = "1") Then
                Return State.On
            ElseIf (Trim(sRes) = "0") Then
                Return State.Off
            Else
                Throw New InstrumentException("Invalid DSS detection State " + sRes.ToString)
            End If

        Catch ex As Threading.ThreadAbortException
            'Exception thrown for threading when wrtieOPC finished before poleFOrOPCWithTimeout thread what started.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected exception when getting DSS dectection state.", ex)
        End Try
    End Function

#End Region

    Public Overridable Sub FiveG_SetBroadcastChannelDecodeState(ByVal decodeState As State)
        Me.Write(":BCH:DEC " & decodeState.ToString.Substring(1))
        If (decodeState <> Me.FiveG_GetBroadcastChannelDecodeState) Then
            Throw New InstrumentException("Failed to set Broadcast Channel Decode state to " & decodeState.ToString)
        End If
    End Sub

    Public Overridable Function FiveG_GetBroadcastChannelDecodeState() As State
        Dim response As String = String.Empty

        Me.Query(":BCH:DEC?", response)
        If (Trim(response) = "1") Then
            Return State.On
        ElseIf (Trim(response) = "0") Then
            Return State.Off
        Else
            Throw New InstrumentException("Invalid Broadcast Channel Decode state " & response.ToString)
        End If
    End Function

    ''' <summary>
    ''' Gets the Phys Cell Id and, and frequency error parameters, if available, and if the frame was found
    ''' </summary>
    ''' <param name="cellId">Phys cell id</param>
    ''' <param name="freqError">Frequency error</param>
    ''' <returns>boolean true if valid data</returns>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetFreqErrorAndCellId(ByRef cellId As Integer, ByRef freqError As Double) As Boolean
        Dim response As String
        Dim dcs As Dictionary(Of String, Object)
        Dim valid As Boolean = True
        Dim counter As Integer

        response = String.Empty
        Query("fetch:pci?", response)
        ' The query is retried up to three times, 2 s apart, while the reply contains
        ' "statusFrameSyncFailed". After the third retry the last reply is decoded whatever it
        ' says. That is at most four queries and about 6 s of waiting.
        For counter = 1 To 3
            If (InStr(response, "statusFrameSyncFailed") = 0) Then
                Exit For
            Else
                Threading.Thread.Sleep(2000)
                Query("fetch:pci?", response)
            End If
        Next counter

        dcs = Nothing
        ' A decode failure is treated as a reply split over two reads. After 1 s the rest is
        ' read and appended, and the combined text is decoded once more. A second failure
        ' propagates unwrapped.
        Try
            dcs = DecodeJsonString(response)
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
            Dim tempstr As String = String.Empty
            Read(tempstr)
            dcs = DecodeJsonString(response + tempstr)
        End Try

        'Get the data we want, CellId, FrequencyError
        If (dcs.ContainsKey("cellId")) Then
            cellId = CInt(dcs.Item("cellId").ToString)
        Else
            valid = False
        End If
        If (dcs.ContainsKey("frequencyError")) Then
            freqError = CDbl(dcs.Item("frequencyError").ToString)
        Else
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Gets the SSB EVM and power for a particular channel type
    ''' </summary>
    ''' <param name="channelType">The measurement channel ie normal</param>
    ''' <param name="evm">The EVM obtained</param>
    ''' <param name="power">The power obtained</param>
    ''' <returns>boolean true if valid data for the best evmBeam as determined by JSON</returns>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetChannelEvmAndPower(ByVal channelType As String, ByRef evm As Double, ByRef power As Double) As Boolean
        Dim response As String
        Dim dcs As Dictionary(Of String, Object)
        Dim valid As Boolean = True
        Dim bestEvmBeam As Integer
        Dim counter As Integer
        Dim values As Object
        Dim channel As Dictionary(Of String, Object)

        response = String.Empty
        bestEvmBeam = 0
        Query("fetch:ssb?", response)
        ' This uses the same retry and split-reply handling as FiveG_GetFreqErrorAndCellId.
        For counter = 1 To 3
            If (InStr(response, "statusFrameSyncFailed") = 0) Then
                Exit For
            Else
                Threading.Thread.Sleep(2000)
                Query("fetch:ssb?", response)
            End If
        Next counter

        dcs = Nothing
        Try
            dcs = DecodeJsonString(response)
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
            Dim tempstr As String = String.Empty
            Read(tempstr)
            dcs = DecodeJsonString(response + tempstr)
        End Try

        ' bestEvmBeam is a zero-based index into the "values" array. Without it the call
        ' returns False and leaves evm and power unchanged.
        If (dcs.ContainsKey("bestEvmBeam")) Then
            bestEvmBeam = CInt(dcs.Item("bestEvmBeam").ToString)
        Else
            Return False
        End If

        'Get the data we want, an EVM for a specified channel (Type) and Power
        'Which it is, has to be determined by CrossValidation before we get here
        If (dcs.ContainsKey("values")) Then
            ' channelType names a key inside the chosen beam entry. Its object must hold
            ' "rmsEvm" and "power", and each is filled independently.
            values = dcs.Item("values")
            ' This is late-bound indexing into the decoded JSON array. An index past the end
            ' throws; it does not return False.
            channel = values(bestEvmBeam)
            If (channel.ContainsKey(channelType)) Then
                Dim subdcs As Dictionary(Of String, Object)
                subdcs = channel(channelType)
                If (subdcs.ContainsKey("rmsEvm")) Then
                    evm = CDbl(subdcs.Item("rmsEvm").ToString)
                Else
                    valid = False
                End If
                If (subdcs.ContainsKey("power")) Then
                    power = CDbl(subdcs.Item("power").ToString)
                Else
                    valid = False
                End If
            Else
                valid = False
            End If
        Else
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Sets the EIR Power Mode state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FiveG_SetEirPowerModeState(ByVal state As State)
        If state = State.On Then
            Me.Write(":SENSe:EIRPower:STATe 1")
        Else
            Me.Write(":SENSe:EIRPower:STATe 0")
        End If

        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)

        If (state <> Me.FiveG_GetEirPowerModeState()) Then
            Throw New InstrumentException("Failed to set 5G EIR Power Mode state to " + state.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Gets the EIR Power mode state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function FiveG_GetEirPowerModeState() As State

        Dim response As String = String.Empty
        Me.Query(":SENSe:EIRPower:STATe?", response)
        ' The reply is not trimmed here, so only an exact "1" is On and any other text reads
        ' as Off. The Wi-Fi radio getter works the same way.
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

#End Region


#Region " General VSA Wi-Fi "
    ''' <summary>
    ''' Sets the Wi-Fi Radio State.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub WLAN_SetRadioState(ByVal state As State)
        If state = State.On Then
            Me.Write(":SYSTem:COMMunicate:WLAN:STATe 1")
        Else
            Me.Write(":SYSTem:COMMunicate:WLAN:STATe 0")
        End If

        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)

        If (state <> Me.WLAN_GetRadioState()) Then
            Throw New InstrumentException("Failed to set Wi-Fi Radio State to " + state.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Gets the Wi-Fi Radio State.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_GetRadioState() As State

        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:WLAN:STATe?", response)
        If response = "1" Then
            Return State.On
        Else
            Return State.Off
        End If
    End Function

    ''' <summary>
    ''' Gets all available network SSIDs.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_GetWifiNetworks() As String

        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:WLAN:NETWorks?", response)
        Return response
    End Function

    ''' <summary>
    ''' Connects to a configured Wi-Fi network.
    ''' </summary>
    ''' <param name="networkSSID">The SSID of the network to which to connect.</param>
    ''' <param name="networkPassWord">The Passsword of the network to which to connect.</param>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_ConnectToNetwork(ByVal networkSSID As String, ByVal networkPassWord As String) As Boolean

        Dim counter As Integer

        Me.Write(":SYSTem:COMMunicate:WLAN:CONNection " + ControlChars.Quote + networkSSID + ControlChars.Quote + "," + ControlChars.Quote + networkPassWord + ControlChars.Quote)
        'wait 2 second and check if connection is establish.
        Threading.Thread.Sleep(2000)
        ' After a 2 s wait, the status is checked up to 20 times, 2 s apart, so about 42 s
        ' pass before False. Only an exact "CONN" reply counts.
        For counter = 1 To 20
            If (Me.WLAN_GetNetworkConnectionStatus() = True) Then
                Return True
            End If
            Threading.Thread.Sleep(2000)
        Next counter
        Return False

    End Function

    ''' <summary>
    ''' Gets the connection status of current PHY layer.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_GetNetworkConnectionStatus() As Boolean

        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:WLAN:CONNection:STATus?", response)
        If response = "CONN" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gets the SSID of the current Wi-Fi network connection.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_GetActiveNetworkSSID() As String

        Dim response As String = String.Empty
        Me.Query(":SYSTem:COMMunicate:WLAN:CONNection:ACTive?", response)
        Return response
    End Function


    ''' <summary>
    ''' Gets the IP address of the current Wi-Fi network connection.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function WLAN_GetIpAddress() As String
        Dim ipAdd As String = String.Empty
        Dim response As String = String.Empty
        Dim ipAddString() As String
        Dim CommaDelimeters() As String

        Me.Query(":SYSTem:COMMunicate:WLAN:CONFig:CURRent?", response)
        ' The address is the text after the first "ipAddress" up to the next comma, with
        ' colons and quotes removed. The only check is that there are four dot-separated
        ' parts.
        If InStr(response, "ipAddress") > 0 Then
            ipAddString = Split(response, "ipAddress")
            CommaDelimeters = ipAddString(1).Split(",")
            ipAdd = CommaDelimeters(0).Replace(":", "").Replace(ControlChars.Quote, "")
            If (ipAdd.Split(".").Length <> 4) Then
                Throw New InstrumentException("DUT did not return a valid Wi-Fi IP Address, address returned = " + ipAdd)
            End If
        Else
            Throw New InstrumentException("DUT did not return a Wi-Fi IP Address")
        End If

        Return ipAdd
    End Function

    ''' <summary>
    ''' Forget specified Wi-Fi network connection.
    ''' </summary>
    ''' <param name="networkSSID"></param>
    ''' <remarks></remarks>
    Public Overridable Sub WLAN_ForgetNetwork(ByVal networkSSID As String)
        Me.Write(":SYSTem:COMMunicate:WLAN:CONNection:FORGet " + ControlChars.Quote + networkSSID + ControlChars.Quote)
        Threading.Thread.Sleep(Me.LONG_EMPIRICAL_DELAY)
    End Sub

#End Region

    Sub SetVBW(ByVal VBWValue As Decimal, Optional ByVal units As FrequencyUnit = FrequencyUnit.MHz)
        Me.WriteOPC(":SENSe:BANDwidth:VIDeo " + VBWValue.ToString + " " + units.ToString, 60)
    End Sub


    ''' <summary>
    ''' Setting a port sends nothing, and the check below always reports True, so a
    ''' set-then-check sequence passes for any port.
    ''' </summary>
    Public Overrides Sub SetMuxAntennaPort(ByVal port As Integer)
    End Sub
    Public Overrides Function IsMuxAntennaPortSet(port As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' This sends nothing; the requested FFT sweep mode is ignored.
    ''' </summary>
    Public Overrides Sub SetFFTSweepMode(ByVal fftSweepMode As FFTSweepModeEnum)

    End Sub
    Public Overrides Sub SetMarkerCountState(ByVal markerNumber As Integer, ByVal markerState As State)
        If (markerState = State.On) Then
            Me.WriteOPC(":CALCulate:MARKer" + markerNumber.ToString + ":FUNCtion FCOunter", 60)
        Else
            Me.WriteOPC(":CALCulate:MARKer" + markerNumber.ToString + ":FUNCtion OFF", 60)
        End If

    End Sub

    Public Overrides Sub TriggerSweep()
        ' Traces are cleared and the sweep started in one semicolon-joined write, so the clear
        ' always comes before the new sweep.
        Me.Write(":trace:clear:all;" + ":INITiate:IMMediate:all")

    End Sub
    Public Overridable Sub TriggerSweepAndWait()
        Const sCmd As String = ":INITiate:IMMediate;*OPC?"
        Try
            Me.Write(sCmd)
            Threading.Thread.Sleep(5)

            Dim sRes As String = String.Empty
            Me.Read(sRes)

            ' *OPC? answers 1 when the sweep is done. Val gives 0 for an empty or non-numeric
            ' reply, which triggers one retry on a freshly opened session. A second mismatch
            ' throws with the reply text.
            If Val(sRes) <> 1 Then
                CloseSession()
                OpenSession(30000, False, True, True)
                Me.Write(sCmd)
                Threading.Thread.Sleep(5)
                sRes = String.Empty
                Me.Read(sRes)

                If Val(sRes) <> 1 Then
                    Throw New InstrumentException("Failed to send command to instrument! Invalid response received (" & sRes & ").", sCmd)
                End If
            End If
        Catch ex As InstrumentException
            ' InstrumentExceptions, including the one thrown above, pass through unchanged.
            ' Anything else is wrapped with the command text.
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write (Trigger sweep with OPC) command to instrument", sCmd, ex)
        End Try
    End Sub
    Public Overrides Sub SetSweepTime(ByVal sweepTime As Single)
        Dim sweepTimeinSec As Single

        ' The base class receives the value scaled by 1000; for example, 0.05 becomes 50.
        sweepTimeinSec = CSng(sweepTime * 1000.0)
        MyBase.SetSweepTime(sweepTimeinSec)
    End Sub
    Public Overrides Function GetTraceData(ByVal traceNumber As Integer) As String


        Dim fetchTraceData As String = ""
        Dim count As Integer
        Dim byteVal As Byte() = New Byte(7) {}
        Dim traceString As String = ""


        fetchTraceData = ":TRACe:DATA? " & traceNumber

        SendWriteCommand(fetchTraceData)
        ' The trace reply header is read as exactly six bytes: "#", one digit and four length
        ' digits. So "#40812" gives a payload of 812 bytes. This read assumes a four-digit
        ' length.
        SendReadByte(6, byteVal)

        Dim strValue As String = System.Text.Encoding.ASCII.GetString(byteVal)
        count = Convert.ToInt32(strValue.Substring(2))

        byteVal = New Byte(count) {}
        ' The payload is read in a second call using the length from the header. It is decoded
        ' as ASCII, one character per byte.
        SendReadByte(count, byteVal)
        traceString = System.Text.Encoding.ASCII.GetString(byteVal)

        Return traceString
    End Function

    Public Overrides Sub SetExternalTriggerSlope(ByVal slopeType As TriggerSlope, Optional ByVal triggerNum As Integer = 1)
        Dim sCmd As String = ":TRIG:SEQ:SLOPe "
        If slopeType = TriggerSlope.POS Then
            Me.WriteOPC(sCmd + "POS", 60)
        Else
            Me.WriteOPC(sCmd + "NEG", 60)
        End If
    End Sub

    Public Overrides Sub SetTriggerState(ByVal state As State)
        If state = State.On Then
            Me.WriteOPC(":TRIGger:SEQ:HOLD:STAT ON", 60)
        Else
            Me.WriteOPC(":TRIGger:SEQ:HOLD:STAT OFF", 60)
        End If
    End Sub
#Region " General System - Mode Setup (MSIS) "
    Public Overloads Sub VerifyAndSelectMode_OM(ByVal appNumber As ApplicationNumber, ByRef sRetMsg As String, Optional ByVal loopCounter As Integer = 10, Optional ByVal waitTimeInSec As Integer = 60)
        '  Check if Power Viewer tool is running
        '  Verify the required Mode/OM is installed
        '  Select the Mode either Manual >> Mode >> Mode List or using Remote Interface
        Call MyBase.VerifyAndSelectMode_OM(appNumber, sRetMsg, loopCounter, waitTimeInSec)

        ' As in VerifyAndSelectMode, the VSA mode is forced to SPEC after the base selection.
        If Me.GetVSAMode() <> VsaAppMode.SPEC Then
            Me.SetVSAMode(VsaAppMode.SPEC)
        End If

    End Sub
#End Region
    ''' <summary>
    ''' set the state of tracking generator ON/OFF
    ''' </summary>
    ''' <param name="trackGenState"></param>
    ''' <remarks></remarks>
    Public Overridable Sub TG_SetTrackGenState(ByVal trackGenState As State)

        Me.Write(":OUTPut:STATe " & trackGenState.ToString.Substring(1))

        If (trackGenState <> Me.TG_GetTrackGenState) Then
            Throw New InstrumentException("Failed to set TG  state to " + trackGenState.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Query the state of tracking generator ON/OFF
    ''' </summary>
    ''' <returns>The state of Tracking Generator</returns>
    ''' <remarks></remarks>
    Public Overridable Function TG_GetTrackGenState() As State

        Dim response As String = String.Empty
        Me.Query(":OUTPut:STATe?", response)
        If Trim(response) = "1" Then
            Return State.On
        ElseIf Trim(response) = "0" Then
            Return State.Off
        Else
            Throw New InstrumentException("Invalid Tracking Generator state " & response.ToString)
        End If
    End Function

    Public Overridable Sub TG_SetOutPutPower(ByVal outputPower As Double)
        Me.WriteOPC(":SOURce:POWer " + outputPower.ToString, 60)

        ' This compares Doubles for exact equality, so the read-back must parse to the very
        ' value written.
        If outputPower <> Me.TG_GetOutputPower Then
            Throw New InstrumentException("Failed to set Tracking Generator Power to " + outputPower.ToString + " dBm")
        End If
    End Sub
    Public Overridable Function TG_GetOutputPower() As Double
        Dim outputPower As Double = -999
        Me.QueryDouble(":SOURce:POWer?", outputPower)
        Return outputPower
    End Function

End Class
