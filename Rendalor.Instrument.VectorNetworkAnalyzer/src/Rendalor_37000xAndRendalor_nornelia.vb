#Region "Rendalor_37000x"

''' <summary>
''' Driver for the 37000x family. Every setting is sent as a text command through WriteOPC, and
''' every reading comes through QueryOPC.
''' </summary>
<Serializable()> Public Class Rendalor_37000x

    Inherits VectorNetworkAnalyzer_Base

#Region "Declarations"

#Region "Enumerations"

    ''' <summary>
    ''' GetTraceLayout maps the DSP? replies "1", "13", "24", "4", "130" and "240" to these members.
    ''' </summary>
    Enum DisplayLayout
        SingleFrameActive
        SingleFrameOneThree
        SingleFrameTwoFour
        DualFrameOneThree
        DualFrameTwoFour
        QuadFrame
    End Enum

    ''' <summary>
    ''' IF bandwidth list of 37000x.
    ''' </summary>
    ''' <remarks></remarks>
    Enum IFBandwidth
        ''' <summary>
        ''' Each value is the digit appended to "IF" by SetIFBW, so renumbering changes the command
        ''' sent.
        ''' </summary>
        _10Hz = 1
        _100Hz = 2
        _1kHz = 3
        _10kHz = 4
    End Enum

#End Region

#End Region

#Region "Constructor / Destructors"

    ''' <summary>
    ''' Handles connection to the instrument
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <param name="address"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType, ByVal address As String)

        MyBase.New(interfaceType, address)

    End Sub

    Public Sub New(ByVal resourceName As String)

        MyBase.New(resourceName)

    End Sub

#End Region

#Region "Methods"

#Region "Instrument Setup"

#Region "Frequency Setup"

    ''' <summary>
    '''  This method sets the scan start frequency
    ''' </summary>
    ''' <param name="frequency"></param>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal unit As VectorNetworkAnalyzer_Base.FrequencyUnit = VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)

        ' The unit enum name is appended as the suffix: SetStartFreq(40000000) sends "SRT 40000000
        ' Hz".
        WriteOPC("SRT " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

    ''' <summary>
    ''' This method sets the scan stop frequency
    ''' </summary>
    ''' <param name="frequency"></param>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal unit As VectorNetworkAnalyzer_Base.FrequencyUnit = VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)

        WriteOPC("STP " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

    ''' <summary>
    ''' This method sets the frequency span
    ''' </summary>
    ''' <param name="frequency"></param>
    ''' <param name="unit"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal unit As VectorNetworkAnalyzer_Base.FrequencyUnit = VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)

        WriteOPC("SPAN " & frequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString(), 60)

    End Sub

#End Region

#Region "Trace Setup"

    ''' <summary>
    ''' This method sets the trace format for the active trace
    ''' </summary>
    ''' <param name="displayType"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetDisplayFormat(ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType)

        Dim displayCommand As String
        Select Case displayType
            Case VectorNetworkAnalyzer_Base.DisplayType.LogMag
                displayCommand = "MAG"
            Case VectorNetworkAnalyzer_Base.DisplayType.Phase
                displayCommand = "PHA"
            Case VectorNetworkAnalyzer_Base.DisplayType.LinearMagAndPhase
                displayCommand = "MPH"
            Case VectorNetworkAnalyzer_Base.DisplayType.SmithImpedance
                displayCommand = "SMI"
            Case VectorNetworkAnalyzer_Base.DisplayType.SWR
                displayCommand = "SWR"
            Case VectorNetworkAnalyzer_Base.DisplayType.SmithAdmittance
                displayCommand = "ISM"
            Case VectorNetworkAnalyzer_Base.DisplayType.LinearPolar
                displayCommand = "PLR"
            Case VectorNetworkAnalyzer_Base.DisplayType.LogPolar
                displayCommand = "PLG"
            Case VectorNetworkAnalyzer_Base.DisplayType.LinearMag
                displayCommand = "LIN"
            Case VectorNetworkAnalyzer_Base.DisplayType.Real
                displayCommand = "REL"
            Case VectorNetworkAnalyzer_Base.DisplayType.Imaginary
                displayCommand = "IMG"
            Case VectorNetworkAnalyzer_Base.DisplayType.RealAndImaginary
                displayCommand = "RIM"
            Case VectorNetworkAnalyzer_Base.DisplayType.PowerOut
                displayCommand = "POW"
            Case Else
                Throw New InstrumentException("Display type is invalid", New ArgumentException("Display Type: " & Integer.Parse(CInt(displayType)), "displayType"))
        End Select

        WriteOPC(displayCommand, 60)

    End Sub

    ''' <summary>
    ''' This method sets the trace format for the selected trace
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="displayType"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTraceFormat(ByVal traceNumber As Integer, ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType)

        ' The trace must be made active first, because SetDisplayFormat applies to the active
        ' trace.
        SetActiveTrace(traceNumber)

        SetDisplayFormat(displayType)

    End Sub

    ''' <summary>
    ''' This method sets the measurement parameter for the active trace
    ''' </summary>
    ''' <param name="measParam"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMeasurementParameter(ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)

        ' The enum member name is sent as the command text, so renaming a member changes what the
        ' instrument receives.
        WriteOPC(measParam.ToString(), 60)

    End Sub

    ''' <summary>
    ''' This method sets the measurement parameter for the selected trace
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="measParam"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMeasurementParameter(ByVal traceNumber As Integer, ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter)

        ' Activating the trace first is required, since the one-argument overload acts on the
        ' active trace.
        SetActiveTrace(traceNumber)

        SetMeasurementParameter(measParam)

    End Sub

#End Region

#Region "Channel Setup"

    ''' <summary>
    ''' This method sets the active channel (1 or greater)
    ''' </summary>
    ''' <param name="channelNumber"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetActiveChannel(ByVal channelNumber As Integer)

        ' Only channel 1 is accepted. A valid call writes nothing to the instrument.
        If ((channelNumber < 1) Or (channelNumber > 1)) Then Throw New InstrumentException("Active channel is invalid", New ArgumentException("Active Channel: " & Integer.Parse(channelNumber), "channelNumber"))

    End Sub

    ''' <summary>
    ''' This method gets the currently displayed channel number.
    ''' </summary>
    ''' <returns>The channel number (beginning with 1).</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetActiveChannel() As Integer

        Dim activeChannel As Integer
        Dim activeChannelString As String = String.Empty

        Query("CHX?", activeChannelString)
        activeChannel = Integer.Parse(activeChannelString.Trim().Substring(2))

        Return activeChannel

    End Function

#End Region

#Region "Instrument-specific"

    ''' <summary>
    ''' This method sets the IF bandwidth
    ''' </summary>
    ''' <param name="iFBWInHz"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetIFBW(ByVal iFBWInHz As Long)
        Dim iFBWString As String
        ' Only 10, 100, 1000 and 10000 Hz are accepted; any other value throws before anything is
        ' written.
        Select Case iFBWInHz
            Case 10
                iFBWString = "IF1"
            Case 100
                iFBWString = "IF2"
            Case 1000
                iFBWString = "IF3"
            Case 10000
                iFBWString = "IF4"
            Case Else
                Throw New InstrumentException("IF bandwidth is invalid", New ArgumentException("IF BW: " & Integer.Parse(iFBWInHz), "iFBWInHz"))
        End Select

        WriteOPC(iFBWString, 60)
    End Sub

    ''' <summary>
    ''' This method sets the IF bandwidth
    ''' </summary>
    ''' <param name="iFBW"></param>
    ''' <remarks></remarks>
    Public Overloads Sub SetIFBW(ByVal iFBW As IFBandwidth)
        ' The enum values 1 to 4 form the command directly, so _1kHz sends "IF3", the same string
        ' the Long overload sends for 1000.
        WriteOPC("IF" + Convert.ToInt32(iFBW).ToString(), 60)
    End Sub

    ''' <summary>
    ''' This method sets the IF bandwidth
    ''' </summary>
    ''' <param name="iFBW"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetIFBW(ByVal iFBW As VectorNetworkAnalyzer_Base.IFBandwidth)

        ' The base enum is mapped by name, not by numeric value, so the two enums may number their
        ' members differently.
        Select Case iFBW
            Case VectorNetworkAnalyzer_Base.IFBandwidth._10Hz
                SetIFBW(IFBandwidth._10Hz)
            Case VectorNetworkAnalyzer_Base.IFBandwidth._100Hz
                SetIFBW(IFBandwidth._100Hz)
            Case VectorNetworkAnalyzer_Base.IFBandwidth._1kHz
                SetIFBW(IFBandwidth._1kHz)
            Case VectorNetworkAnalyzer_Base.IFBandwidth._10kHz
                SetIFBW(IFBandwidth._10kHz)
            Case Else
                Throw New InstrumentException("IF bandwidth is invalid", New ArgumentException("IF BW: " & iFBW.ToString(), "iFBW"))
        End Select

    End Sub

    ''' <summary>
    ''' This method sets the trace marker X value
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <param name="xValue"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMarkerX(ByVal markerNumber As Integer, ByVal xValue As Decimal)

        ' The marker number is joined to "MK" directly: marker 2 at 1.5 sends "MK2 1.5".
        WriteOPC("MK" & markerNumber.ToString() & " " & xValue.ToString(), 60)

    End Sub

    ''' <summary>
    ''' This method sets the output power level in dBm
    ''' </summary>
    ''' <param name="powerLevel"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetPowerLevel(ByVal powerLevel As Double)

        WriteOPC("PWR " & powerLevel.ToString(), 60)

    End Sub

    ''' <summary>
    ''' This method reads out the output power level in dBm
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPowerLevel() As Double

        Dim powerLevelString As String = String.Empty
        QueryOPC("PWR?", powerLevelString, 20)

        ' Val reads the leading numeric part with "." as decimal separator and yields 0 for
        ' non-numeric text instead of throwing.
        Return Val(powerLevelString)

    End Function

#End Region

#Region "Instrument-specific"

    ''' <summary>
    ''' This method sets the trace layout
    ''' </summary>
    ''' <param name="dispLayout"></param>
    ''' <remarks></remarks>
    Public Sub SetTraceLayout(ByVal dispLayout As Rendalor_37000x.DisplayLayout)

        Dim displayCommand As String
        Select Case dispLayout
            Case DisplayLayout.DualFrameOneThree
                displayCommand = "D13"
            Case DisplayLayout.DualFrameTwoFour
                displayCommand = "D24"
            Case DisplayLayout.QuadFrame
                ' QuadFrame sends the same "D14" that SetTraceCount uses for four traces.
                displayCommand = "D14"
            Case DisplayLayout.SingleFrameActive
                displayCommand = "DSP"
            Case DisplayLayout.SingleFrameOneThree
                displayCommand = "T13"
            Case DisplayLayout.SingleFrameTwoFour
                displayCommand = "T24"
            Case Else
                Throw New InstrumentException("Display layout is invalid", New ArgumentException("Display Layout: " & Integer.Parse(CInt(dispLayout)), "dispLayout"))
        End Select

        WriteOPC(displayCommand, 60)

    End Sub

    ''' <summary>
    ''' This method gets the trace layout
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTraceLayout() As Rendalor_37000x.DisplayLayout

        Dim dispLayoutString As String = String.Empty
        QueryOPC("DSP?", dispLayoutString, 20)

        ' The reply is trimmed before matching; any other text, including empty, throws with the
        ' raw reply.
        Select Case dispLayoutString.Trim()
            Case "1"
                Return DisplayLayout.SingleFrameActive
            Case "13"
                Return DisplayLayout.SingleFrameOneThree
            Case "24"
                Return DisplayLayout.SingleFrameTwoFour
            Case "4"
                Return DisplayLayout.QuadFrame
            Case "130"
                Return DisplayLayout.DualFrameOneThree
            Case "240"
                Return DisplayLayout.DualFrameTwoFour
            Case Else
                Throw New InstrumentException("Query response is invalid", New ArgumentException("Response: " & dispLayoutString, "DisplayLayout"))
        End Select

    End Function

#End Region

#Region "Measurement Correction"

    ''' <summary>
    ''' This method sets the state of RF Correction
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetRFCorrectionState(ByVal state As InstrumentObject.State)

        Dim rFCorrectionStateString As String
        Select Case state
            Case InstrumentObject.State.[On]
                rFCorrectionStateString = "CON"
            Case InstrumentObject.State.Off
                rFCorrectionStateString = "COF"
            Case Else
                Throw New InstrumentException("RF correction state is invalid", New ArgumentException("RF Correction State: " & Integer.Parse(CInt(state)), "state"))
        End Select

        WriteOPC(rFCorrectionStateString, 60)

    End Sub

#End Region

#End Region

#Region "Instrument Action"

#Region "Sweep Setup"

    ''' <summary>
    ''' This method trigger a sweep
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub TriggerSweep()

        ' Both commands go out in one message, so the single completion wait covers the whole
        ' sweep sequence.
        WriteOPC("TRS;WFS", 60)

    End Sub

#End Region

#Region "Calibration"

    ''' <summary>
    ''' This method reads out Log Mag trace values from the instrument, with an input number of points.
    ''' </summary>
    ''' <param name="numOfPoints"></param>
    ''' <param name="logMagValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTraceDataLogMag(ByVal numOfPoints As Integer, ByRef logMagValue As Decimal()) As String

        Dim data As String = String.Empty

        QueryOPC("FMA;OFD", data, 20)

        Dim dataArray() As String = Split(data, ",")

        ' The comma-separated field count must equal numOfPoints exactly, checked before any
        ' parsing, so a short or long reply throws without touching logMagValue.
        If dataArray.Length <> numOfPoints Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        ' Any parse failure is wrapped, and logMagValue is assigned only after every point has
        ' converted.
        Try
            ' The first field carries a block header: "#", one digit n, then n digits, before the
            ' first value. With "#3120-1.25", n is 3, startIndex is 5 and "-1.25" is parsed.
            Dim startIndex = 2 + CInt(Mid(dataArray(0), 2, 1))
            Dim str = Right(dataArray(0), dataArray(0).Length - startIndex)
            Dim amplitude = New List(Of Decimal)
            amplitude.Add(ConvertStringToDecimal(str))

            For i = 1 To numOfPoints - 1
                str = dataArray(i)
                amplitude.Add(ConvertStringToDecimal(str))
            Next

            logMagValue = amplitude.ToArray
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        ' The raw reply is returned unchanged, header included, alongside the parsed values.
        Return data

    End Function

#End Region

#Region "Marker"

    ''' <summary>
    ''' This method engages auto scale function
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub AutoScale()

        WriteOPC("ASC", 60)

    End Sub

    ''' <summary>
    ''' Returns number of points per sweep
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSweepPoint() As Long

        Dim activeMarkerIndex As String = String.Empty
        QueryOPC("ONP", activeMarkerIndex, 20)

        Return (CLng(Val(activeMarkerIndex)))

    End Function

#End Region

#End Region

#Region "Data Handling"

    ''' <summary>
    ''' This method sets the state (On or Off) of calibration correction
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetCalibrationCorrectionState(ByVal state As InstrumentObject.State)

        ' Any state other than On sends COF, whereas SetRFCorrectionState throws for states other
        ' than On and Off.
        If state = InstrumentObject.State.[On] Then
            WriteOPC("CON", 60)
        Else
            WriteOPC("COF", 60)
        End If

    End Sub

    ''' <summary>
    ''' This methods gets the state (On or Off) of Calibration correction
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetCalibrationCorrectionState() As InstrumentObject.State

        Dim response As String = String.Empty

        QueryOPC("CON?", response, 20)

        ' Anything other than "1" after trimming, including an empty reply, reads as Off.
        If response.Trim() = "1" Then
            Return InstrumentObject.State.[On]
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    ''' <summary>
    ''' This method sets the instrument into hold mode.
    ''' </summary>
    ''' <param name="holdMode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetHoldFunction(ByVal holdMode As VectorNetworkAnalyzer_Base.HoldMode)

        If holdMode = VectorNetworkAnalyzer_Base.HoldMode.Continuous_Sweep Then
            WriteOPC("CTN", 60)
        ElseIf (holdMode = VectorNetworkAnalyzer_Base.HoldMode.Hold) Or (holdMode = VectorNetworkAnalyzer_Base.HoldMode.Single_Sweep) Then
            WriteOPC("HLD", 60)
        Else
            Throw New InstrumentException("Hold mode is invalid", New ArgumentException("Hold mode: " & Integer.Parse(CInt(holdMode)), "holdMode"))
        End If

    End Sub

    ''' <summary>
    ''' This method recalls a calibration file
    ''' </summary>
    ''' <param name="calFileName">This may have file path, otherwise automatically use HD</param>
    ''' <remarks></remarks>
    Public Overrides Sub RecallCalibrationFile(ByVal calFileName As String)

        ' Only a name starting with exactly "C:\" is sent as given. Any other name, including
        ' lower-case "c:\" or another drive, is placed under C:\.
        If Left(calFileName, 3) = "C:\" Then
            WriteOPC("RECALL '" & calFileName & "'", 60)
        Else
            WriteOPC("RECALL 'C:\" & calFileName & "'", 60)
        End If

    End Sub

    ''' <summary>
    ''' This method saves a calibration file
    ''' </summary>
    ''' <param name="calFileName">This may have file path, otherwise automatically use HD</param>
    ''' <remarks></remarks>
    Public Overrides Sub SaveCalibrationFile(ByVal calFileName As String)

        ' Same path rule as RecallCalibrationFile, so a file saved and recalled by the same name
        ' resolves to the same place.
        If Left(calFileName, 3) = "C:\" Then
            WriteOPC("SAVE '" & calFileName & "'", 60)
        Else
            WriteOPC("SAVE 'C:\" & calFileName & "'", 60)
        End If

    End Sub

    ''' <summary>
    ''' This method sets the state of Automatic IF Calibration (On or Off)
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetAutoIfCalState(ByVal state As InstrumentObject.State)

        Dim autoIfCalStateString As String
        Select Case state

            Case InstrumentObject.State.[On]
                autoIfCalStateString = "HC1"
            Case InstrumentObject.State.Off
                autoIfCalStateString = "HC0"
            Case Else
                Throw New InstrumentException("Automatic IF Calibration state is invalid", New ArgumentException("Automatic IF Calibration State: " & Integer.Parse(CInt(state)), "state"))

        End Select

        WriteOPC(autoIfCalStateString, 60)

    End Sub

    ''' <summary>
    ''' This method sets the active Trace to the input number
    ''' </summary>
    ''' <param name="trace"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetActiveTrace(ByVal trace As Integer)

        Dim traceString As String
        ' Traces 1 to 4 map to CH1 to CH4; other numbers throw before anything is written.
        Select Case trace
            Case 1
                traceString = "CH1"
            Case 2
                traceString = "CH2"
            Case 3
                traceString = "CH3"
            Case 4
                traceString = "CH4"
            Case Else
                Throw New InstrumentException("Trace number is invalid", New ArgumentException("Trace: " & Integer.Parse(trace), "trace"))

        End Select

        WriteOPC(traceString, 60)

    End Sub

    ''' <summary>
    ''' Set the trace count
    ''' </summary>
    ''' <param name="count"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTraceCount(ByVal count As Integer)

        Dim traceCountString As String
        ' Only 1, 2 and 4 traces are accepted; 3 throws.
        Select Case count
            Case 1
                traceCountString = "DSP"
            Case 2
                traceCountString = "D12"
            Case 4
                traceCountString = "D14"
            Case Else
                Throw New InstrumentException("Trace count is invalid", New ArgumentException("Count: " & Integer.Parse(count), "trace"))

        End Select

        WriteOPC(traceCountString, 60)

    End Sub

    ''' <summary>
    ''' Sets CW sweep Point.  VNA requires number of CW points and multiplying factor of X1.
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <param name="cwPoints"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetCwSweepPoint(channel As Integer, cwPoints As Long)

        ' The range 1 to 1601 is checked before writing. 401 points sends "CWP 401 XX1".
        If cwPoints < 1 Or cwPoints > 1601 Then Throw New InstrumentException("Number of points is invalid.  Must be 1 to 1601.", New ArgumentException("Number of points: " & Integer.Parse(cwPoints), "points"))

        WriteOPC(String.Format("CWP {0} XX1", cwPoints), 60)

    End Sub
    ''' <summary>
    ''' Sets CW sweep mode to Swept CW mode
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetCwSweepModeState(channel As Integer, state As InstrumentObject.State)

        Dim str As String = String.Empty
        Select Case state
            Case InstrumentObject.State.[On]
                str = "CWON"
            Case InstrumentObject.State.Off
                str = "SWP"
        End Select

        WriteOPC(str, 60)

    End Sub

    ''' <summary>
    ''' Sets Average ON/OFF
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetAverageState(state As InstrumentObject.State)

        Dim str As String = String.Empty
        Select Case state
            Case InstrumentObject.State.[On]
                str = "AON"
            Case InstrumentObject.State.Off
                str = "AOF"
        End Select

        WriteOPC(str, 60)

    End Sub

    ''' <summary>
    ''' Set trace scale per div.  VNA requires scale value and multiplying factor of X1.
    ''' </summary>
    ''' <param name="yValue"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTracePerDivScale(yValue As Single)

        ' The value is formatted with String.Format, so 10 sends "SCL 10 XX1".
        WriteOPC(String.Format("SCL {0} XX1", yValue), 60)

    End Sub

    ''' <summary>
    ''' Set trace reference position.  Value must be an integer.  VNA requires trace number and multiplying factor of X1.
    ''' </summary>
    ''' <param name="yValue"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTraceReferencePosition(yValue As Integer)

        ' An integer position of 3 sends "REF 3 XX1".
        WriteOPC(String.Format("REF {0} XX1", yValue), 60)

    End Sub

    ''' <summary>
    ''' Set trace reference level.  Value must be an integer.  VNA requires trace number and multiplying factor of X1.
    ''' </summary>
    ''' <param name="yValue"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTraceReferenceLevel(yValue As Integer)

        ' An integer level of -20 sends "OFF -20 XX1".
        WriteOPC(String.Format("OFF {0} XX1", yValue), 60)

    End Sub


    ''' <summary>
    ''' Order matters: real/imaginary format and the parameter are set before FDH2 and the query,
    ''' and FDH0 is sent before the reply is parsed.
    ''' </summary>
    Public Overridable Sub GetSourceMatch(ByVal sParameter As VectorNetworkAnalyzer_Base.MeasurementParameter, ByRef gammaReal As Double, ByRef gammaImag As Double)

        WriteOPC("RIM", 60)
        WriteOPC(sParameter.ToString(), 60)
        WriteOPC("FDH2", 60)

        Dim gamma As String = String.Empty
        QueryOPC("FMA;OC2", gamma, 20)

        WriteOPC("FDH0", 60)

        ' Only the first two comma fields are used, converted implicitly to Double. A reply with
        ' fewer than two fields throws after FDH0 has already been sent.
        gammaReal = gamma.Split(","c)(0)
        gammaImag = gamma.Split(","c)(1)

    End Sub

    ''' <summary>
    ''' Unlike GetSourceMatch, the parameter is selected before RIM, the query is "FMA;OFD", and the
    ''' display is left in Smith impedance (SMI) afterwards.
    ''' </summary>
    Public Overridable Sub GetLoadMatch(ByVal sParameter As VectorNetworkAnalyzer_Base.MeasurementParameter, ByRef gammaReal As Double, ByRef gammaImag As Double)

        WriteOPC(sParameter.ToString(), 60)
        WriteOPC("RIM", 60)
        WriteOPC("FDH2", 60)

        Dim gamma As String = String.Empty
        QueryOPC("FMA;OFD", gamma, 20)

        WriteOPC("FDH0", 60)
        WriteOPC("SMI", 60)

        gammaReal = gamma.Split(","c)(0)
        gammaImag = gamma.Split(","c)(1)

    End Sub


#End Region

#End Region

End Class

#End Region

#Region "Rendalor_ParameterAnalyzer_nornelia"

''' <summary>
''' Driver for the nornelia family. It keeps a separate InstrumentDrivers.nornelia object next to the
''' base session, created in OpenSession.
''' </summary>
<Serializable()> Public Class Rendalor_nornelia
    Inherits VectorNetworkAnalyzer_Base

#Region "Declarations"


#Region "Constants"

    Private Const MAV_BIT As Integer = 16
    Private Const OPC_BIT As Integer = 1

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Stays Nothing until OpenSession succeeds, so callers of the nornelia property must open the
    ''' session first.
    ''' </summary>
    Private _nornelia As InstrumentDrivers.nornelia

    Public ReadOnly Property nornelia() As InstrumentDrivers.nornelia
        Get
            Return _nornelia
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Creates new instance of class Rendalor_au464.
    ''' </summary>
    ''' <param name="interfaceType">GPIB, TCPIP, USB, Serial.</param>
    ''' <param name="address">GPIB/USB address or IP address for device to be controlled.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType, ByVal address As String)

        MyBase.New(interfaceType, address)

    End Sub

    ''' <summary>
    ''' Creates new instance of class Rendalor_au464.
    ''' </summary>
    ''' <param name="resourceName">Name of the resource to be opened.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)

        MyBase.New(resourceName)

    End Sub

#End Region

#Region "Methods"

#Region "Instrument Setup/Status"

    ''' <summary>
    ''' Open session with Rendalor nornelia
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, _
                                     Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        Try
            MyBase.OpenSession(60000, False, True, True)

            ' The driver object is opened on a resource name built from the same interface type
            ' and address as the base session.
            Dim resourceName As String = ConstructResourceName(InterfaceType, Address)
            _nornelia = New InstrumentDrivers.nornelia(resourceName, queryDeviceIDN, False)

        Catch ex As System.Exception
            Dim errMsg As String = String.Empty

            errMsg = " - Check " & InterfaceType.ToString() & " connection at address " & Address

            Throw New InstrumentException("Failed to open session" & errMsg, "OpenSession", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Close session with the Rendalor nornelia
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CloseSession()

        ' The base session is closed first; the driver object is disposed only if OpenSession
        ' created it.
        MyBase.CloseSession()

        If Not IsNothing(_nornelia) Then
            _nornelia.Dispose()
        End If

    End Sub

#End Region

#End Region

End Class
#End Region
