' Runs frequency and trigger verification tests on a network analyzer under test (the DUT), using
' a function generator, a frequency counter or a spectrum analyzer as reference instruments. Each
' test opens and resets its instruments, builds a known DUT setup, measures, and stores a
' pass/fail result with SaveResultsIntoDatabase while moving ProgressBar. Single-pass tests run in
' one function. The others hand their own method name to MultipleMeasurements and are split into
' _Initialize, _Iterate and _Terminate functions, which pass open instruments and captured trace
' data to each other through the args list by position. Spec values come from GetSpecsRow, mostly
' a comma-separated Stimulas field read by index, plus test-point rows from adapter.GetTestPoints.
' Error paths close the instruments and return TestTerminated on thread abort or RunTimeException
' on most other exceptions.
Imports Rendalor.Instrument.VectorNetworkAnalyzer
Imports Rendalor.Instrument.VectorNetworkAnalyzer.VectorNetworkAnalyzerFactory
Imports Rendalor.Instrument.SpectrumAnalyzer.SpectrumAnalyzerFactory
Imports Rendalor.Instrument.FrequencyCounter
Imports Rendalor.Instrument.FrequencyCounter.FrequencyCounterFactory
Imports Rendalor.Instrument.WaveformGenerator
Imports Rendalor.Instrument.WaveformGenerator.WaveformGenerator_Base
Imports System.Threading
Imports Rendalor.Instrument
Imports Rendalor.Instrument.FrequencyCounter.FrequencyCounter_Base
Imports Rendalor.Instrument.VectorNetworkAnalyzer.VectorNetworkAnalyzer_Base
Imports Rendalor.Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x
Imports Rendalor.Instrument.WaveformGenerator.WaveformGeneratorFactory
Imports Rendalor.TestLibrary.Common.GenericTestClass
Imports Rendalor.Instrument.SpectrumAnalyzer.SpectrumAnalyzer_Base
Imports Rendalor.Instrument.SpectrumAnalyzer
Imports Rendalor.Instrument.SpectrumAnalyzer.Rendalor_HandHeld_SH
Imports Rendalor.TestLibrary.Common

Partial Friend Class Verification
    Inherits Common

    ''' <summary>
    ''' Test IDs passed to the constructor. The base constructor receives the same array, and the
    ''' field keeps this class's own reference to it.
    ''' </summary>
    Private ReadOnly m_selectedTestID() As Long
    ''' <summary>
    ''' Database adapter passed to the constructor and also handed to the base class. The test
    ''' methods below read test points through the inherited adapter member rather than through this
    ''' field.
    ''' </summary>
    Private ReadOnly m_databaseAdapter As Rendalor.DatabaseLibrary.Adapter
    ''' <summary>
    ''' Pipe name passed to the constructor, stored alongside the same value given to the base
    ''' class.
    ''' </summary>
    Private ReadOnly m_pipeName As String

    ' Constructor 
    Public Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As Rendalor.DatabaseLibrary.Adapter, ByVal pipeName As String)
        MyBase.New(selectedTestID, databaseAdapter, pipeName)           ' !!!!!! DO NOT REMOVE THIS LINE !!!!!!!!

        ' The base constructor runs first with the same three arguments. These ReadOnly fields can
        ' only be assigned here, in the constructor.
        m_selectedTestID = selectedTestID
        m_databaseAdapter = databaseAdapter
        m_pipeName = pipeName
    End Sub

    ' Dispose
    Protected Overrides Sub Dispose(ByVal isDisposing As Boolean)
        ' Ensure the base class Dispose method is called.
        MyBase.Dispose(isDisposing)					' DO NOT REMOVE THIS LINE !!!!!!!

        ' Dispose does no cleanup of its own beyond the base call. Instruments are closed by each
        ' test's catch and Finally blocks instead.
        Return
    End Sub

#Region " External 10MHz OK "

    ''' <summary>
    ''' Single-pass check of the DUT external trigger input, in three stages. The DUT must sweep on
    ''' internal trigger. It must stop sweeping once switched to external trigger with no signal. It
    ''' must sweep again when the generator's SYNC output supplies a 1 Hz trigger, and only that
    ''' last reading decides Pass or Fail. Stimulus fields by index: 0 points, 1 Y scale, 2
    ''' reference level, 3 reference position, 4 IFBW, 5 generator frequency in MHz, 6 generator
    ''' amplitude.
    ''' </summary>
    Public Function ExtTriggerTest() As Integer
        ' Stays ErrorCode until the final sweep check sets Success or Failure. Exception paths
        ' return their own codes instead of this value.
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim fgen As IWaveformGenerator = Nothing
        Dim dutModel As VectorNetworkAnalyzerFactory.ModelNumber

        Try
            ProgressBar = 1
            ' A Nothing row is turned into an exception, so the test ends through the general
            ' catch with the message reported and RunTimeException returned.
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            ' Stimulas is one comma-separated string read by position. Fewer than seven fields
            ' raises IndexOutOfRangeException, and a non-numeric field raises FormatException. The
            ' general catch reports both.
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specNoPoints As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                     'NoPoints
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(1).Trim())                       'Y-Scale
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(2).Trim())                     'Ref Level
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(3).Trim())                      'Ref Pos
            Dim specIFBW As Int64 = Convert.ToInt64(specStimulusValues(4).Trim())                  'IFBW
            Dim specExtRefFreq As Decimal = Convert.ToDecimal(specStimulusValues(5).Trim())                    'Ext Ref Frequency 
            Dim specExtRefAmpl As Double = Convert.ToDouble(specStimulusValues(6).Trim())                    'Ext Ref Level 
            ProgressBar += 3
            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim specStartFreq As Decimal = Convert.ToDecimal(specRow("StartFreq"))                      'Start Freq
            ' Enum.Parse is called with ignoreCase True, so unit text such as "mhz" or "MHz" both
            ' parse. ConvertToHertz then scales the number to hertz for the start/stop helper
            ' further down.
            Dim specStartFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StartFreqUnits")), True)            'Start Freq Units
            Dim specStartFreqInHertz As Decimal = ConvertToHertz(specStartFreq, specStartFreqUnit)
            Dim specStopFreq As Decimal = Convert.ToDecimal(specRow("StopFreq"))                      'Stop Freq
            Dim specStopFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StopFreqUnits")), True)           'Stop Freq UNits
            Dim specStopFreqInHertz As Decimal = ConvertToHertz(specStopFreq, specStopFreqUnit)

            ' Takes the first waveform generator from the asset list. Its session stays open until
            ' the Finally block closes it, whatever path the test takes.
            fgen = GetWaveformGenerators(assets, 1)(0)
            ReportActivity("Opening Function Generator session...")
            fgen.OpenSession(60000, False, True)
            ReportActivity("Resetting Function Generator...")
            Call fgen.Reset()
            ProgressBar += 5
            ReportActivity("Setting up Function Generator for " & specExtRefFreq & " MHz Sine wave...")
            ' The generator is set to the spec frequency and amplitude, but its main output is
            ' switched off straight after and never turned on in this test. The trigger pulses
            ' come only from the SYNC output.
            fgen.SetOutputVpp(0, specExtRefFreq, FrequencyUnit.MHz, specExtRefAmpl)
            ReportActivity("Turning OFF Function Generator Output initially...")
            fgen.SetOutputState(InstrumentObject.State.OFF)
            ReportActivity("Turning OFF Function Generator SYNC Output initially...")
            fgen.SetSyncState(InstrumentObject.State.OFF)
            ' A Cancel reply is turned into an exception. The general catch therefore reports it,
            ' and the test returns RunTimeException rather than TestTerminated.
            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get Test prompt' from Database")
            End If
            ProgressBar += 3

            ' IsModelNumberValid fills dutModel from the model number with its revision stripped.
            ' DirectCast throws InvalidCastException if the factory returns an analyzer of another
            ' type. An unknown model aborts before any DUT session is opened.
            If VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), dutModel) Then
                vna = DirectCast(VectorNetworkAnalyzerFactory.Create(dutModel, devInfo.InterfaceType, devInfo.InterfaceAddress), Rendalor_MS46000x)
            Else
                Throw New Exception("Model Number is not valid: " & devInfo.ModelNumber)
            End If

            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            ' Preset starts from the instrument default, so every setting below is applied to a
            ' known state rather than to whatever the previous test left behind.
            vna.Preset()

            ReportActivity("Turning off High Isolation Mode...")
            ' High isolation and phase compensation are switched off explicitly, the same two
            ' steps every factory-created DUT setup in this class begins with.
            vna.SetHighIsolationState(InstrumentObject.State.OFF)

            ReportActivity("Turning off Phase Compensation...")
            vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF)
            ProgressBar += 3

            ReportActivity("Setting DUT Sweep type to Linear ...")
            ' The steps from here to averaging build channel 1 with one trace in a single-pane
            ' layout, log magnitude, no smoothing and no averaging. Later calls address only
            ' channel 1, trace 1, so these indices must stay in step with that setup.
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Setting DUT to Single channel display layout and making it Active...")
            vna.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)
            vna.SetActiveChannel(1)
            ProgressBar += 3

            ReportActivity("Setting DUT Trace count to 1 ...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting DUT Trace Display format to one trace display and make it active...")
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)

            vna.SetActiveTrace(1, 1)

            ReportActivity("Setting DUT to Log Magnitude measurement mode...")
            vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting Parameter type to " & specSParam & "...")
            ' Enum.Parse is case-sensitive here (no ignoreCase argument). The SParameter column
            ' must match a member name exactly, as in "S11", or ArgumentException aborts the test.
            vna.SetMeasurementParameter(1, 1, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), specSParam))

            ReportActivity("Setting DUT Y Scale to " & specYScale.ToString(locale) & " dB...")
            ' Y scale, reference level and reference position all target channel 1, trace 1, the
            ' only trace set up above.
            vna.SetTracePerDivScale(1, 1, specYScale)

            ReportActivity("Setting DUT Reference Level to " & specRefLevel.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(1, 1, specRefLevel)

            ReportActivity("Setting DUT Reference Position to " & specRefPos.ToString() & " dB...")
            vna.SetTraceReferencePosition(1, 1, specRefPos)

            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString() & " Hz...")
            vna.SetIFBW(1, specIFBW)

            ReportActivity("Setting Start frequency to " & specStartFreq & " " & specRow("StartFreqUnits").ToString() & " and Stop Frequency to " & specStopFreq & " " & specRow("StopFreqUnits").ToString() & "...")
            ' The helper reports failure by returning False rather than throwing. The False result
            ' is converted to an ArgumentException here so the general catch ends the test.
            If SetShocklineStartStopFrequencies(vna, 1, specStartFreqInHertz, specStopFreqInHertz) = False Then
                Throw New ArgumentException("Could not set start/stop frequencies. Values may be invalid")
            End If

            ReportActivity("Setting No of datapoints to " & specNoPoints & "...")
            ' The point count is set after the frequency range, so the requested number of points
            ' spans the range just applied.
            vna.SetSweepPoint(1, specNoPoints)

            ReportActivity("Setting DUT to continuous sweep mode...")
            ' Continuous sweep on internal trigger is the baseline the first IsDutSweeping check
            ' relies on.
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous)

            ReportActivity("Turning ON Marker 1...")
            vna.SetMarkerState(1, 1, InstrumentObject.State.ON)

            ReportActivity("Measuring Trace Peaks with Internal Trigger mode to confirm DUT is sweeping...")
            ' First stage, with channel 1, trace 1 and a value of 1000. A False result means the
            ' DUT does not sweep even on internal trigger, so the external-trigger stages would
            ' prove nothing, and the test aborts.
            If IsDutSweeping(vna, 1, 1, 1000) = False Then
                Throw New InstrumentException("The DUT is not sweeping. Incorrect DUT state.")
            End If

            ReportActivity("Setting DUT to External Trigger...")
            vna.SetTriggerSource(Rendalor_MS46000x.TriggerSource.EXT)

            ' Only an INT read-back fails this check. Any other source the DUT reports is accepted
            ' as the external setting.
            If vna.GetTriggerSource = Rendalor_MS46000x.TriggerSource.INT Then
                Throw New InstrumentException("Failed to switch DUT Trigger Source to External")
            End If

            ReportActivity("Measuring Trace Peaks with External Trigger mode, with no Trigger signal...")
            ' Second stage, the inverse check. With the external source selected and SYNC still
            ' off, a True result means the DUT sweeps without waiting for a trigger, so the test
            ' aborts.
            If IsDutSweeping(vna, 1, 1, 1000) = True Then
                Throw New InstrumentException("The DUT is still sweeping with no Trigger input. Incorrect DUT state.")
            End If

            ReportActivity("Setting Function Generator frequency to 1 Hz...")
            ' The SYNC pulse rate follows the generator frequency. It is set to 1 Hz before SYNC
            ' is turned on, so the first pulses the DUT sees already arrive once per second.
            fgen.SetFreq(1, FrequencyUnit.Hz)

            ReportActivity("Turning ON Function Generator SYNC Output...")
            fgen.SetSyncState(InstrumentObject.State.ON)

            ReportActivity("Measuring Trace Peaks with External Trigger mode, with a Trigger signal...")
            ' Third stage, with a value of 2000 instead of 1000. This reading alone is the test
            ' result: True means the DUT sweeps when externally triggered, giving Pass.
            Dim results As Boolean = IsDutSweeping(vna, 1, 1, 2000)

            ReportActivity("Resetting DUT to default setup...")
            ' The DUT is preset again before the result is saved, so it leaves this test on
            ' default settings, including internal trigger.
            vna.Preset()

            Dim strTestResult As String = String.Empty
            If results = True Then
                resultCode = ReturnCode.Success
                strTestResult = "Pass"
            Else
                resultCode = ReturnCode.Failure
                strTestResult = "Fail"
            End If

            ProgressBar = 95
            ' The ReturnCode is passed both as a Boolean and as a Double, with "Pass" or "Fail" as
            ' the readable text.
            Call SaveResultsIntoDatabase(CBool(resultCode), CDbl(resultCode), strTestResult)

            Return resultCode

        Catch ex As ThreadAbortException
            ' handle test being terminated here...

            Return ReturnCode.TestTerminated

        Catch exc As Exception
            ReportError(exc.Message)			' Insert Error message into Test Report
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ' Finally runs on every exit, including after the Return statements above. The
            ' generator output is switched off only while its session is still open, then the
            ' session is closed.
            If Not fgen Is Nothing Then
                If fgen.IsSessionOpen Then
                    fgen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fgen.CloseSession()
                'Dispose of the instrument class 
                fgen = Nothing
            End If

            ' This call is also reached when vna was never created, for example when the model
            ' check or the generator setup failed first.
            Call TurnOffVnaAndClose(vna)

            ProgressBar = 100
        End Try
    End Function

#End Region

#Region " External 10MHz OUT Trig Modes "

    ''' <summary>
    ''' Operator-judged test of the trigger output. The DUT goes through a sequence of stages:
    ''' internal trigger; external trigger with one trace, then two, then four traces when the
    ''' analyzer has more than two ports; trigger signal off; trigger signal on again; and back to
    ''' internal trigger. At each stage the operator confirms what the indicator LED and the sweep
    ''' do. Yes continues to the next stage. No skips every remaining stage, so the test fails.
    ''' Cancel throws and returns TestTerminated. Stimulus fields: 0 points, 1 IFBW, 2 generator
    ''' frequency in hertz.
    ''' </summary>
    Public Function ExtTriggerOutTest() As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim fgen As IWaveformGenerator = Nothing

        Try
            ProgressBar = 1
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,TestDescription,MeasurementDescription,Stimulas,SParameter")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specNoPoints As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                       ' No of datapoints
            Dim specIFBW As Int64 = Convert.ToInt64(specStimulusValues(1).Trim())                  ' IF BW
            ' Unlike ExtTriggerTest, this frequency is applied in hertz (see the FrequencyUnit.Hz
            ' call below), not MHz.
            Dim specExtRefFreq As Decimal = Convert.ToDecimal(specStimulusValues(2).Trim())                    'Ext Ref Frequency 
            ProgressBar += 3

            fgen = GetWaveformGenerators(assets, 1)(0)
            ReportActivity("Opening Function Generator session...")
            fgen.OpenSession(60000, False, True)
            ReportActivity("Resetting Function Generator...")
            Call fgen.Reset()
            ProgressBar += 5
            ReportActivity("Setting up Function Generator for " & specExtRefFreq & " Hz Sine wave...")
            ' Fixed amplitude of 1 in this call. The main output is switched off immediately and
            ' stays off, so only the SYNC line is used as trigger.
            fgen.SetOutputVpp(0, specExtRefFreq, FrequencyUnit.Hz, 1)
            ReportActivity("Turning OFF Function Generator output initially...")
            fgen.SetOutputState(InstrumentObject.State.off)
            ReportActivity("Turning OFF Function Generator SYNC output initially...")
            fgen.SetSyncState(InstrumentObject.State.off)
            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get test prompt user instructions from Database")
            End If
            ProgressBar += 3

            ' Built directly from the interface type and address, without the model-number factory
            ' check used by ExtTriggerTest. Whatever answers at that address is driven as this
            ' analyzer type.
            vna = New Rendalor_MS46000x(devInfo.InterfaceType, devInfo.InterfaceAddress)

            ReportActivity("Opening DUT session...")
            vna.OpenSession(10000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()

            ReportActivity("Setting DUT trace display format 4-Rows & 4-Columns trace-1 active...")
            ' The four-by-four layout leaves room for the up to four traces added in later stages.
            ' Only trace 1 exists at this point and is made active.
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R4C4)
            vna.SetActiveTrace(1, 1)
            ProgressBar += 3

            ReportActivity("Setting DUT trace count to 1...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting trace-1 response type to S11...")
            ' Trace 1 always measures S11, fixed in code rather than read from the spec. Each
            ' later stage adds the next port's reflection trace.
            vna.SetMeasurementParameter(1, 1, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), "S11"))

            ReportActivity("Setting No of data points to " & specNoPoints & "...")
            vna.SetSweepPoint(1, specNoPoints)
            Thread.Sleep(2000)
            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString() & " Hz...")
            ' IFBW goes through the shared SetDUTIFBW helper here rather than a direct SetIFBW
            ' call, after a two-second pause following the point change.
            SetDUTIFBW(vna, specIFBW)
            ' Holds the operator's latest answer. Each stage below runs only when the previous
            ' answer was Yes, and writes its own answer back here.
            Dim iRetValue As MsgBoxResult = MsgBoxResult.No

            ' Stage one, internal trigger: the operator confirms continuous sweeping with the
            ' indicator lit steadily. DefaultButton1 makes Yes the default button of the
            ' Yes/No/Cancel prompt.
            iRetValue = ShowExecMessage("DUT Trigger state = Internal" & Environment.NewLine & Environment.NewLine _
                 & "Observe Port-1 active and Trace-1 sweeping continuously." & Environment.NewLine & Environment.NewLine _
                 & "T4617-LED should be illuminated and never flash off", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
            ProgressBar += 5

            ' Cancel becomes OperationCanceledException, which its own catch turns into
            ' TestTerminated without reporting an error. No simply falls through with iRetValue
            ' still No.
            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test...")
            ElseIf iRetValue = MsgBoxResult.Yes Then        ' if Yes then Continue

                ReportActivity("Setting Function Generator frequency to 1 Hz...")
                ' SYNC pulses at 1 Hz are started before the DUT switches to external trigger, so
                ' a trigger source is already present when the switch happens.
                fgen.SetFreq(1, FrequencyUnit.Hz)

                ReportActivity("Turning ON Function Generator SYNC output...")
                fgen.SetSyncState(InstrumentObject.State.ON)

                ReportActivity("Setting DUT to external trigger...")
                vna.SetTriggerSource(Rendalor_MS46000x.TriggerSource.EXT)

                ' Strict read-back: any source other than EXT fails. ExtTriggerTest, by contrast,
                ' rejects only INT.
                If vna.GetTriggerSource <> Rendalor_MS46000x.TriggerSource.EXT Then
                    Throw New InstrumentException("Failed to switch DUT trigger source to external")
                End If

                iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "Check single measurement response: S11 at Port-1" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Observe Port-1 active and Trace-1 sweeping. Verify during sweep T4617-LED should be illuminated" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Verify at end of sweep T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts", _
                            MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
            End If
            ProgressBar += 5

            ' The same pattern repeats for every later stage: Cancel throws, Yes runs the stage,
            ' and No skips the stage while leaving iRetValue at No, so all following Yes branches
            ' are skipped too.
            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test...")
            ElseIf iRetValue = MsgBoxResult.Yes Then        ' if Yes then Continue
                ReportActivity("Setting DUT trace count to 2 ...")
                ' Traces are added one at a time. Raising the count to 2 and assigning S22 makes
                ' the sweep cover port 1 then port 2, which the next prompt asks the operator to
                ' observe.
                vna.SetTraceCount(1, 2)

                ReportActivity("Setting trace-2 response type to S22...")
                vna.SetMeasurementParameter(1, 2, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), "S22"))

                iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "Check two measurement responses: S11 at Port-1 & S22 at Port-2" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Observe Port-1 active and Trace-1 sweeping, followed by Port-2 active and Trace-2 sweeping" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Verify during both trace sweeps T4617-LED should be illuminated" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Verify at end of sweep on Port-2 T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts at Port-1 active", _
                            MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
            End If
            ProgressBar += 5
            ' Read once after the two-trace stage. Values above 2 enable the three- and four-trace
            ' stages and select the four-port wording in later prompts.
            Dim portsCount As Integer = vna.GetPortCount()

            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test...")
            ElseIf iRetValue = MsgBoxResult.Yes AndAlso portsCount > 2 Then        ' if Yes then Continue
                ReportActivity("Setting DUT trace count to 3 ...")
                vna.SetTraceCount(1, 3)

                ReportActivity("Setting trace-3 response type to S33...")
                vna.SetMeasurementParameter(1, 3, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), "S33"))

                iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "Check three measurement responses: S11 at Port-1, S22 at Port-2 & S33 at Port-3" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Observe Port-1 active and Trace-1 sweeping, followed by Port-2 active and Trace-2 sweeping, followed by Port-3 active and Trace-3 sweeping" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Verify during all trace sweeps T4617-LED should be illuminated" _
                            & Environment.NewLine & Environment.NewLine _
                            & "Verify at end of sweep on Port-3 T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts at Port-1 active", _
                            MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                ProgressBar += 5
                ' The four-trace stage sits inside the three-trace block. Any analyzer with more
                ' than two ports is taken through trace 4 and port 4 whenever the operator answers
                ' Yes.
                If iRetValue = MsgBoxResult.Cancel Then
                    Throw New OperationCanceledException("User voluntarily canceled test... ")
                ElseIf iRetValue = MsgBoxResult.Yes Then         ' if Yes then Continue
                    ReportActivity("Setting DUT Trace count to 4 ...")
                    vna.SetTraceCount(1, 4)
                    ReportActivity("Setting Trace-4 response type to S44...")
                    vna.SetMeasurementParameter(1, 4, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), "S44"))
                    iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "Check four measurement responses: S11 at Port-1, S22 at Port-2, S33 at Port-3 & S44 at Port-4" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Observe Port-1 active and Trace-1 sweeping, followed by Port-2 active and Trace-2 sweeping, followed by Port-3 active and Trace-3 sweeping, followed by Port-4 active and Trace-4 sweeping" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify during all trace sweeps T4617-LED should be illuminated" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify at end of sweep on Port-4 T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts at Port-1 active", _
                                MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)

                    ProgressBar += 5
                End If
            End If

            ' Trigger-off stage: SYNC is stopped so no more pulses arrive, and the operator checks
            ' that the sweep halts at the end of the last trace.
            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test...")
            ElseIf iRetValue = MsgBoxResult.Yes Then        ' if Yes then Continue

                ReportActivity("Turning OFF Function Generator SYNC output...")
                fgen.SetSyncState(InstrumentObject.State.OFF)

                ' The port count only chooses which trace and port the prompt names as the place
                ' where the sweep stops.
                If portsCount > 2 Then
                    iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "With trigger signal set to 'OFF'" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify sweep stops at end of Trace-4 sweep, Port-4 remains active and T4617-LED remains 'OFF'", _
                                MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                    ProgressBar += 5
                Else
                    iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "With trigger signal set to 'OFF'" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify sweep stops at end of Trace-2 sweep, Port-2 remains active and T4617-LED remains 'OFF'", _
                                MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                    ProgressBar += 15
                End If
            End If
            ' Trigger-on stage: SYNC is restarted and the operator checks that the triggered sweep
            ' cycle resumes as before.
            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test...")
            ElseIf iRetValue = MsgBoxResult.Yes Then        ' if Yes then Continue

                ReportActivity("Turning ON Function Generator SYNC Output...")
                fgen.SetSyncState(InstrumentObject.State.ON)

                If portsCount > 2 Then
                    iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "With trigger signal set to 'ON'" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify sweep resumes and again..." _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify during all trace sweeps T4617-LED should be illuminated" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify at end of sweep on Port-4 T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts at Port-1 active", _
                                MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                    ProgressBar += 5
                Else
                    iRetValue = ShowExecMessage("DUT Trigger state = External," & Environment.NewLine & Environment.NewLine & "With trigger signal set to 'ON'" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify sweep resumes and again..." _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify during all trace sweeps T4617-LED should be illuminated" _
                                & Environment.NewLine & Environment.NewLine _
                                & "Verify at end of sweep on Port-2 T4617-LED momentarily flashes 'OFF' then back 'ON' and sweep restarts at Port-1 active", _
                                MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                    ProgressBar += 15
                End If
            End If


            ' The DUT is put back on internal trigger before the last answer is checked. It is
            ' therefore restored even when that answer was No, and also before a Cancel is turned
            ' into an exception.
            ReportActivity("Restore setting DUT to Internal Trigger...")
            vna.SetTriggerSource(Rendalor_MS46000x.TriggerSource.INT)

            If iRetValue = MsgBoxResult.Cancel Then
                Throw New OperationCanceledException("User voluntarily canceled test... =")
            ElseIf iRetValue = MsgBoxResult.Yes Then        ' if Yes then Continue

                ' The read-back runs only on the Yes path. After a No, the switch to internal
                ' trigger is made but not verified.
                If vna.GetTriggerSource <> Rendalor_MS46000x.TriggerSource.INT Then
                    Throw New InstrumentException("Failed to switch DUT Trigger Source to Internal")
                End If
                If portsCount > 2 Then
                    iRetValue = ShowExecMessage("DUT Trigger state = Internal," & Environment.NewLine & Environment.NewLine & "Observe continuous sweep from Port-1 to Port-4" _
                                & Environment.NewLine & Environment.NewLine _
                                & "T4617-LED should be illuminated and never flash off", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                Else
                    iRetValue = ShowExecMessage("DUT Trigger state = Internal," & Environment.NewLine & Environment.NewLine & "Observe continuous sweep from Port-1 to Port-2" _
                                & Environment.NewLine & Environment.NewLine _
                                & "T4617-LED should be illuminated and never flash off", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1)
                End If
            End If
            ProgressBar += 5

            Dim strTestResult As String = String.Empty
            ' Only a final Yes passes. A No at any stage leaves iRetValue at No because every
            ' later stage is skipped, so the result is Fail.
            If iRetValue = MsgBoxResult.Yes Then    ' if yes pass
                resultCode = ReturnCode.Success
                strTestResult = "Pass"
            Else    ' if No or ignore fail
                resultCode = ReturnCode.Failure
                strTestResult = "Fail"
            End If
            ProgressBar = 95
            Call SaveResultsIntoDatabase(CBool(resultCode), CDbl(resultCode), strTestResult)

            Return resultCode

        Catch ex As ThreadAbortException
            ' handle test being terminated here...

            Return ReturnCode.TestTerminated

        Catch exe As OperationCanceledException
            ' Handle user  cancel here...

            Return ReturnCode.TestTerminated

        Catch exc As Exception
            ' Reached for instrument errors and failed read-backs. Operator cancels are caught
            ' separately above and return TestTerminated without an error report.
            ReportError(exc.Message)			' Insert Error message into Test Report
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            If Not fgen Is Nothing Then
                If fgen.IsSessionOpen Then
                    fgen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fgen.CloseSession()
                'Dispose of the instrument class 
                fgen = Nothing
            End If

            ' Preset, then a five-second wait, before the shared helper returns the DUT to
            ' continuous sweep and closes its session. The helper is also called when vna is still
            ' Nothing.
            If Not vna Is Nothing Then
                ReportActivity("Resetting DUT to default setup...")
                vna.Preset()
                Call Thread.Sleep(5000)
            End If
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            ProgressBar = 100
        End Try
    End Function


#End Region

#Region " Frequency Accuracy OK "

    ''' <summary>
    ''' Entry point for a multi-measurement test: passes this instance and its own name to
    ''' MultipleMeasurements. GetCurrentMethod returns "FrequencyAccuracy", so renaming this
    ''' function changes the name passed. The _Initialize, _Iterate and _Terminate functions below
    ''' share that prefix.
    ''' </summary>
    Public Function FrequencyAccuracy() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function
    ''' <summary>
    ''' Opens and configures the frequency counter and the DUT, then appends them to args in a fixed
    ''' order: index 0 the analyzer, index 1 the counter. The Iterate and Terminate functions read
    ''' them back by those positions with DirectCast, so the order of the Add calls must not change.
    ''' On success both sessions stay open. On failure this function closes them itself. Stimulus
    ''' fields used here: 4 counter channel, 5 sampling rate, 6 resolution, 7 input 1 attenuation.
    ''' </summary>
    Public Function FrequencyAccuracy_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim fCounter As Rendalor_MF2400x = Nothing
        Dim dutModel As VectorNetworkAnalyzerFactory.ModelNumber

        Try
            ProgressBar = 1
            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("Stimulas")                ' Check stimulus
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get 'stimulas' from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            ' Fields 0 to 3 are read by FrequencyAccuracy_Iterate. Field 5 is read in both places:
            ' here for SetSamplingRate, there for each counter measurement.
            Dim specActiveChannel As Integer = Convert.ToInt32(specStimulusValues(4).Trim())                     'ActiveChannel
            Dim specSamplingRate As Integer = Convert.ToInt32(specStimulusValues(5).Trim())                       ' Sampling Rate ( CW Time)
            Dim specFreqResolution As Integer = Convert.ToInt32(specStimulusValues(6).Trim())                     'Resolution
            Dim specInput1Attenuation As Integer = Convert.ToInt32(specStimulusValues(7).Trim())                 'Attenuation Input 1


            ' DirectCast fails with InvalidCastException unless the first counter asset is a
            ' Rendalor_MF2400x, because the model-specific settings below need that type.
            fCounter = DirectCast(GetFrequencyCounters(assets, 1)(0), Rendalor_MF2400x)
            ReportActivity("Opening Frequency Counter session...")
            fCounter.OpenSession(60000, False, True)
            ReportActivity("Resetting Frequency Counter...")
            Call fCounter.Reset()
            ProgressBar += 5
            ReportActivity("Setting up Frequency Counter...")
            ' CType converts the spec integers to the counter's enums by numeric value, without
            ' any range check. The numbers stored in the spec must be values the driver's enums
            ' define.
            Dim specCounterActiveChannel As ChannelNumber = CType(specActiveChannel, ChannelNumber)
            ReportActivity("Setting Frequency Counter active channel to Channel " & specCounterActiveChannel & "...")

            fCounter.SetActiveChannel(specCounterActiveChannel)
            Dim specSampRate As Rendalor_MF2400x.SamplingRate = CType(specSamplingRate, Rendalor_MF2400x.SamplingRate)
            ReportActivity("Setting Frequency Counter Sampling rate to " & specSampRate.ToString & "...")
            fCounter.SetSamplingRate(specSampRate)
            ReportActivity("Setting Frequency Counter Burst mode state to OFF..")
            fCounter.SetBurstModeState(InstrumentObject.State.OFF)

            Dim specResolution As Rendalor_MF2400x.FrequencyResolution = CType(specFreqResolution, Rendalor_MF2400x.FrequencyResolution)
            ReportActivity("Setting Frequency Counter resolution to " & specResolution.ToString & "...")
            fCounter.SetResolution(specResolution)
            Dim specInput1Atten As Rendalor_MF2400x.Input1Attenuator = CType(specInput1Attenuation, Rendalor_MF2400x.Input1Attenuator)
            ReportActivity("Setting Frequency Counter input 1 attenuator to " & specInput1Atten.ToString & "...")
            fCounter.SetInput1Attenuation(specInput1Atten)
            ProgressBar += 3
            If VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), dutModel) Then
                vna = DirectCast(VectorNetworkAnalyzerFactory.Create(dutModel, devInfo.InterfaceType, devInfo.InterfaceAddress), Rendalor_MS46000x)
            Else
                Throw New Exception("Model Number is not valid: " & devInfo.ModelNumber)
            End If

            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()

            ReportActivity("Turning off High Isolation Mode...")
            vna.SetHighIsolationState(InstrumentObject.State.OFF)

            ReportActivity("Turning off Phase Compensation...")
            vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF)

            ' The model number is upper-cased with the shared locale, then tested for the
            ' substring in this condition. Matching models get a 300 kHz to 8000 MHz sweep before
            ' the receiver and reference settings are applied.
            If vna.ModelNumber.ToUpper(locale).Contains("MS465") Then
                ReportActivity("Setting ShockLine Start and Stop frequencies to optimal values...")
                vna.SetStartFreq(1, 300, VectorNetworkAnalyzer_Base.FrequencyUnit.KHz)
                vna.SetStopFreq(1, 8000, VectorNetworkAnalyzer_Base.FrequencyUnit.MHz)
            End If

            ReportActivity("Setting DUT Receiver configuration mode to STANDARD...")
            ' Receiver configuration and reference source are set explicitly, so the counter
            ' readings taken in Iterate come from the DUT running on its internal reference in
            ' standard mode.
            vna.SetReceiverConfiguration(1, Rendalor_MS46000x.ReceiverConfiguration.STANDARD)
            ProgressBar += 3

            ReportActivity("Setting DUT to Internal Reference...")
            vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.INTERNAL)

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Setting DUT to Single channel display layout and making it Active...")
            ' The same single-trace, log-magnitude, no-smoothing, no-averaging baseline as
            ' ExtTriggerTest. Iterate adds the S-parameter, IFBW, range and CW settings on top of
            ' it.
            vna.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)
            vna.SetActiveChannel(1)
            ProgressBar += 3

            ReportActivity("Setting DUT Trace count to 1 ...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting DUT Trace Display format to one trace display and make it active...")
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)

            vna.SetActiveTrace(1, 1)

            ReportActivity("Setting DUT to Log Magnitude measurement mode...")
            vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(1, InstrumentObject.State.OFF)
            ProgressBar += 3

            'Add vars which need to passed on, to GPIB list
            args.Add(vna)
            ' The counter goes in second, after the analyzer. FrequencyAccuracy_Iterate and
            ' FrequencyAccuracy_Terminate read it from index 1.
            args.Add(fCounter)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            ' On thread abort the counter and DUT are closed here, because nothing is added to
            ' args. Iterate and Terminate would have no instruments to release.
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ' Progress is reset to 0 on every outcome. Iterate sets its own starting value of 20.
            ProgressBar = 0
        End Try
    End Function
    ''' <summary>
    ''' Takes one counter reading per test-point row. For each row the DUT is placed on the row's
    ''' frequency, triggered and held. The counter's filter window is narrowed around the expected
    ''' value, and the reading becomes a deviation in parts per million. The signed deviation with
    ''' the largest magnitude decides the result and must lie strictly between LowerLimit and
    ''' UpperLimit. It is saved with the raw frequency value of the row it came from.
    ''' </summary>
    Public Function FrequencyAccuracy_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        ' Casts by position. If Initialize's Add order changes, these DirectCast calls throw
        ' InvalidCastException before the Try block is entered.
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fCounter As Rendalor_MF2400x = DirectCast(args.Item(1), Rendalor_MF2400x)

        Try

            ProgressBar = 20
            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,TestDescription,MeasurementDescription,Stimulas,SParameter")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specNoPoints As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                     'NoPoints
            Dim specIfbw As Double = Convert.ToDouble(specStimulusValues(1).Trim())                 'IFBW
            Dim specPower As Double = Convert.ToDouble(specStimulusValues(2).Trim())                       'CW Power 
            Dim specFreqDelta As Decimal = Convert.ToDecimal(specStimulusValues(3).Trim())                   ' Frequency Delta 
            ' Field 5 is the same value Initialize used for SetSamplingRate. Here it is cast again
            ' and passed to every GetMeasuredFreqWithSampleRate call.
            Dim specDataValuePerLoc As Integer = Convert.ToInt32(specStimulusValues(5).Trim())              'Max DatapointValue Per Sweep / Frequency Location
            ProgressBar += 3

            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim specUL As Double = Convert.ToDouble(specRow("UpperLimit"))
            Dim specLL As Double = Convert.ToDouble(specRow("LowerLimit"))
            Dim specStartFreq As Decimal = Convert.ToDecimal(specRow("StartFreq"))                      'Start Freq
            Dim specStartFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StartFreqUnits")), True)            'Start Freq Units
            Dim specStartFreqInHertz As Decimal = ConvertToHertz(specStartFreq, specStartFreqUnit)
            Dim specStopFreq As Decimal = Convert.ToDecimal(specRow("StopFreq"))                      'Stop Freq
            Dim specStopFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StopFreqUnits")), True)           'Stop Freq UNits
            Dim specStopFreqInHertz As Decimal = ConvertToHertz(specStopFreq, specStopFreqUnit)

            Dim dtFreq As New DataTable

            ' GetTestPoints fills dtFreq for the current testID and returns False on failure. An
            ' empty table is also rejected, because the progress step below divides by the row
            ' count.
            If adapter.GetTestPoints(dtFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve datapoint table.")
            End If
            If dtFreq.Rows.Count = 0 Then
                ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No tests points available for test in database.")
            End If

            ' A Cancel reply is raised as an exception, so the general catch closes both
            ' instruments and returns RunTimeException.
            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get Test prompt' from Database")
            End If

            ReportActivity("Setting Parameter type to " & specSParam & "...")
            vna.SetMeasurementParameter(1, 1, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), specSParam))
            ReportActivity("Setting DUT IF Bandwidth to " & specIfbw.ToString(locale) & " Hz...")
            ' CType maps the IFBW number onto the IFBandwidth enum by numeric value. For example,
            ' a spec of 1000 gives the member whose value is 1000, if the enum defines one.
            vna.SetIFBW(1, CType(specIfbw, VectorNetworkAnalyzer_Base.IFBandwidth))

            ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...")
            ' CW sweep mode is off while the start/stop range is applied. It is switched on again
            ' only after the CW point count and starting CW frequency are set.
            vna.SetCwSweepModeState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting Start frequency to " & specStartFreq & " " & specRow("StartFreqUnits").ToString & " and Stop Frequency to " & specStopFreq & " " & specRow("StopFreqUnits").ToString & "...")
            If SetShocklineStartStopFrequencies(vna, 1, specStartFreqInHertz, specStopFreqInHertz) = False Then
                Throw New ArgumentException("Could not set start/stop frequencies. Values may be invalid")
            End If
            ' Set Data points TP.param1*17 , check if model B then TP.param1=17 
            If ModelNumberWithoutCM(devInfo.ModelNumber) Like "MS4652?B" Then
                ReportActivity("Setting No of CW datapoints to 17...")
                vna.SetCwSweepPoint(1, 17)
            Else
                ReportActivity("Setting No of CW datapoints to " & (specNoPoints * 17) & "...")
                vna.SetCwSweepPoint(1, specNoPoints * 17)
            End If


            ReportActivity("Setting CW frequency to sweep start frequency initially...")
            vna.SetCwFreq(1, specStartFreqInHertz)
            ReportActivity("Setting DUT CW Sweep mode state to ON...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.ON)

            ' -999 leaves port power at the instrument default. Otherwise S11 sets ports 1 and 2,
            ' S33 sets ports 3 and 4, and any other SParameter aborts with ArgumentException
            ' before any reading is taken.
            If Not specPower = -999 Then
                If specSParam = "S11" Then
                    ReportActivity("Setting DUT Port1 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 1, specPower)
                    ReportActivity("Setting DUT Port2 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 2, specPower)
                ElseIf specSParam = "S33" Then
                    ReportActivity("Setting DUT Port3 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 3, specPower)
                    ReportActivity("Setting DUT Port4 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 4, specPower)
                Else
                    Throw New ArgumentException("Invalid S Parameter value for this test '" & specSParam & "'")
                End If
            Else
                ReportActivity("Frequency accuracy will be run at default ALC setting...")
            End If
            Thread.Sleep(1000)

            Dim greatestDeltaValue As Decimal = 0
            Dim greatestDeltaFreqValue As Decimal = 0

            ' The counter sampling rate comes from stimulus field 5, converted once here and
            ' reused for every row in the loop.
            Dim counterSampRate As Rendalor_MF2400x.SamplingRate = CType(specDataValuePerLoc, Rendalor_MF2400x.SamplingRate)
            Dim sigGenFreq As Decimal
            Dim MeasuredFreq As Decimal
            Dim freqDelta As Decimal
            Dim freqDeltaPPM As Decimal
            ProgressBar += 5
            ' ProgressBar is 28 here (20 + 3 + 5). With 10 rows, each row adds (94 - 28) \ 10 = 6,
            ' ending at 88. The integer division rounds down, so the loop never pushes the bar
            ' past 94.
            Dim ProgressBarTemp As Single = (94 - ProgressBar) \ dtFreq.Rows.Count
            Dim progCount As Single = ProgressBar

            For Each drFreq As DataRow In dtFreq.Rows

                'set dut to cw, marker to cw for zero span data point 
                Dim cwFreqHz As Decimal = CDec(drFreq.Item("Parameter1"))
                Dim cwFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(drFreq.Item("Parameter1Unit")), True)
                sigGenFreq = ConvertToHertz(cwFreqHz, cwFreqUnit)
                'Set Vna to Continuos sweep
                ReportActivity("Setting DUT to continuous sweep mode...")
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous)
                ReportActivity("Setting DUT CW frequency to " & cwFreqHz & " " & drFreq.Item("Parameter1Unit").ToString & "...")

                ' Compares the raw Parameter1 number with the raw StopFreq number, neither
                ' converted. An equal number sets the CW frequency directly. Any other number
                ' writes the hertz value as the channel start frequency instead.
                If cwFreqHz = specStopFreq Then
                    vna.SetCwFreq(1, sigGenFreq, VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)
                Else
                    vna.SetStartFreq(1, sigGenFreq, VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)
                End If

                ' Trigger one sweep, allow 500 ms, then hold. The DUT stays on the row's frequency
                ' while the counter takes its reading.
                vna.TriggerSweep()
                Thread.Sleep(500)
                ReportActivity("Setting DUT to Hold sweep mode...")
                vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)
                ReportActivity("Setting Counter frequency limits to " & cwFreqHz & " +/- " & specFreqDelta & " MHz...")
                'Set Pindrop limits
                fCounter.SetFilterLowerLimit(sigGenFreq - (specFreqDelta * 1000000))
                fCounter.SetFilterUpperLimit(sigGenFreq + (specFreqDelta * 1000000))
                ReportActivity("Getting Frequency Counter Frequency Measurement...")

                MeasuredFreq = fCounter.GetMeasuredFreqWithSampleRate(counterSampRate)
                freqDelta = MeasuredFreq - sigGenFreq
                ' Parts per million, rounded to four places. For example, a measured 1,000,000,050
                ' Hz against an expected 1,000,000,000 Hz gives a delta of 50 Hz, and 50 ×
                ' 1,000,000 / 1,000,000,000 = 0.05 ppm.
                freqDeltaPPM = Math.Round((freqDelta * New Decimal(1000000)) / sigGenFreq, 4)

                ReportActivity("For Frequency = " & sigGenFreq & " : Measured value = " & MeasuredFreq & " Hz...")
                ReportActivity("Deviation = " & Math.Round(freqDelta, 1) & " Hz (" & freqDeltaPPM & " ppm...)")
                ' Compares magnitudes but keeps the sign. Deviations of -0.3 and 0.2 ppm leave
                ' -0.3 as the result. On a tie the earlier row stays, and the starting value 0 is
                ' replaced only by a non-zero deviation.
                If (Math.Abs(freqDeltaPPM) > Math.Abs(greatestDeltaValue)) Then

                    greatestDeltaValue = freqDeltaPPM
                    ' Stores the raw Parameter1 number of the worst row, not a hertz value. It is
                    ' saved later with the text " MHz" appended.
                    greatestDeltaFreqValue = cwFreqHz
                End If
                progCount += ProgressBarTemp
                ProgressBar = progCount
            Next drFreq
            ReportActivity("Setting DUT to continuous sweep mode...")
            ' The DUT is left sweeping continuously once all rows are done. Terminate later holds
            ' the sweep and turns off RF.
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous)

            Dim returnResult As ReturnCode
            ' Both bounds are strict. With LowerLimit -1 and UpperLimit 1, a worst deviation of
            ' exactly 1.0 ppm fails.
            If greatestDeltaValue > specLL AndAlso greatestDeltaValue < specUL Then
                returnResult = ReturnCode.Success
            Else
                returnResult = ReturnCode.Failure
            End If
            ProgressBar = 95


            ' Saves the worst deviation as both the numeric and the "ppm" text result, with the
            ' raw frequency value of the row it came from.
            Call SaveResultsIntoDatabase(CBool(returnResult), CDbl(greatestDeltaValue), greatestDeltaValue & " ppm", greatestDeltaFreqValue, CDbl(greatestDeltaFreqValue) & " MHz")

            Return returnResult


        Catch ex As ThreadAbortException
            ' Iterate closes both instruments on its own error paths as well. Terminate's Finally
            ' then calls CloseSession again on the objects still held in args.
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' Final stage of the frequency accuracy test. It holds the sweep, turns RF off in hold mode,
    ''' and in Finally closes the counter and the DUT whatever happened. The counter is read back
    ''' through the IFrequencyCounter interface, which is enough here because only CloseSession is
    ''' called on it.
    ''' </summary>
    Public Function FrequencyAccuracy_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fCounter As IFrequencyCounter = DirectCast(args.Item(1), IFrequencyCounter)

        Try
            ProgressBar = 98

            'Turn off vna RF port
            ReportActivity("Turning Off RF Output...")
            ' Hold is set before the hold-mode RF state, so the DUT is already stopped when its RF
            ' output is switched off.
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)
            vna.SetHoldModeRfState(InstrumentObject.State.OFF)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            If Not fCounter Is Nothing Then

                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            Call TurnOffVnaAndClose(vna)
            ProgressBar = 0
        End Try
    End Function
#End Region

#Region " Frequency Range Check Test "

    ''' <summary>
    ''' Entry point for the sweep-point test. MultipleMeasurements gets this instance and the name
    ''' "FreqRangeCheckTest", which the _Initialize, _Iterate and _Terminate functions below share
    ''' as a prefix.
    ''' </summary>
    Public Function FreqRangeCheckTest() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function

    ''' <summary>
    ''' Creates the DUT through the model-number factory, opens it, and applies the common
    ''' single-trace baseline. Only the analyzer is stored in args, at index 0. Spec reads and test
    ''' points are left to the Iterate step.
    ''' </summary>
    Public Function FreqRangeCheckTest_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim dutModel As VectorNetworkAnalyzerFactory.ModelNumber

        Try
            ProgressBar = 1

            If VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), dutModel) Then
                vna = DirectCast(VectorNetworkAnalyzerFactory.Create(dutModel, devInfo.InterfaceType, devInfo.InterfaceAddress), Rendalor_MS46000x)
            Else
                Throw New Exception("Model Number is not valid: " & devInfo.ModelNumber)
            End If
            ProgressBar += 5

            ReportActivity("Opening DUT session...")
            vna.OpenSession(60000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()

            ReportActivity("Turning off High Isolation Mode...")
            vna.SetHighIsolationState(InstrumentObject.State.OFF)

            ReportActivity("Turning off Phase Compensation...")
            vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Setting DUT to Single channel display layout and making it Active...")
            vna.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)
            vna.SetActiveChannel(1)
            ProgressBar += 3

            ReportActivity("Setting DUT Trace count to 1 ...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting DUT Trace Display format to one trace display and make it active...")
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)

            vna.SetActiveTrace(1, 1)

            ReportActivity("Setting DUT to Log Magnitude measurement mode...")
            vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(1, InstrumentObject.State.OFF)
            ProgressBar += 3

            ' The analyzer is the only entry in args for this test. Iterate and Terminate both
            ' read index 0.
            args.Add(vna)
            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Call TurnOffVnaAndClose(vna)
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            Call TurnOffVnaAndClose(vna)
            ReportError(exc.Message)			' Insert Error message into Test Report
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 0
        End Try
    End Function
    ''' <summary>
    ''' Steps through the point counts in the test-point rows (Parameter1). For each count it sets
    ''' the sweep points, picks an IFBW by size, and checks that the DUT reports the same count. It
    ''' then triggers specNoSweeps single sweeps and reads the system error after each. Every
    ''' mismatch or reported error adds one to failCount, and the test passes only if failCount is
    ''' still 0. Stimulus fields: 0 Y scale, 1 reference level, 2 reference position, 3 IFBW, 4
    ''' sweeps per row, 5 port power.
    ''' </summary>
    Public Function FreqRangeCheckTest_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)

        Try
            ProgressBar = 20

            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Stimulas,SParameter")

            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            ProgressBar += 3
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(0).Trim())                       'Y-Scale
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(1).Trim())                     'Ref Level
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(2).Trim())                      'Ref Pos
            Dim specIFBW As Int64 = Convert.ToInt64(specStimulusValues(3).Trim())                  'IFBW
            Dim specNoSweeps As Integer = Convert.ToInt32(specStimulusValues(4).Trim())                       'No Of Sweeps 
            Dim specPower As Double = Convert.ToDouble(specStimulusValues(5).Trim())                       'CW Power 
            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim dtFreq As New DataTable

            If adapter.GetTestPoints(dtFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve datapoint table.")
            End If
            If dtFreq.Rows.Count = 0 Then
                ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No tests points available for test in database.")
            End If

            ReportActivity("Setting DUT Y Scale to " & specYScale.ToString(locale) & " dB...")
            vna.SetTracePerDivScale(1, 1, specYScale)

            ReportActivity("Setting DUT Reference Level to " & specRefLevel.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(1, 1, specRefLevel)

            ReportActivity("Setting DUT Reference Position to " & specRefPos.ToString() & " dB...")
            vna.SetTraceReferencePosition(1, 1, specRefPos)

            ReportActivity("Setting Parameter type to " & specSParam & "...")
            vna.SetMeasurementParameter(1, 1, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), specSParam))
            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString(locale) & " Hz...")
            ' This IFBW is the starting value only. Inside the loop each row replaces it with 1
            ' kHz, 10 kHz or 300 kHz according to its point count.
            vna.SetIFBW(1, CType(specIFBW, VectorNetworkAnalyzer_Base.IFBandwidth))

            ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.OFF)

            ReportActivity("Reading Start Frequency from DUT...")
            ' Start and stop are read only for the report message. This test never changes the
            ' frequency range, so rows run over whatever range the preset left.
            Dim DutStartFreq As Decimal = vna.GetStartFreq()

            ReportActivity("Reading Stop Frequency from DUT...")
            Dim DutStopFreq As Decimal = vna.GetStopFreq()

            ReportActivity("Begin sweep tests for Start Frequency = " & DutStartFreq & " Hz, Stop Frequency = " & DutStopFreq & "Hz...")

            ' Set Port Power
            If IsPowerLevelLowHighOption(specPower) = True Then
                SetDUTPowerState(vna, specPower)
            ElseIf Not specPower = -999 Then
                If specSParam = "S43" Then
                    ReportActivity("Setting DUT Port3 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 3, specPower)
                    ReportActivity("Setting DUT Port4 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 4, specPower)
                Else
                    ReportActivity("Setting DUT Port1 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 1, specPower)
                    ReportActivity("Setting DUT Port2 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 2, specPower)
                End If
            Else
                ReportActivity("DUT will be run at default port power setting...")
            End If
            ProgressBar += 5

            Dim numberOfDataPoints As Integer
            Dim failCount As Integer = 0

            'Set Trace to Single Sweep
            ReportActivity("Setting DUT to single sweep mode...")
            ' Single-sweep mode, so each TriggerSweep in the inner loop starts one sweep rather
            ' than the DUT sweeping on its own.
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.SingleSweep)

            For Each drFreq As DataRow In dtFreq.Rows
                ' The DUT error state is cleared at the start of each row, before the new point
                ' count is applied.
                vna.ClearError()

                numberOfDataPoints = CInt(drFreq.Item("Parameter1"))               ' SBD
                ReportActivity("Setting data points to " & numberOfDataPoints & "...")
                ' Uses the overload without a channel number, unlike the channel-1 calls
                ' elsewhere.
                vna.SetSweepPoint(numberOfDataPoints)

                ' Throttle the IFBW so we don't overrun the contoller
                If numberOfDataPoints < 500 Then
                    ReportActivity("Setting IF BW to 1kHz...")
                    vna.SetIFBW(1000)
                ElseIf numberOfDataPoints < 2500 Then
                    ReportActivity("Setting IF BW to 10kHz...")
                    vna.SetIFBW(10000)
                    Thread.Sleep(1000)
                Else
                    ReportActivity("Setting IF BW to 300kHz...")
                    vna.SetIFBW(300000)
                    Thread.Sleep(2000)
                End If

                ReportActivity("Reading number of data points from DUT...")
                Dim DutSweepPoint As Long = vna.GetSweepPoint()
                ' A read-back mismatch is counted and logged but does not stop the test. The row's
                ' sweeps still run.
                If DutSweepPoint <> numberOfDataPoints Then
                    ReportActivity("DUT should be set to " & numberOfDataPoints & ", but DUT returned " & DutSweepPoint & ". The Frequency Range Check Failed.")
                    failCount += 1
                End If

                ' Runs specNoSweeps times. With 0 the inner loop is skipped and only the
                ' point-count read-back is checked for the row.
                For di = 0 To specNoSweeps - 1
                    ' Issue Trigger to DUT, Wait for Sweep Complete
                    vna.TriggerSweep()
                    ' wait for number data points time and then check the state.
                    ' Note: Add data point timeout variable to specs table.
                    Thread.Sleep(500)
                    Dim sError As String = vna.GetSystemError()
                    ' Any reply other than the exact text "No Error" counts as a failure. A reply
                    ' that differs only in case or spacing also counts.
                    If sError <> "No Error" Then
                        ReportActivity(" There is an ERROR: " & sError & "...")
                        failCount += 1
                    End If
                Next
            Next drFreq
            Dim strTestResult As String = String.Empty
            Dim returnResult As ReturnCode
            If failCount = 0 Then
                returnResult = ReturnCode.Success
                strTestResult = "Pass"
            Else
                returnResult = ReturnCode.Failure
                strTestResult = "Fail"
            End If
            ProgressBar = 95

            ' The trailing arguments (0, two empty strings, Nothing, True) differ from the shorter
            ' calls elsewhere. Only the pass flag, the numeric code and "Pass"/"Fail" carry the
            ' result.
            Call SaveResultsIntoDatabase(CBool(returnResult), CDbl(returnResult), strTestResult, 0, "", "", Nothing, True)

            Return returnResult

        Catch ex As ThreadAbortException

            ' Error paths close the DUT here. Terminate closes it again through args in its
            ' Finally block.
            Call TurnOffVnaAndClose(vna)
            Return ReturnCode.TestTerminated

        Catch exc As Exception
            Call TurnOffVnaAndClose(vna)
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException
        Finally
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' Holds the sweep, turns RF off in hold mode, and closes the DUT in Finally even when the hold
    ''' commands themselves throw.
    ''' </summary>
    Public Function FreqRangeCheckTest_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)

        Try
            ProgressBar = 98

            'Turn off vna RF port
            ReportActivity("Turning Off RF Output...")
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)
            vna.SetHoldModeRfState(InstrumentObject.State.OFF)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            Call TurnOffVnaAndClose(vna)

            ProgressBar = 0
        End Try
    End Function
#End Region

#Region " Frequency Resolution Check Test "

    ''' <summary>
    ''' Entry point for the span-resolution test, dispatched by name through MultipleMeasurements
    ''' with the "FreqResCheckTest" prefix.
    ''' </summary>
    Public Function FreqResCheckTest() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function
    ''' <summary>
    ''' Opens and presets the DUT, waits five seconds, and reads its stop frequency. That value is
    ''' stored in args at index 1, as a Decimal in hertz, beside the analyzer at index 0. Iterate
    ''' uses it as the upper bound for the test-point rows it will run.
    ''' </summary>
    Public Function FreqResCheckTest_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim dutModel As VectorNetworkAnalyzerFactory.ModelNumber

        Try
            ProgressBar = 1

            If VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), dutModel) Then
                vna = DirectCast(VectorNetworkAnalyzerFactory.Create(dutModel, devInfo.InterfaceType, devInfo.InterfaceAddress), Rendalor_MS46000x)
            Else
                Throw New Exception("Model Number is not valid: " & devInfo.ModelNumber)
            End If
            ProgressBar += 5

            ReportActivity("Opening DUT session...")
            vna.OpenSession(60000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()
            Thread.Sleep(5000)

            ReportActivity("Turning off High Isolation Mode...")
            vna.SetHighIsolationState(InstrumentObject.State.OFF)

            ReportActivity("Turning off Phase Compensation...")
            vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF)

            ReportActivity("Reading Stop Frequency...")
            Dim DutStopFreq As Decimal = vna.GetStopFreq(1)
            ' For model numbers containing "122" or "322", the range is widened. A 40000 MHz stop
            ' becomes 43.5 GHz, and the start is set to 1 MHz in every case. The reassigned stop
            ' value is what Iterate receives.
            If devInfo.ModelNumber.Contains("122") OrElse devInfo.ModelNumber.Contains("322") Then
                ' Compares in MHz. A stop of 40,000,000,000 Hz divided by 1,000,000 is exactly
                ' 40000, so only that value triggers the reassignment.
                If DutStopFreq / 1000000 = 40000 Then
                    DutStopFreq = 43500000000
                    ReportActivity("Reassign stop frequency to be used for this test = " & DutStopFreq / 1000000 & " MHz...")
                    vna.SetStopFreq(1, DutStopFreq)
                End If
                ReportActivity("Reassign start frequency to be used for this test = 1 MHz...")
                vna.SetStartFreq(1, 1000000)
            End If
            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Setting DUT to Single channel display layout and making it Active...")
            vna.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)
            vna.SetActiveChannel(1)
            ProgressBar += 3

            ReportActivity("Setting DUT Trace count to 1 ...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting DUT Trace Display format to one trace display and make it active...")
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)

            vna.SetActiveTrace(1, 1)

            ReportActivity("Setting DUT to Log Magnitude measurement mode...")
            vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(1, InstrumentObject.State.OFF)
            ProgressBar += 3

            args.Add(vna)
            ' Stored after any reassignment above. Iterate reads it back with an implicit
            ' conversion from Object to Decimal.
            args.Add(DutStopFreq)
            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ' Initialize closes the DUT itself on failure, because no analyzer reference has been
            ' added to args at that point.
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ReportError(exc.Message)			' Insert Error message into Test Report
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 0
        End Try
    End Function
    ''' <summary>
    ''' Each test-point row supplies a start frequency (Parameter1), a stop frequency (Parameter2)
    ''' and a point count (Parameter3). The DUT is set to that range and count. The test checks that
    ''' the span it reports equals stop minus start exactly and that the point count matches, then
    ''' runs specNoSweeps single sweeps, checking the error state after each. Rows run in table
    ''' order until one's stop value exceeds the DUT limit. Any counted failure fails the test.
    ''' </summary>
    Public Function FreqResCheckTest_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        ' The DUT stop frequency from Initialize, in hertz, converted implicitly from the Object
        ' stored in args.
        Dim DutStopFreq As Decimal = args.Item(1)
        Try
            ProgressBar = 20

            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("Stimulas,SParameter")

            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            ProgressBar += 3
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(0).Trim())                       'Y-Scale
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(1).Trim())                     'Ref Level
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(2).Trim())                      'Ref Pos
            Dim specIFBW As Int64 = Convert.ToInt64(specStimulusValues(3).Trim())                  'IFBW
            Dim specNoSweeps As Integer = Convert.ToInt32(specStimulusValues(4).Trim())                       'No Of Sweeps 
            Dim specPower As Double = Convert.ToDouble(specStimulusValues(5).Trim())                       'CW Power 
            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim dtFreq As New DataTable

            If adapter.GetTestPoints(dtFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve datapoint table.")
            End If
            If dtFreq.Rows.Count = 0 Then
                ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No tests points available for test in database.")
            End If

            ReportActivity("Setting DUT Y Scale to " & specYScale.ToString(locale) & " dB...")
            vna.SetTracePerDivScale(1, 1, specYScale)

            ReportActivity("Setting DUT Reference Level to " & specRefLevel.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(1, 1, specRefLevel)

            ReportActivity("Setting DUT Reference Position to " & specRefPos.ToString() & " dB...")
            vna.SetTraceReferencePosition(1, 1, specRefPos)

            ReportActivity("Setting Parameter type to " & specSParam & "...")
            vna.SetMeasurementParameter(1, 1, [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), specSParam))
            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString(locale) & " Hz...")
            vna.SetIFBW(1, CType(specIFBW, VectorNetworkAnalyzer_Base.IFBandwidth))
            ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.OFF)

            ' Set Port Power
            If IsPowerLevelLowHighOption(specPower) = True Then
                SetDUTPowerState(vna, specPower)
            ElseIf Not specPower = -999 Then
                If specSParam = "S43" Then
                    ReportActivity("Setting DUT Port3 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 3, specPower)
                    ReportActivity("Setting DUT Port4 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 4, specPower)
                Else
                    ReportActivity("Setting DUT Port1 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 1, specPower)
                    ReportActivity("Setting DUT Port2 Power to " & specPower & " dBm...")
                    vna.SetPortPower(1, 2, specPower)
                End If
            Else
                ReportActivity("DUT will be run at default port power setting...")
            End If

            ProgressBar += 5

            Dim failCount As Integer = 0
            Dim startFreqHz As Decimal
            Dim stopFreqHz As Decimal
            Dim numberOfDataPoints As Integer

            'Set Trace to Single Sweep
            ReportActivity("Setting DUT to single sweep mode...")
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.SingleSweep)

            For Each drFreq As DataRow In dtFreq.Rows
                vna.ClearError()

                'get start freq.
                Dim cwFreq As Decimal = 0
                ' cwFreq and zeroSpanFreq start at zero and are passed to GetFrequencyInHertz
                ' along with the row and column name. The hertz results go to startFreqHz and
                ' stopFreqHz. The other two values appear in the report text with the row's unit
                ' names.
                startFreqHz = GetFrequencyInHertz(cwFreq, drFreq, "Parameter1")

                'get stop freq.
                Dim zeroSpanFreq As Decimal = 0
                stopFreqHz = GetFrequencyInHertz(zeroSpanFreq, drFreq, "Parameter2")

                'SBD
                numberOfDataPoints = CInt(drFreq.Item("Parameter3"))

                ' The loop stops at the first row whose zeroSpanFreq exceeds the DUT stop
                ' frequency divided by 1000. For a 43,500,000,000 Hz stop, the threshold is
                ' 43,500,000. That row and every row after it are not run.
                If zeroSpanFreq > (DutStopFreq / 1000) Then
                    Exit For
                End If
                ReportActivity("Setting Start frequency to " & cwFreq & " " & drFreq.Item("Parameter1Unit").ToString & " and Stop Frequency to " & zeroSpanFreq & " " & drFreq.Item("Parameter2Unit").ToString & "...")
                ' The start/stop helper returns False instead of throwing. A False result aborts
                ' the whole test here, not just the current row.
                If SetShocklineStartStopFrequencies(vna, 1, startFreqHz, stopFreqHz) = False Then
                    Throw New ArgumentException("Could not set start/stop frequencies. Values may be invalid.")
                End If
                ReportActivity("Setting data points to " & numberOfDataPoints & "...")
                vna.SetSweepPoint(numberOfDataPoints)

                ReportActivity("Getting Frequency Span...")
                Dim DutSweepFreqSpanHz As Decimal = vna.GetFreqSpan()
                ' Exact Decimal comparison. For example, a 1 MHz to 2 MHz row requires the DUT to
                ' report a span of exactly 1,000,000 Hz, and any rounding in the reply counts as
                ' one failure.
                If DutSweepFreqSpanHz <> stopFreqHz - startFreqHz Then
                    ReportError("DUT frequency span should be set to " & stopFreqHz - startFreqHz & " Hz, but DUT returned " & DutSweepFreqSpanHz & " Hz. The Frequency Resolution Check Failed.")
                    failCount += 1
                End If

                ' Throttle the IFBW so we don't overrun the contoller
                If numberOfDataPoints < 500 Then
                    ReportActivity("Setting IF BW to 1kHz...")
                    vna.SetIFBW(1000)
                ElseIf numberOfDataPoints < 2500 Then
                    ReportActivity("Setting IF BW to 10kHz...")
                    vna.SetIFBW(10000)
                    Thread.Sleep(1000)
                Else
                    ReportActivity("Setting IF BW to 300kHz...")
                    vna.SetIFBW(300000)
                    Thread.Sleep(2000)
                End If

                ReportActivity("Reading number of data points from DUT...")
                Dim DutSweepPoint As Long = vna.GetSweepPoint()
                If DutSweepPoint <> numberOfDataPoints Then
                    ReportError("DUT should be set to " & numberOfDataPoints & ", but DUT returned " & DutSweepPoint & ". The Frequency Resolution Check Failed.")
                    failCount += 1
                End If

                For di = 0 To specNoSweeps - 1
                    ' Issue Trigger to DUT, Wait for Sweep Complete
                    vna.TriggerSweep()
                    ' wait for number data points time and then check the state.
                    ' Note: Add data point timeout variable to specs table.
                    Thread.Sleep(500)
                    Dim sError As String = vna.GetSystemError()
                    ' Exact text comparison. Every other reply, including "No Error" with
                    ' different spacing, is counted and reported through ReportError.
                    If sError <> "No Error" Then
                        ReportError(" There is an ERROR: " & sError & "...")
                        failCount += 1
                    End If
                Next
            Next drFreq

            Dim strTestResult As String = String.Empty
            Dim returnResult As ReturnCode
            If failCount = 0 Then
                returnResult = ReturnCode.Success
                strTestResult = "Pass"
            Else
                returnResult = ReturnCode.Failure
                strTestResult = "Fail"
            End If
            ProgressBar = 95

            Call SaveResultsIntoDatabase(CBool(returnResult), CDbl(returnResult), strTestResult, 0, "", "", Nothing, True)

            Return returnResult

        Catch ex As ThreadAbortException
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException
        Finally
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' Sends no instrument commands. It only returns the DUT to continuous sweep and closes its
    ''' session in Finally, which runs even though the Try block returns at once.
    ''' </summary>
    Public Function FreqResCheckTest_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)

        Try
            ProgressBar = 98

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            ProgressBar = 0
        End Try
    End Function
#End Region

#Region " External 10MHz Test "

    ''' <summary>
    ''' Entry point for the external-reference offset test, dispatched by name through
    ''' MultipleMeasurements with the "Ext10MHzTest" prefix.
    ''' </summary>
    Public Function Ext10MHzTest() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function

    ''' <summary>
    ''' Prepares three instruments: the generator as the reference source, the counter, and the DUT.
    ''' They go into args in the order 0 analyzer, 1 counter, 2 generator, and Iterate and Terminate
    ''' depend on that order. The generator is set to the reference frequency in MHz at 0 dBm with
    ''' its output off; Iterate turns it on. Stimulus fields used here: 6 reference frequency, 8
    ''' counter channel, 9 sampling rate, 10 resolution, 11 attenuation.
    ''' </summary>
    Public Function Ext10MHzTest_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim fCounter As Rendalor_MF2400x = Nothing
        Dim fGen As IWaveformGenerator = Nothing
        Dim dutModel As VectorNetworkAnalyzerFactory.ModelNumber

        Try
            ProgressBar = 1

            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("Stimulas")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get 'stimulas' from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specExtRefFreq As Decimal = Convert.ToDecimal(specStimulusValues(6).Trim())                    'Ext Ref Frequency 
            Dim specActiveChannel As Integer = Convert.ToInt32(specStimulusValues(8).Trim())                     'ActiveChannel
            Dim specSamplingRate As Integer = Convert.ToInt32(specStimulusValues(9).Trim())                       ' Sampling Rate ( CW Time)
            Dim specFreqResolution As Integer = Convert.ToInt32(specStimulusValues(10).Trim())                     'Resolution
            Dim specInput1Attenuation As Integer = Convert.ToInt32(specStimulusValues(11).Trim())                 'Attenuation Input 1

            ' open session /reset  fg
            fGen = GetWaveformGenerators(assets, 1)(0)
            ReportActivity("Opening Function Generator session...")
            fGen.OpenSession(60000, False, True)
            ReportActivity("Resetting Function Generator...")
            Call fGen.Reset()
            ProgressBar += 5
            ReportActivity("Setting up Function Generator for " & specExtRefFreq & " MHz Sinewave at 0 dBm")
            ' The output level is set with SetOutputPower at 0, unlike the Vpp call in the trigger
            ' tests. The output stays off until the first Iterate row.
            fGen.SetOutputPower(0, specExtRefFreq, InstrumentObject.FrequencyUnit.MHz, 0)

            ReportActivity("Turning OFF Function Generator Output initially...")
            fGen.SetOutputState(InstrumentObject.State.OFF)

            'Open Frequency Counter session, reset,                                  
            fCounter = DirectCast(GetFrequencyCounters(assets, 1)(0), Rendalor_MF2400x)
            ReportActivity("Opening Frequency Counter session...")
            fCounter.OpenSession(60000, False, True)
            ReportActivity("Resetting Frequency Counter...")
            Call fCounter.Reset()
            ProgressBar += 5
            ReportActivity("Setting up Frequency Counter...")
            ' The counter enums are cast straight from the spec integers, as in
            ' FrequencyAccuracy_Initialize. The same field positions are not used: this test reads
            ' fields 8 to 11.
            Dim specCounterActiveChannel As ChannelNumber = CType(specActiveChannel, ChannelNumber)
            ReportActivity("Setting Frequency Counter active channel to Channel " & specCounterActiveChannel & "...")
            fCounter.SetActiveChannel(specCounterActiveChannel)
            Dim specSampRate As Rendalor_MF2400x.SamplingRate = CType(specSamplingRate, Rendalor_MF2400x.SamplingRate)
            ReportActivity("Setting Frequency Counter Sampling rate to " & specSampRate.ToString & "...")
            fCounter.SetSamplingRate(specSampRate)
            ReportActivity("Setting Frequency Counter Burst mode state to OFF..")
            fCounter.SetBurstModeState(InstrumentObject.State.OFF)

            Dim specResolution As Rendalor_MF2400x.FrequencyResolution = CType(specFreqResolution, Rendalor_MF2400x.FrequencyResolution)
            ReportActivity("Setting Frequency Counter resolution to " & specResolution.ToString & "...")
            fCounter.SetResolution(specResolution)
            Dim specInput1Atten As Rendalor_MF2400x.Input1Attenuator = CType(specInput1Attenuation, Rendalor_MF2400x.Input1Attenuator)
            ReportActivity("Setting Frequency Counter input 1 attenuator to " & specInput1Atten.ToString & "...")
            fCounter.SetInput1Attenuation(specInput1Atten)
            ProgressBar += 3


            If VectorNetworkAnalyzerFactory.IsModelNumberValid(ModelNumberWithoutRev(devInfo.ModelNumber), dutModel) Then
                vna = DirectCast(VectorNetworkAnalyzerFactory.Create(dutModel, devInfo.InterfaceType, devInfo.InterfaceAddress), Rendalor_MS46000x)
            Else
                Throw New Exception("Model Number is not valid: " & devInfo.ModelNumber)
            End If
            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True)
            ProgressBar += 3
            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()

            ReportActivity("Turning off High Isolation Mode...")
            vna.SetHighIsolationState(InstrumentObject.State.OFF)

            ReportActivity("Turning off Phase Compensation...")
            vna.SetPhaseCompensationState(1, InstrumentObject.State.OFF)

            ' Only when the model matches and the preset start is below 1,000,000,000 Hz is the
            ' range changed to 300 kHz to 8000 MHz. Iterate applies the spec range afterwards in
            ' any case.
            If vna.ModelNumber.ToUpper(locale).Contains("MS465") Then
                Dim startFreq As Decimal = vna.GetStartFreq(1)
                If startFreq < 1000000000 Then
                    ReportActivity("Setting ShockLine Start and Stop frequencies to optimal values...")
                    vna.SetStartFreq(1, 300, VectorNetworkAnalyzer_Base.FrequencyUnit.KHz)
                    vna.SetStopFreq(1, 8000, VectorNetworkAnalyzer_Base.FrequencyUnit.MHz)
                End If

            End If
            ProgressBar += 3

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Setting DUT to Single channel display layout and making it Active...")
            vna.SetTraceLayout(VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)
            vna.SetActiveChannel(1)
            ProgressBar += 3

            ReportActivity("Setting DUT Trace count to 1 ...")
            vna.SetTraceCount(1, 1)

            ReportActivity("Setting DUT Trace Display format to one trace display and make it active...")
            vna.SetTraceDisplayLayout(1, VectorNetworkAnalyzer_Base.DisplayLayout.R1C1)

            vna.SetActiveTrace(1, 1)

            ReportActivity("Setting DUT to Log Magnitude measurement mode...")
            vna.SetTraceFormat(1, VectorNetworkAnalyzer_Base.DisplayType.LogMagnitude)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(1, InstrumentObject.State.OFF)
            ProgressBar += 3

            'Add vars which need to passed on, to GPIB list
            args.Add(vna)
            args.Add(fCounter)
            args.Add(fGen)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            ' The generator session is closed without first switching its output off, because
            ' Initialize never turns the output on.
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If
            If Not fGen Is Nothing Then
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If
            If Not fGen Is Nothing Then
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 0
        End Try
    End Function
    ''' <summary>
    ''' Measures how the DUT's CW output follows its external reference. On the first row the DUT is
    ''' switched to the generator's reference at specRefFreq MHz, left to settle, and a baseline
    ''' counter reading is taken. Every row, the first included, then sets the reference to
    ''' specRefFreq plus the offset at that row's generator power, waits ten seconds and measures
    ''' again. The minimum and maximum of the deltas from the baseline must lie strictly inside the
    ''' limits.
    ''' </summary>
    Public Function Ext10MHzTest_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fCounter As Rendalor_MF2400x = DirectCast(args.Item(1), Rendalor_MF2400x)
        Dim fGen As IWaveformGenerator = DirectCast(args.Item(2), IWaveformGenerator)

        Try

            ProgressBar = 20
            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,TestDescription,MeasurementDescription,Stimulas,SParameter")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specNoPoints As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                     'NoPoints
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(1).Trim())                       'Y-Scale
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(2).Trim())                     'Ref Level
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(3).Trim())                      'Ref Pos
            Dim specIFBW As Double = Convert.ToDouble(specStimulusValues(4).Trim())                 'IFBW
            Dim specOffsetFreg As Decimal = Convert.ToDecimal(specStimulusValues(5).Trim())                    ' Offset Frequency 
            Dim specRefFreq As Decimal = Convert.ToDecimal(specStimulusValues(6).Trim())                    'Ext Ref Frequency 
            ' Field 9 is the same position Initialize used for SetSamplingRate. Here it is cast
            ' again and passed to every counter measurement.
            Dim specMaxFreqCounterPoint As Integer = Convert.ToInt32(specStimulusValues(9).Trim())              'Max DatapointValue Per Sweep / Frequency Location
            ProgressBar += 3

            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim specUL As Double = Convert.ToDouble(specRow("UpperLimit"))
            Dim specLL As Double = Convert.ToDouble(specRow("LowerLimit"))
            Dim specStartFreq As Decimal = Convert.ToDecimal(specRow("StartFreq"))                      'Start Freq
            Dim specStartFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StartFreqUnits")), True)            'Start Freq Units
            Dim specStartFreqInHertz As Decimal = ConvertToHertz(specStartFreq, specStartFreqUnit)
            Dim specStopFreq As Decimal = Convert.ToDecimal(specRow("StopFreq"))                      'Stop Freq
            Dim specStopFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StopFreqUnits")), True)           'Stop Freq UNits
            Dim specStopFreqInHertz As Decimal = ConvertToHertz(specStopFreq, specStopFreqUnit)

            Dim dtFreq As New DataTable

            If adapter.GetTestPoints(dtFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve datapoint table.")
            End If
            If dtFreq.Rows.Count = 0 Then
                ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No tests points available for test in database.")
            End If

            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get Test prompt' from Database")
            End If
            ' The shared helper sets up the single-trace layout, log magnitude format and the spec
            ' S-parameter in one call.
            SetDUTSngTraceLayoutFormatSParamResponse(vna, specSParam, Rendalor_MS46000x.DisplayType.LogMagnitude, "LogMag")

            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString(locale) & " Hz...")
            vna.SetIFBW(1, CLng(specIFBW))
            ReportActivity("Setting DUT Y Scale to " & specYScale.ToString(locale) & " dB...")
            vna.SetTracePerDivScale(1, 1, specYScale)
            ReportActivity("Setting DUT Reference Level to " & specRefLevel.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(1, 1, specRefLevel)

            ReportActivity("Setting DUT Reference Position to " & specRefPos.ToString() & " dB...")
            vna.SetTraceReferencePosition(1, 1, specRefPos)

            ReportActivity("Setting DUT CW Sweep mode state to OFF Initially...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting Start frequency to " & specStartFreq & " " & specRow("StartFreqUnits").ToString & " and Stop Frequency to " & specStopFreq & " " & specRow("StopFreqUnits").ToString & "...")
            If SetShocklineStartStopFrequencies(vna, 1, specStartFreqInHertz, specStopFreqInHertz) = False Then
                Throw New ArgumentException("Could not set start/stop frequencies. Values may be invalid")
            End If


            ' Sweep points are set while CW mode is still off. The CW point count and starting CW
            ' frequency are then set, and CW mode is switched on last.
            ReportActivity("Setting No of datapoints to " & specNoPoints & " with CW sweep mode off to ensure there are no errors...")
            vna.SetSweepPoint(1, specNoPoints)

            ReportActivity("Setting No of CW datapoints to " & specNoPoints & "...")
            vna.SetCwSweepPoint(1, specNoPoints)

            ReportActivity("Setting CW frequency to sweep start frequency initially...")
            vna.SetCwFreq(1, specStartFreqInHertz)
            ReportActivity("Setting DUT CW Sweep mode state to ON...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.ON)

            ReportActivity("Trigger DUT Sweep...")
            ' One triggered sweep, a 500 ms pause, then hold and a further second. The DUT then
            ' sits on its CW start frequency while the counter readings are taken.
            vna.TriggerSweep()
            Thread.Sleep(500)

            ReportActivity("Setting DUT to Hold sweep mode...")
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)

            ' Wait for sweep complete. 
            Thread.Sleep(1000)

            ' Starting at the extremes makes the first row's delta replace both. For example, a
            ' first delta of 3 Hz sets both minimum and maximum to 3.
            Dim minFreqDelta As Decimal = Decimal.MaxValue
            Dim maxFreqDelta As Decimal = Decimal.MinValue
            Dim minFreqPower As Double = 0
            Dim maxFreqPower As Double = 0

            ProgressBar += 5
            ' Progress starts from 28 (20 + 3 + 5). Each row adds (94 - 28) \ rowCount using
            ' integer division, e.g. 22 per row for three rows.
            Dim ProgressBarTemp As Single = (94 - ProgressBar) \ dtFreq.Rows.Count
            Dim progCount As Single = ProgressBar

            'Loop thru the test point rows, running the Freq Counter. 
            Dim regionLoopCount As Integer = 0
            Dim specCounterSamplingRate As Rendalor_MF2400x.SamplingRate = CType(specMaxFreqCounterPoint, Rendalor_MF2400x.SamplingRate)

            Dim vnaFreq As Decimal = 0
            For Each drFreq As DataRow In dtFreq.Rows

                Dim vnaPower As Double = CDbl(drFreq.Item("Parameter1"))                        ' Power Level
                ' Only the first row switches the DUT to the external reference and takes the
                ' baseline reading. Later rows reuse that baseline.
                If regionLoopCount = 0 Then
                    ReportActivity("Setting up Function Generator for " & specRefFreq & " MHz, " & vnaPower & " dBm Sinewave...")
                    fGen.SetOutputPower(0, specRefFreq, FrequencyUnit.MHz, vnaPower)
                    ReportActivity("Turning ON Function Generator Output...")
                    fGen.SetOutputState(InstrumentObject.State.ON)
                    Thread.Sleep(2000)

                    ReportActivity("Setting DUT to External Reference...")
                    vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.EXTERNAL)

                    ReportActivity("Wait 2 secs for DUT to recognize external reference signal...")
                    Thread.Sleep(2000)

                    ' Check that vna switched to external reference
                    Dim refSourse As Rendalor_MS46000x.ReferenceSource = vna.GetReferenceSource()
                    ' Only an INTERNAL read-back aborts. Any other source the DUT reports is taken
                    ' as locked to the external input.
                    If refSourse = Rendalor_MS46000x.ReferenceSource.INTERNAL Then
                        Throw New InstrumentException("Failed to switch DUT to External reference")
                    End If

                    ReportActivity("Setting DUT to Hold sweep mode...")
                    vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)

                    'Wait for DUT to be tracking on Ext ref... 
                    ReportActivity("Wait 10 secs for DUT to Synchronize with External reference Signal...")
                    Thread.Sleep(10000)
                    ReportActivity("Getting Frequency Counter Reference Frequency Measurement...")
                    ' Baseline reading with the reference exactly at specRefFreq. vnaFreq stays
                    ' the same for every later row.
                    vnaFreq = fCounter.GetMeasuredFreqWithSampleRate(specCounterSamplingRate)
                    ReportActivity("For Ext ref freq = " & specRefFreq & " MHz: DUT Freq = " & specStartFreqInHertz & " Hz: Measured value = " & vnaFreq & " Hz...")
                End If
                ' The offset reference frequency is the same on every row; only the generator
                ' power changes between rows. For example, specRefFreq 10 and an offset of 0.5
                ' give 10.5 MHz.
                Dim extRefFreq As Decimal = specRefFreq + specOffsetFreg
                ReportActivity("Setting up Function Generator for " & extRefFreq & " MHz, " & vnaPower & " dBm Sinewave...")
                fGen.SetOutputPower(0, extRefFreq, FrequencyUnit.MHz, vnaPower)

                ReportActivity("Wait 10 secs for DUT to Synchronize with External reference Signal...")
                Thread.Sleep(10000)
                ReportActivity("Getting Frequency Counter Frequency Measurement...")
                Dim vnaFreqLow As Decimal = fCounter.GetMeasuredFreqWithSampleRate(specCounterSamplingRate)
                ReportActivity("For Ext ref freq = " & extRefFreq & " MHz: DUT Freq = " & specStartFreqInHertz & " Hz: Measured value = " & vnaFreqLow & " Hz...")
                ' Delta against the baseline. For example, a reading of 1,000,000,020 Hz against a
                ' baseline of 1,000,000,000 Hz gives 20 Hz.
                Dim freqDeltaLow As Decimal = vnaFreqLow - vnaFreq
                ReportActivity("Measured Frequency Delta = " & freqDeltaLow & " Hz...")

                ' Determine Delta Low and Delta High Values. This multiple source meas. may or may not return both Low / High
                ' depending on the frequency. So one or the otherdoesn't mean failure.
                If freqDeltaLow < minFreqDelta Then
                    minFreqDelta = freqDeltaLow
                    minFreqPower = vnaPower
                End If
                If freqDeltaLow > maxFreqDelta Then
                    maxFreqDelta = freqDeltaLow
                    maxFreqPower = vnaPower
                End If

                progCount += ProgressBarTemp
                ProgressBar = progCount
                regionLoopCount += 1
            Next drFreq

            ReportActivity("Setting DUT to Hold sweep mode...")
            ' After the loop the DUT goes back to continuous sweep, then to internal reference.
            ' Terminate later holds the sweep and turns RF off.
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous)
            ReportActivity("Setting DUT to Internal Reference...")
            vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.INTERNAL)

            Thread.Sleep(1000)

            Dim returnResult As ReturnCode
            Dim freqOut As Decimal = 0
            Dim freqOutPower As Double = 0
            Dim TP1 As Double
            ' TP1 is the midpoint of the limits. The saved value is whichever delta lies farther
            ' from it, with ties going to the minimum. For example, with limits -10 and 10, TP1 is
            ' 0; a minimum of -3 and a maximum of 5 give distances 3 and 5, so 5 is saved.
            TP1 = (specUL + specLL) / 2
            If Math.Abs(CDec(TP1) - CDec(minFreqDelta)) >= Math.Abs(CDec(TP1) - CDec(maxFreqDelta)) Then
                freqOut = minFreqDelta
                freqOutPower = minFreqPower
            Else
                freqOut = maxFreqDelta
                freqOutPower = maxFreqPower
            End If

            ' Pass requires the minimum above the lower limit and the maximum below the upper
            ' limit, both strictly. A delta exactly on a limit fails.
            If minFreqDelta > specLL AndAlso maxFreqDelta < specUL Then
                returnResult = ReturnCode.Success
            Else
                returnResult = ReturnCode.Failure
            End If
            ProgressBar = 95
            ' Saves the delta chosen above and the row power that produced it. The power is
            ' labelled with the text " Vpp (Function Generator Level)".
            Call SaveResultsIntoDatabase(CBool(returnResult), CDbl(freqOut), freqOut & " Hz", freqOutPower, freqOutPower & " Vpp (Function Generator Level)")

            Return returnResult

        Catch ex As ThreadAbortException
            ' Iterate closes all three instruments on its error paths, switching the generator
            ' output off first while its session is open.
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If
            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fCounter Is Nothing Then
                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If
            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call TurnOffVnaAndClose(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' Holds the sweep and turns RF off, then in Finally closes the counter, switches off and
    ''' closes the generator, and closes the DUT. The counter is taken through the IFrequencyCounter
    ''' interface because only CloseSession is needed.
    ''' </summary>
    Public Function Ext10MHzTest_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fCounter As IFrequencyCounter = DirectCast(args.Item(1), IFrequencyCounter)
        Dim fGen As IWaveformGenerator = DirectCast(args.Item(2), IWaveformGenerator)

        Try
            ProgressBar = 98

            'Turn off vna RF port
            ReportActivity("Turning Off RF Output...")
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Hold)
            vna.SetHoldModeRfState(InstrumentObject.State.OFF)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            If Not fCounter Is Nothing Then

                Call fCounter.CloseSession()
                'Dispose of the instrument class 
                fCounter = Nothing
            End If

            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            Call TurnOffVnaAndClose(vna)
            ProgressBar = 0
        End Try
    End Function

#End Region

#Region " External 10MHz In Test - Check Lock Status "

    ''' <summary>
    ''' Entry point for the reference lock-status test, dispatched by name through
    ''' MultipleMeasurements with the "Ext10MHzInTestCheckLockStatus" prefix.
    ''' </summary>
    Public Function Ext10MHzInTestCheckLockStatus() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function

    ''' <summary>
    ''' Sets the generator to stimulus field 0 in MHz at 0 dBm with its output off, then builds the
    ''' DUT directly from its address and presets it. Only these two go into args: index 0 analyzer,
    ''' index 1 generator. No counter is used in this test.
    ''' </summary>
    Public Function Ext10MHzInTestCheckLockStatus_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing
        Dim fGen As IWaveformGenerator = Nothing

        Try
            ProgressBar = 1

            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("Stimulas")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get 'stimulas' from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specExtRefFreq As Decimal = Convert.ToDecimal(specStimulusValues(0).Trim())                    'Ext Ref Frequency 

            ' open session /reset  fg
            fGen = GetWaveformGenerators(assets, 1)(0)
            ReportActivity("Opening Function Generator session...")
            fGen.OpenSession(60000, False, True)
            ReportActivity("Resetting Function Generator...")
            Call fGen.Reset()
            ' A one-second pause after the generator reset, before its output is configured.
            Thread.Sleep(1000)
            ProgressBar += 5

            ReportActivity("Setting up Function Generator for " & specExtRefFreq & " MHz Sinewave at 0 dBm")
            fGen.SetOutputPower(0, specExtRefFreq, InstrumentObject.FrequencyUnit.MHz, 0)

            ReportActivity("Turning OFF Function Generator Output initially...")
            fGen.SetOutputState(InstrumentObject.State.OFF)
            ProgressBar += 3

            ' Created directly rather than through the model-number factory, so no model
            ' validation happens here.
            vna = New Rendalor_MS46000x(devInfo.InterfaceType, devInfo.InterfaceAddress)

            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True)
            ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()
            ProgressBar += 3

            'Add vars which need to passed on, to GPIB list
            args.Add(vna)
            args.Add(fGen)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            If Not fGen Is Nothing Then
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fGen Is Nothing Then
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            'Turn off vna RF port
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 0
        End Try
    End Function
    ''' <summary>
    ''' Checks that the DUT keeps reporting an external reference source while the reference
    ''' frequency is moved. The first row enables the generator at field 1 MHz, switches the DUT to
    ''' external reference and checks the read-back. Every row then sets the generator to fields 1 +
    ''' 0 at that row's power, waits two seconds and checks again. An INTERNAL read-back at any
    ''' point marks the test failed, but the loop still runs to the end.
    ''' </summary>
    Public Function Ext10MHzInTestCheckLockStatus_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fGen As IWaveformGenerator = DirectCast(args.Item(1), IWaveformGenerator)

        Try
            ProgressBar = 20
            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,TestDescription,MeasurementDescription,Stimulas,SParameter")

            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If

            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            ' Field 0 here is the same position Initialize used as the starting generator
            ' frequency. In this step it serves as the offset added to field 1.
            Dim specExtRefFreq1 As Decimal = Convert.ToDecimal(specStimulusValues(0).Trim())                    'Ext Ref Frequency 1
            Dim specExtRefFreq2 As Decimal = Convert.ToDecimal(specStimulusValues(1).Trim())                    'Ext Ref Frequency 2
            ProgressBar += 3

            Dim dtRefFreq As New DataTable

            If adapter.GetTestPoints(dtRefFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve datapoint table.")
            End If
            If dtRefFreq.Rows.Count = 0 Then
                ReportError("Test points not available for Test. Please check testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No tests points available for test in database.")
            End If

            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get Test prompt' from Database")
            End If

            ProgressBar += 5
            ' Same progress scheme as the other loops: 28 plus (94 - 28) \ rowCount per row, using
            ' integer division.
            Dim ProgressBarTemp As Single = (94 - ProgressBar) \ dtRefFreq.Rows.Count
            Dim progCount As Single = ProgressBar
            Dim iCount As Integer = 0
            Dim refSourse As Rendalor_MS46000x.ReferenceSource

            'Loop thru the test point rows, checking the reference lock status. 
            Dim statusResult As ReturnCode = ReturnCode.Success
            For Each drFreq As DataRow In dtRefFreq.Rows

                Dim vnaPower As Double = CDbl(drFreq.Item("Parameter1"))                        ' Power Level
                ' The generator output and the DUT's external reference are switched on only on
                ' the first row. Later rows change only the generator frequency and power.
                If iCount = 0 Then
                    ReportActivity("Setting up Function Generator for " & specExtRefFreq2 & " MHz, " & vnaPower & " dBm Sinewave...")
                    fGen.SetOutputPower(0, specExtRefFreq2, FrequencyUnit.MHz, vnaPower)
                    ReportActivity("Turning ON Function Generator Output...")
                    fGen.SetOutputState(InstrumentObject.State.ON)
                    Thread.Sleep(2000)

                    ReportActivity("Setting DUT to External Reference...")
                    vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.EXTERNAL)

                    ReportActivity("Wait 2 seconds for DUT to recognize external reference signal...")
                    Thread.Sleep(2000)

                    ' Check that vna switched to external reference
                    refSourse = vna.GetReferenceSource()
                    ' Unlike Ext10MHzTest_Iterate, an INTERNAL read-back does not throw. It
                    ' records Failure and the loop carries on.
                    If refSourse = Rendalor_MS46000x.ReferenceSource.INTERNAL Then
                        ReportActivity("Error DUT Reported reference source as internal, expected external...")
                        statusResult = ReturnCode.Failure
                    Else
                        ReportActivity("Ok DUT Reported reference source as external, expected external...")
                    End If

                End If
                ' Every row uses the same shifted frequency. For example, field 1 at 10 and field
                ' 0 at 0.5 give 10.5 MHz at each row's power.
                Dim extRefFreq As Decimal = specExtRefFreq2 + specExtRefFreq1
                ReportActivity("Setting up Function Generator for " & extRefFreq & " MHz, " & vnaPower & " dBm Sinewave...")
                fGen.SetOutputPower(0, extRefFreq, FrequencyUnit.MHz, vnaPower)
                ReportActivity("Wait 2 seconds and recheck internal reference source status...")
                Thread.Sleep(2000)
                refSourse = vna.GetReferenceSource()
                ' Read after a two-second wait on every row. Once statusResult is Failure, later
                ' good readings do not set it back to Success.
                If refSourse = Rendalor_MS46000x.ReferenceSource.INTERNAL Then
                    ReportActivity("Error DUT Reported reference source as internal, expected external...")
                    statusResult = ReturnCode.Failure
                Else
                    ReportActivity("Ok DUT Reported reference source as external, expected external...")
                End If

                progCount += ProgressBarTemp
                ProgressBar = progCount
                iCount += 1
            Next drFreq
            ReportActivity("Setting DUT to Internal Reference...")
            vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.INTERNAL)
            Thread.Sleep(1000)

            ' Starts as Failure and becomes Success only when statusResult is Success. The text is
            ' "Pass" or "Fail" to match.
            resultCode = ReturnCode.Failure
            Dim strTestResult As String = String.Empty
            If statusResult = ReturnCode.Success Then
                resultCode = ReturnCode.Success
                strTestResult = "Pass"
            End If
            If statusResult = ReturnCode.Failure Then
                strTestResult = "Fail"
            End If
            ProgressBar = 95

            Call SaveResultsIntoDatabase(CBool(resultCode), CDbl(resultCode), strTestResult)

            Return resultCode

        Catch ex As ThreadAbortException
            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            Return ReturnCode.TestTerminated
        Catch exc As Exception
            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' Sends no DUT commands. Finally switches the generator output off while its session is open,
    ''' closes it, and returns the DUT to continuous sweep before closing it.
    ''' </summary>
    Public Function Ext10MHzInTestCheckLockStatus_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim fGen As IWaveformGenerator = DirectCast(args.Item(1), IWaveformGenerator)

        Try
            ProgressBar = 98

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            If Not fGen Is Nothing Then
                If fGen.IsSessionOpen Then
                    fGen.SetOutputState(InstrumentObject.State.OFF)
                End If
                Call fGen.CloseSession()
                'Dispose of the instrument class 
                fGen = Nothing
            End If

            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ProgressBar = 0
        End Try
    End Function
#End Region

#Region "Harmonic Spurious & Offset"

#Region "Receiver Mode"

    ''' <summary>
    ''' Entry point for the harmonic test in receiver mode, dispatched by name through
    ''' MultipleMeasurements with the "HarmonicsOffsetReceiverModeTest" prefix.
    ''' </summary>
    Public Function HarmonicsOffsetReceiverModeTest() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function

    ''' <summary>
    ''' Does the entire measurement. It checks the stored receiver calibration, builds a
    ''' user-defined ratio trace driven from one port, recalls a calibration file, and enables
    ''' receiver calibration. It then switches to multiple-source mode with the spec multiplier and
    ''' divisor, normalizes against a stored memory trace, and fetches one sweep of frequency and
    ''' formatted data. That data goes into args (0 analyzer, 1 frequencies, 2 formatted values) for
    ''' Iterate to evaluate without sweeping again.
    ''' </summary>
    Public Function HarmonicsOffsetReceiverModeTest_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = Nothing

        Try
            ProgressBar = 1
            Dim specRow As DataRow = GetSpecsRow("TestDescription,MeasurementDescription,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Measurement,Stimulas,SParameter")
            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specNoPoints As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                     'NoPoints
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(1).Trim())                      'Ref Pos
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(2).Trim())                     'Ref Level
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(3).Trim())                       'Y-Scale
            Dim specIFBW As Int64 = Convert.ToInt64(specStimulusValues(4).Trim())                  'IFBW 
            Dim specPort1Power As Double = Convert.ToDouble(specStimulusValues(5).Trim())                  'Port Power
            ' Fields 6 to 9 are text. Fields 7 and 8 are parsed as enum members with a leading
            ' underscore added, field 9 is parsed unchanged, and the last character of field 9 is
            ' the driving port number.
            Dim specTestSParam As String = Convert.ToString(specStimulusValues(6).Trim())                    'S-Param
            Dim specTestSParamMeas As String = Convert.ToString(specStimulusValues(7).Trim())                    'S-ParamMeas
            Dim specTestSParamMeas_1 As String = Convert.ToString(specStimulusValues(8).Trim())                    'S-ParamMeas-1
            Dim specTestSParamMeas_2 As String = Convert.ToString(specStimulusValues(9).Trim())                    'S-ParamMeas-2
            ' Field 10 is the receiver multiplier, 11 the divisor, and 12 the device number passed
            ' with both to the multiple-source calls.
            Dim specSParamChannelParam As Integer = Convert.ToInt32(specStimulusValues(10).Trim())              'Receiver Multiplier
            Dim specSParamChannel As Integer = Convert.ToInt32(specStimulusValues(11).Trim())              'Receiver Divisor
            Dim specSParamChannelParamDev As Integer = Convert.ToInt32(specStimulusValues(12).Trim())              'Multiple Source Device

            Dim specStartFreq As Decimal = Convert.ToDecimal(specStimulusValues(13).Trim())                      'Start Freq
            Dim specStopFreq As Decimal = Convert.ToDecimal(specStimulusValues(14).Trim())                      'Stop Freq
            Dim specTempPoints_1 As Integer = Convert.ToInt32(specStimulusValues(15).Trim())                'TempPoints-1 
            Dim specCalDirectory As String = Convert.ToString(specStimulusValues(16).Trim())                    'Cal Std Dir 
            Dim specCalStdFile As String = Convert.ToString(specStimulusValues(17).Trim())                    'Cal Std File

            ' Multisource parameters
            Dim portNo As Integer = Convert.ToInt32(specTestSParamMeas_2.Substring(specTestSParamMeas_2.Length - 1, 1))
            Dim channel As Integer = 1
            ' Joins fields 7 and 8 with an underscore; for example, "A" and "B" give "A_B". The
            ' calibration check below uses this name.
            Dim calStateName As String = String.Concat(specTestSParamMeas, "_", specTestSParamMeas_1)

            'Check if Cal Spec is valid, by receiving calibration state
            If ValidateReceiverCalibrationDate(specTempPoints_1, calStateName) = True Then
                ReportError("Receiver calibration invalid.Run the receiver calibration and re-run the Harmonic Test.")
                Throw New OperationCanceledException("Receiver calibration invalid.Run the receiver calibration and re-run the Harmonic Test.")
            End If
            ProgressBar += 5

            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get test prompt user instructions from Database")
            End If
            ProgressBar += 4

            vna = New Rendalor_MS46000x(devInfo.InterfaceType, devInfo.InterfaceAddress)
            ReportActivity("Opening DUT session...")
            ' The DUT is built directly from its address and opened with a 10000 timeout value, as
            ' in ExtTriggerOutTest.
            vna.OpenSession(10000, False, True)
            ProgressBar += 5

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset()
            ProgressBar += 5

            ReportActivity("Setting ShockLine Start and Stop frequencies...")
            ' The range comes from stimulus fields 13 and 14 in MHz, not from the StartFreq and
            ' StopFreq columns. The same two values are reused for the multiple-source range
            ' below.
            vna.SetStartFreq(specStartFreq, FrequencyUnit.MHz)
            vna.SetStopFreq(specStopFreq, FrequencyUnit.MHz)
            ProgressBar += 10

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(channel, Rendalor_MS46000x.SweepType.Linear)

            ' The literal "SKIP" is passed in place of an S-parameter. The user-defined parameter
            ' is set explicitly on the next call.
            SetDUTSngTraceLayoutFormatSParamResponse(vna, "SKIP", Rendalor_MS46000x.DisplayType.LogMagnitude, "Log-Mag")
            ReportActivity("Setting user defined Parameter type to: " & specTestSParam & " " & specTestSParamMeas_2 & " Driving...")
            ' Trace 1 becomes a user-defined parameter built from fields 7 and 8, each prefixed
            ' with "_", and driven from field 9. Every Enum.Parse here is case-sensitive.
            vna.SetMeasurementParameter(1, 1, CType(16, Rendalor_MS46000x.MeasurementParameter), [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), String.Concat("_", specTestSParamMeas)), [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), String.Concat("_", specTestSParamMeas_1)), [Enum].Parse(GetType(Rendalor_MS46000x.MeasurementParameter), specTestSParamMeas_2))
            ProgressBar += 15

            ReportActivity("Setting DUT Y Scale to " & specYScale.ToString(locale) & " dB...")
            vna.SetTracePerDivScale(channel, 1, specYScale)
            ReportActivity("Setting DUT Reference Level to " & specRefLevel.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(channel, 1, specRefLevel)
            ProgressBar += 5

            ReportActivity("Setting DUT Reference Position to " & specRefPos.ToString() & " dB...")
            vna.SetTraceReferencePosition(channel, 1, specRefPos)
            ReportActivity("Setting datapoints to " & specNoPoints & " with CW mode off...")
            vna.SetSweepPoint(channel, specNoPoints)
            ' A two-second pause after changing the point count, before the IFBW is applied.
            Thread.Sleep(2000)
            ReportActivity("Setting DUT IF Bandwidth to " & specIFBW.ToString() & " Hz...")
            vna.SetIFBW(channel, specIFBW)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            vna.SetSmoothingState(channel, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(channel, InstrumentObject.State.OFF)
            ProgressBar += 10

            Dim port As Integer = 0
            Dim power As Integer = 0
            ' Pairs the ports: 1 with 2 and 3 with 4. For example, portNo 2 gives port 1. Any
            ' other port number aborts with ArgumentException.
            Select Case portNo
                Case 1
                    port = 2
                Case 2
                    port = 1
                Case 3
                    port = 4
                Case 4
                    port = 3
                Case Else
                    Throw New ArgumentException("Invalid PORT value for this test '" & portNo & "'")
            End Select
            power = 0
            ReportActivity("Setting DUT Port" & portNo.ToString() & " Power to " & specPort1Power & " dBm...")
            ' The driving port gets the spec power; its partner port is set to 0 dBm.
            vna.SetPortPower(channel, portNo, specPort1Power)
            ReportActivity("Setting DUT Port" & port.ToString() & " Power to " & power.ToString() & " dBm...")
            vna.SetPortPower(channel, port, power)

            ReportActivity("Disabling IF Gain Cal ...")
            ' IF gain calibration is turned off before the receiver calibration file is recalled.
            vna.SetIfCalState(InstrumentObject.State.OFF)

            ' Path.Combine joins fields 16 and 17, adding a separator between them when needed, to
            ' form the file the DUT recalls.
            Dim fullname As String = System.IO.Path.Combine(specCalDirectory, specCalStdFile)
            ReportActivity("Recalling Receiver Cal file " & fullname & "...")
            vna.RecallCalibrationFile(fullname)
            ' The three-second pause follows the recall, before the receiver calibration state is
            ' changed.
            Thread.Sleep(3000)
            ProgressBar += 10

            ReportActivity("Set receiver calibration state to ON...")
            ' Receiver calibration is enabled for the field 7 term and then read back. An OFF
            ' reply aborts the test and asks for the receiver calibration to be run first.
            vna.SetReceiverCalState(channel, InstrumentObject.State.ON, [Enum].Parse(GetType(Rendalor_MS46000x.UserDefNumerator), specTestSParamMeas))

            ReportActivity("Get receiver calibration state...")

            Dim getReceiverCalState As InstrumentObject.State = vna.GetReceiverCalState(channel, [Enum].Parse(GetType(Rendalor_MS46000x.UserDefNumerator), specTestSParamMeas))
            If getReceiverCalState = InstrumentObject.State.OFF Then
                ReportError("Receiver calibration state is set off. Please run the receiver calibration and re-run the Harmonic Test.")
                Throw New OperationCanceledException("Receiver calibration state is set off. Please run the receiver calibration and re-run the Harmonic Test.")
            End If
            ReportActivity("DUT receiver calibration is set ON....")

            ReportActivity("Setting DUT Receiver configuration mode to Multiple Source...")
            ' Multiple-source mode is selected before its offsets, range and setup-done steps,
            ' which all address the same channel.
            vna.SetReceiverConfiguration(channel, Rendalor_MS46000x.ReceiverConfiguration.MultiSource)
            ProgressBar += 10

            'clear previous offsets
            ReportActivity("Clear Multiple Source Offsets...")
            ' Earlier offsets are cleared, then the multiple-source range is set to the same MHz
            ' values as the sweep and committed with setup-done.
            vna.ClearMultipleSourceOffset(channel)

            ReportActivity("Setting Multiple Source Start/Stop Frequencies...")
            vna.SetMultipleSourceStartFreq(channel, specStartFreq, FrequencyUnit.MHz)
            vna.SetMultipleSourceStopFreq(channel, specStopFreq, FrequencyUnit.MHz)

            ReportActivity("Setting multiple source setup to DONE...")
            vna.SetMultipleSourceSetupDone(channel)

            ' Normalize using Trace Memory 
            ReportActivity("Normalizing trace ...")
            ' Normalization order: sweep, store that trace in memory, set the math to division,
            ' then display the result. Sweeps from then on are shown relative to the trace
            ' captured here.
            vna.TriggerSweep()
            Thread.Sleep(500)

            ReportActivity("Storing Current trace to memory...")
            vna.StoreTraceToMemory(1)
            ReportActivity("Setting trace Math operation to division...")
            ' Current Trace divided by memory trace
            vna.SetTraceMemoryMathOperation(channel, Rendalor_MS46000x.MathOperation.DIV)

            ReportActivity("Displaying new normalized trace (current trace / memory trace)")
            ' display result of operation
            vna.SetTraceMemoryDisplayOperation(channel, Rendalor_MS46000x.TraceMemDisplayOp.DMM)
            ' Issue Trigger to DUT, Wait for Sweep Complete
            ReportActivity("Trigger Sweep...")
            vna.TriggerSweep()
            Thread.Sleep(500)
            ProgressBar += 10

            'Set  MS Receiver Multiplier and Divisor
            ReportActivity("Setting multiple source receiver multiplier to " & specSParamChannelParam.ToString() & "...")
            ' The multiplier and divisor are applied only after the memory trace is stored. The
            ' trace read at the end is therefore the multiplied or divided response divided by the
            ' one captured before.
            vna.SetMultipleSourceReceiverMultiplier(channel, specSParamChannelParamDev, specSParamChannelParam)

            ReportActivity("Setting multiple source receiver divisor to " & specSParamChannel.ToString() & "...")
            vna.SetMultipleSourceReceiverDivisor(channel, specSParamChannelParamDev, specSParamChannel)

            ReportActivity("Setting multiple source setup to DONE...")
            vna.SetMultipleSourceSetupDone(channel)

            ReportActivity("Get DUT receiver configuration mode...")
            ' Read-back of the receiver mode. STANDARD means multiple-source mode was not kept,
            ' and the test aborts.
            Dim dutReceiverConfigurationState As Rendalor_MS46000x.ReceiverConfiguration = vna.GetReceiverConfiguration(channel)
            If dutReceiverConfigurationState = Rendalor_MS46000x.ReceiverConfiguration.STANDARD Then
                ReportError("Receiver configuration set to standard S-parameters mode. Exit test...")
                Throw New OperationCanceledException("Receiver configuration set to standard S-parameters mode. Exit Test...")
            End If
            ReportActivity("DUT receiver configuration set to mutiple source mode....")
            ' Issue Trigger to DUT, Wait for Sweep Complete
            ReportActivity("Trigger Sweep after setting multi source setup done...")
            vna.TriggerSweep()
            Thread.Sleep(500)
            Dim getFrequencyData() As Double = Nothing
            Dim getFormattedData() As Double = Nothing
            ReportActivity("Retrieving current trace data...")
            ' Both arrays start as Nothing and are filled by the helper from one sweep of the
            ' active trace. Iterate indexes the frequency array with the formatted array's
            ' indexes, so both must have the same length.
            GetFormattedSweepFrequencyValuesAndSingleDataOnActiveTrace(vna, channel, specNoPoints, getFrequencyData, getFormattedData)
            ProgressBar += 3

            ' Order matters: Iterate and Terminate read the analyzer at 0, frequencies at 1 and
            ' formatted data at 2.
            args.Add(vna)
            args.Add(getFrequencyData)
            args.Add(getFormattedData)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ReportError(exc.Message)			' Insert Error message into Test Report
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ProgressBar = 0
        End Try
    End Function

    ''' <summary>
    ''' Evaluates the trace captured by Initialize; the DUT is not swept again. Points whose
    ''' frequency lies inclusively between the spec StartFreq and StopFreq are graphed and saved.
    ''' The lowest and highest values in that window are found, and the test fails if the lowest is
    ''' below LowerLimit or the highest above UpperLimit.
    ''' </summary>
    Public Function HarmonicsOffsetReceiverModeTest_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        ' Casts by position from Initialize's args. The arrays are used as captured, with no copy
        ' made.
        Dim getFrequencyData() As Double = DirectCast(args.Item(1), Double())
        Dim getFormattedData() As Double = DirectCast(args.Item(2), Double())
        Try
            ProgressBar = 20
            ' Get Specs 
            Dim specRow As DataRow = GetSpecsRow("StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,TestDescription,MeasurementDescription,Stimulas,SParameter")

            If specRow Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If
            Dim specStimulusValues() As String = Split(specRow("Stimulas").ToString, ",")
            Dim specStartFreq As Integer = Convert.ToInt32(specStimulusValues(0).Trim())                      'Start Freq
            Dim specCutFreq As Double = Convert.ToDouble(specStimulusValues(1).Trim())   'Cut off  Freq
            ProgressBar += 3

            Dim specSParam As String = specRow("SParameter").ToString() 'SParameter
            Dim specTestDescription As String = specRow("TestDescription").ToString()
            Dim specMeasDescription As String = specRow("MeasurementDescription").ToString()
            Dim specUL As Double = Convert.ToDouble(specRow("UpperLimit"))
            Dim specLL As Double = Convert.ToDouble(specRow("LowerLimit"))
            Dim specStartFreq_1 As Decimal = Convert.ToDecimal(specRow("StartFreq"))
            Dim specStartFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StartFreqUnits")), True)
            Dim specStartFreqInHertz_1 As Decimal = ConvertToHertz(specStartFreq_1, specStartFreqUnit)

            Dim specStopFreq_1 As Decimal = Convert.ToDecimal(specRow("StopFreq"))
            Dim specStopFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRow("StopFreqUnits")), True)
            Dim specStopFreqInHertz_1 As Decimal = ConvertToHertz(specStopFreq_1, specStopFreqUnit)

            Dim Harmonic1 As Double = 0
            Dim Harmonic1Freq As Double = 0

            Dim Harmonic2 As Double = 0
            Dim Harmonic2Freq As Double = 0

            Dim specStartFrqCheck As Decimal = 0
            Dim DataPointIndexStart As Integer = 0
            Dim numCheck As Boolean = True


            Dim dataPoints As New List(Of Double)
            Dim frequencyPoints As New List(Of Double)
            Dim lowerLines As New List(Of Double)
            Dim upperLines As New List(Of Double)

            Dim strdFreq As Decimal = 0
            For i As Integer = 0 To getFormattedData.Length - 1
                strdFreq = CDec(getFrequencyData(i))
                ' Frequency in MHz, used for the graph and file axis. The window test on the next
                ' lines compares in hertz.
                specStartFrqCheck = strdFreq / 1000000
                'Determine the min. and max. points. then determine hamonics relative to these points.
                If specStartFreqInHertz_1 <= strdFreq AndAlso specStopFreqInHertz_1 >= strdFreq Then
                    dataPoints.Add(Math.Round(CDbl(getFormattedData(i)), 2))
                    frequencyPoints.Add(Math.Round(CDbl(specStartFrqCheck), 6))
                    lowerLines.Add(specLL)
                    upperLines.Add(specUL)

                    ' The first point in the window seeds both the minimum (Harmonic1) and the
                    ' maximum (Harmonic2), along with their frequencies in MHz.
                    If numCheck = True Then
                        Harmonic1 = Math.Round(getFormattedData(i), 2)
                        Harmonic2 = Math.Round(getFormattedData(i), 2)

                        Harmonic1Freq = Math.Round(getFrequencyData(i) / 1000000, 6)
                        Harmonic2Freq = Math.Round(getFrequencyData(i) / 1000000, 6)
                        numCheck = False
                    Else
                        ' ElseIf means a point that lowers the minimum is not also tested against
                        ' the maximum. A value equal to either extreme changes neither.
                        If getFormattedData(i) < Harmonic1 Then
                            Harmonic1 = Math.Round(getFormattedData(i), 2)
                            Harmonic1Freq = Math.Round(getFrequencyData(i) / 1000000, 6)
                        ElseIf getFormattedData(i) > Harmonic2 Then
                            Harmonic2 = Math.Round(getFormattedData(i), 2)
                            Harmonic2Freq = Math.Round(getFrequencyData(i) / 1000000, 6)
                        End If
                    End If
                End If


                'index the data points for lower trace limit data.
                If CDec(getFrequencyData(0)) <= strdFreq Then
                    DataPointIndexStart += 1
                End If

                If DataPointIndexStart > getFrequencyData.GetUpperBound(0) Then
                    Exit For
                End If

            Next i


            ReportActivity("Sending trace data to graph...")
            ' Sends only the points inside the window, with constant limit lines built in the
            ' loop, to the graph.
            ReportData(specTestDescription & " (" & specMeasDescription & ")", frequencyPoints.ToArray, dataPoints.ToArray, upperLines.ToArray, lowerLines.ToArray)
            Thread.Sleep(1500)
            Dim returnResult As ReturnCode
            ' A value exactly on a limit passes. If no point fell in the window, both extremes
            ' stay 0 and the result depends on how 0 compares with the limits.
            If Harmonic1 < specLL OrElse Harmonic2 > specUL Then
                returnResult = ReturnCode.Failure
            Else
                returnResult = ReturnCode.Success
            End If

            ReportActivity("Storing Trace data to measurement file...")
            ' The same windowed arrays go to the measurement file, with frequencies in MHz and
            ' magnitudes in dB.
            SaveTraceToText(measurementFileName, "Frequency (MHz)", frequencyPoints.ToArray, "Magnitude (dB)", dataPoints.ToArray, "UpperLimit", upperLines.ToArray, "LowerLimit", lowerLines.ToArray)
            ProgressBar = 95
            ' The minimum is the numeric result. The text fields carry both extremes and their
            ' frequencies, and the measurement file name is attached.
            Call SaveResultsIntoDatabase(CBool(returnResult), Harmonic1, "Min : " & Harmonic1.ToString() & " dB  Max : " & Harmonic2.ToString() & " dB", Harmonic1Freq, "Min : " & Harmonic1Freq.ToString() & " MHz  Max : " & Harmonic2Freq.ToString() & " MHz", measurementFileName)
            Return returnResult

        Catch ex As ThreadAbortException

            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            Return ReturnCode.TestTerminated

        Catch exc As Exception
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException
        Finally
            ProgressBar = 100
        End Try
    End Function

    ''' <summary>
    ''' Returns the DUT to continuous sweep and closes its session. The Finally block makes the same
    ''' call again, so it runs even if the first attempt throws.
    ''' </summary>
    Public Function HarmonicsOffsetReceiverModeTest_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)

        Try
            ProgressBar = 98
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            ProgressBar = 0
        End Try
    End Function

#End Region

#Region "Measure Harmonics Only Test (SPA)"

    ''' <summary>
    ''' Entry point for the harmonic distortion test using a spectrum analyzer, dispatched by name
    ''' through MultipleMeasurements with the "HarmonicDistortionUsingSPA" prefix.
    ''' </summary>
    Public Function HarmonicDistortionUsingSPA() As Integer
        Return MultipleMeasurements(Me, System.Reflection.MethodBase.GetCurrentMethod.Name)
    End Function

    ''' <summary>
    ''' Opens and presets the spectrum analyzer and the DUT. It locks the DUT to the external
    ''' reference and sets CW points and trace display. It configures the spectrum analyzer's
    ''' reference level, averaging, RBW, VBW and span, then waits up to 15 one-second polls for the
    ''' spectrum analyzer to lock to its external reference. Both instruments go into args: 0
    ''' analyzer, 1 spectrum analyzer.
    ''' </summary>
    Public Function HarmonicDistortionUsingSPA_Initialize(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim spa As SpectrumAnalyzer.Rendalor_HandHeld_SH = Nothing
        Dim extVNA As Rendalor_MS46000x = Nothing


        Try
            ProgressBar = 1
            Dim specRowSPA As DataRow = GetSpecsRow("TestDescription,MeasurementDescription,Stimulas,SpanFreq,SpanFreqUnits,RBW,RBWUnits,VBW,VBWUnits,SParameter")
            If specRowSPA Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If

            Dim specSpanFreq As Decimal = Convert.ToDecimal(specRowSPA("SpanFreq"))                      'Span Freq
            Dim specSpanFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRowSPA("SpanFreqUnits")), True)            'Span Freq Units
            Dim specSpanFreqInHertz As Decimal = ConvertToHertz(specSpanFreq, specSpanFreqUnit)
            ' RBW and VBW are whole numbers paired with parsed units, so a spec such as 100 with
            ' unit KHz is passed as 100 and the KHz unit, not converted to hertz.
            Dim specRBW As Long = Convert.ToInt64(specRowSPA("RBW"))                  'RBW in Hz or KHz
            Dim specRBWUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRowSPA("RBWUnits")), True)            'RBW Units
            Dim specVBW As Long = Convert.ToInt64(specRowSPA("VBW"))              'VBW in Hz or KHz
            Dim specVBWUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRowSPA("VBWUnits")), True)           'VBW Units


            Dim specSParam As String = specRowSPA("SParameter").ToString() 'SParameter  
            Dim specStimulusValues() As String = Split(specRowSPA("Stimulas").ToString, ",")
            Dim specYScale As Single = Convert.ToSingle(specStimulusValues(0).Trim())                       'Y-Scale
            Dim specRefLevel As Single = Convert.ToSingle(specStimulusValues(1).Trim())                     'Ref Level
            Dim specRefPos As Integer = Convert.ToInt32(specStimulusValues(2).Trim())                      'Ref Pos
            Dim specSPAAvgCnt As Integer = Convert.ToInt32(specStimulusValues(3).Trim())                  'SPA Avg Count

            ' open sessions, reset from gpib list.
            spa = DirectCast(GetSpectrumAnalyzers(assets, 1)(0), SpectrumAnalyzer.Rendalor_HandHeld_SH)
            extVNA = New Rendalor_MS46000x(devInfo.InterfaceType, devInfo.InterfaceAddress)

            ' The setup prompt runs before either session is opened. Cancel ends the test through
            ' the general catch with no instrument yet open.
            If ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Throw New NullReferenceException("Failed to get test prompt setup instructions from Database")
            End If

            ReportActivity("Opening Spectrum Analyzer session...")
            spa.OpenSession(150000, False, True)
            ReportActivity("Resetting SPA...")
            spa.Preset()
            ProgressBar += 20


            ReportActivity("Opening DUT session...")
            extVNA.OpenSession(100000, False, True)
            ReportActivity("Resetting DUT to default setup...")
            extVNA.Preset()
            ProgressBar += 20

            ' Set up DUT
            ReportActivity("Setting DUT Sweep type to Linear ...")
            extVNA.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)
            SetDUTSngTraceLayoutFormatSParamResponse(extVNA, specSParam, Rendalor_MS46000x.DisplayType.LogMagnitude, "Log-Mag-Phase")
            ProgressBar += 5

            ReportActivity("Setting DUT to External Reference...")
            ' The DUT is switched to external reference and read back after two seconds. Only an
            ' INTERNAL reply aborts.
            extVNA.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.EXTERNAL)
            ReportActivity("Wait 2 secs for DUT to recognize external reference signal...")
            System.Threading.Thread.Sleep(2000)

            ' Check that vna switched to external reference
            Dim refSourse As Rendalor_MS46000x.ReferenceSource = extVNA.GetReferenceSource()
            If refSourse = Rendalor_MS46000x.ReferenceSource.INTERNAL Then
                Throw New InstrumentException("Failed to switch DUT to External reference")
            End If


            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            extVNA.SetSmoothingState(1, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to ON...")
            ' Averaging is switched on here, unlike the other tests in this class, which turn it
            ' off.
            extVNA.SetAverageState(1, InstrumentObject.State.ON)

            ReportActivity("Setting No of CW datapoints to 17...")
            extVNA.SetCwSweepPoint(1, 17)
            ProgressBar += 10

            ' The second trace uses the spec reference level times ten, rounded to two places; for
            ' example, 2.5 becomes 25. Position and scale repeat the first trace's values.
            SetDUTRefPosRefLevYScaleResOnDualTraceType(extVNA, specRefPos, specYScale, specRefLevel, specRefPos, specYScale, CSng(Math.Round(specRefLevel * 10, 2)))
            ProgressBar += 10

            ReportActivity("Setting SPA reference level to " & specYScale.ToString() & " dBm...")
            ' The spectrum analyzer reference level is taken from stimulus field 0, the same value
            ' used as the DUT Y scale.
            spa.SetRefLevel(specYScale)
            ReportActivity("Setting trace mode to Averaging(" & specSPAAvgCnt.ToString() & ")...")
            spa.SetTraceAveragingCount(specSPAAvgCnt)
            ReportActivity("Setting RBW to " & specRBW.ToString() & " " & specRBWUnit.ToString() & "...")
            spa.SetRBW(specRBW, specRBWUnit)
            ReportActivity("Setting VBW to " & specVBW.ToString() & " " & specVBWUnit.ToString() & "...")
            spa.SetVBW(specVBW, specVBWUnit)
            ReportActivity("Setting SPA Frequency Span to " & specSpanFreq.ToString() & " " & specSpanFreqUnit.ToString() & "...")
            spa.SetFreqSpan(specSpanFreq, specSpanFreqUnit)

            ReportActivity("Verifying 10 MHz external reference is connected to SPA...")
            Dim isLocked As Boolean = False
            Dim loopCount As Integer = 0
            Dim maxLoopCount As Integer = 15
            ' Polls once a second. The loop ends as soon as IsLockedToExtRef returns True, or
            ' after 15 polls.
            Do
                Thread.Sleep(1000)
                isLocked = spa.IsLockedToExtRef()
                loopCount += 1
            Loop While loopCount < maxLoopCount AndAlso Not isLocked

            ' A lock found on the fifteenth poll passes, because isLocked is then True. Only 15
            ' polls with no lock raise the timeout.
            If loopCount = maxLoopCount AndAlso Not isLocked Then
                Throw New InstrumentException("Timed out before locking SPA to external reference")
            End If

            ' Order matters: Iterate and Terminate read the analyzer at 0 and the spectrum
            ' analyzer at 1.
            args.Add(extVNA)
            args.Add(spa)
            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Call ReturnVNAToContinuousSweepCloseDUTSession(extVNA)
            If Not spa Is Nothing Then
                spa.CloseSession()
                spa = Nothing
            End If

            Return ReturnCode.TestTerminated

        Catch exc As Exception

            Call ReturnVNAToContinuousSweepCloseDUTSession(extVNA)
            If Not spa Is Nothing Then
                spa.CloseSession()
                spa = Nothing
            End If

            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            ' Unlike the other Initialize functions, Finally leaves progress at 100. Iterate
            ' resets it to 20.
            ProgressBar = 100
        End Try
    End Function
    ''' <summary>
    ''' For each fundamental frequency in the test-point rows that lies within the spec range, the
    ''' DUT is placed on that CW frequency. The spectrum analyzer reads the fundamental, checks it
    ''' against the expected port power, and corrects it for cable loss. It then reads the harmonic
    ''' at the stimulus-field-4 multiple with the same correction. The harmonic-minus-fundamental
    ''' delta in dBc is judged per point against that row's limits, and all point results are saved
    ''' together in one table.
    ''' </summary>
    Public Function HarmonicDistortionUsingSPA_Iterate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim spa As SpectrumAnalyzer.Rendalor_HandHeld_SH = DirectCast(args.Item(1), SpectrumAnalyzer.Rendalor_HandHeld_SH)

        Try
            ProgressBar = 20
            Dim specRowVNA As DataRow = GetSpecsRow("TestDescription,MeasurementDescription,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Stimulas")
            If specRowVNA Is Nothing Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If

            Dim specStartFreq As Decimal = Convert.ToDecimal(specRowVNA("StartFreq"))                      'Start Freq
            Dim specStartFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRowVNA("StartFreqUnits")), True)            'Start Freq Units
            Dim specStartFreqInHertz As Decimal = ConvertToHertz(specStartFreq, specStartFreqUnit)
            Dim specStopFreq As Decimal = Convert.ToDecimal(specRowVNA("StopFreq"))                      'Stop Freq
            Dim specStopFreqUnit As FrequencyUnit = [Enum].Parse(GetType(FrequencyUnit), Convert.ToString(specRowVNA("StopFreqUnits")), True)           'Stop Freq UNits
            Dim specStopFreqInHertz As Decimal = ConvertToHertz(specStopFreq, specStopFreqUnit)
            ' The stop frequency is clamped to the DUT's own stop. For example, a 9 GHz spec on an
            ' analyzer ending at 8.5 GHz tests only up to 8.5 GHz.
            Dim dutMaxStopFreq As Decimal = vna.GetStopFreq
            If specStopFreqInHertz > dutMaxStopFreq Then
                specStopFreqInHertz = dutMaxStopFreq
            End If
            Dim specTestDescription As String = specRowVNA("TestDescription").ToString()
            Dim specMeasDescription As String = specRowVNA("MeasurementDescription").ToString()

            Dim specStimulusValuestVNA() As String = Split(specRowVNA("Stimulas").ToString, ",")
            ' Field 4 multiplies the fundamental to give the harmonic frequency, field 5 is the
            ' high-fidelity flag, field 6 is the DUT port number, and field 7 is its power.
            Dim specSPANumAver As Double = Convert.ToDouble(specStimulusValuestVNA(4).Trim())                  'Harmonic Order
            ' Convert.ToBoolean accepts only "True" or "False" text, in any case; any other value
            ' raises FormatException.
            Dim specHighFidelityMode As Boolean = Convert.ToBoolean(specStimulusValuestVNA(5).Trim())
            Dim specResolution As Integer = Convert.ToInt32(specStimulusValuestVNA(6).Trim())                  'DUT Port
            Dim specSPAPower_1 As Double = Convert.ToDouble(specStimulusValuestVNA(7).Trim())                  'DUT Port Power
            Dim cableLoss As Double = Convert.ToDouble(specStimulusValuestVNA(8).Trim())                  'Channel and cabling losses
            Dim specMeasured_2_3ghz_GHz As Double = Convert.ToDouble(specStimulusValuestVNA(9).Trim())                  'cable Loss Measured at (GHz)
            Dim specMeasured_2_3ghz_loss As Double = Convert.ToDouble(specStimulusValuestVNA(10).Trim())                  'cable Loss
            Dim specThresholdMargin As Double = Convert.ToDouble(specStimulusValuestVNA(11).Trim())                  'Threshold Margin (+/- Db)
            ProgressBar += 5

            Dim dtFreq As New DataTable

            If adapter.GetTestPoints(dtFreq, testID) = False Then
                ReportError("Failed to connect to Database and retrieve fundamental frequency datapoint table.")
                Throw New NullReferenceException("Failed to connect to Database and retrieve fundamental frequency datapoint table.")
            End If
            If dtFreq.Rows.Count = 0 Then
                ReportError("Fundamental frequency  test points not available for Test. Please check fundamental frequency testpoints table in Database or contact Test Engineer for further assistance.")
                Throw New NullReferenceException("No fundamental frequency tests points available for test in database.")
            End If

            ReportActivity("Setting DUT to High Fidelity Mode...")
            ' High fidelity mode is set from the spec and read back. A read-back that differs from
            ' the request in either direction aborts the test.
            If specHighFidelityMode = True Then
                vna.SetHighFidelityModeState(1, InstrumentObject.State.ON)
            Else
                vna.SetHighFidelityModeState(1, InstrumentObject.State.OFF)
            End If
            Dim dutHighFidelityMode As InstrumentObject.State = vna.GetHighFidelityModeState(1)
            If specHighFidelityMode = True AndAlso dutHighFidelityMode = InstrumentObject.State.OFF Then
                Throw New InstrumentException("Failed to set the DUT to High Fidelity Mode ON.")
            End If

            If specHighFidelityMode = True AndAlso dutHighFidelityMode = InstrumentObject.State.ON Then
                ReportActivity("DUT set to High Fidelity Mode ON...")
            End If

            If specHighFidelityMode = False AndAlso dutHighFidelityMode = InstrumentObject.State.ON Then
                Throw New InstrumentException("Failed to set the DUT to High Fidelity Mode OFF.")

            End If

            If specHighFidelityMode = False AndAlso dutHighFidelityMode = InstrumentObject.State.OFF Then
                ReportActivity("DUT set to High Fidelity Mode OFF...")
            End If
            ProgressBar += 5

            Dim dutSBD As Double = 0
            Dim oorDwb As Double = 0
            Dim maxDelta As Double = 0
            Dim behFreq As Double = 0

            Dim getEvals As New List(Of Double)
            Dim oorFrequency As New List(Of Double)
            Dim dataPoints As New List(Of Decimal)
            Dim frequencyPoints As New List(Of Double)
            Dim lowerLines As New List(Of Double)
            Dim upperLines As New List(Of Double)

            ' Two integer divisions. Progress starts at 30 (20 + 5 + 5), so with four rows each
            ' row adds (94 - 30) \ 4 \ 2 = 8.
            Dim ProgressBarTemp As Single = (94 - ProgressBar) \ dtFreq.Rows.Count \ 2
            Dim progCount As Single = ProgressBar
            Dim iCount As Integer = 0

            ' Return Status
            Dim testStatus As ReturnCode = ReturnCode.Success

            ' Get Empty Columns specifically those changed by this tests evaluations
            Dim dtTempResult As New DataTable
            ' Supplies an empty table with the TestPointResults columns. Each measured point adds
            ' a row to it, and the whole table is saved at the end.
            If Not adapter.GetTableColumnSchema(dtTempResult, "TestPointResults") Then 'Specification table should not be empty
                Throw New NullReferenceException("TestPointsResults table schema does not exist.")
            End If

            ReportActivity("Setting DUT Port" & specResolution.ToString() & " Power to " & specSPAPower_1.ToString() & " dBm...")
            ' specResolution is used as the port number; the spec power for that port is also the
            ' centre of the threshold window below.
            vna.SetPortPower(1, specResolution, specSPAPower_1)

            ReportActivity("Setting DUT CW Sweep mode state to ON...")
            vna.SetCwSweepModeState(1, InstrumentObject.State.ON)

            ReportActivity("Setting DUT to continuous sweep mode...")
            vna.SetHoldFunction(1, VectorNetworkAnalyzer_Base.HoldMode.Continuous)

            Dim newRow As DataRow

            ' set dut to cw, marker to cw for zero span data point
            For Each drFreq As DataRow In dtFreq.Rows
                Dim startFrequency = New Decimal(0)
                Dim startFreq As Decimal = GetFrequencyInHertz(startFrequency, drFreq, "Parameter1")

                ' Test Against SPA Frequency Limitations of 2500 MHz Maximum
                If (specStartFreqInHertz <= startFreq) AndAlso (specStopFreqInHertz >= startFreq) Then
                    dataPoints.Add(startFreq)
                    frequencyPoints.Add(CDbl(startFreq / 1000000))

                    ReportActivity("Setting DUT Start Frequency to " & startFreq.ToString & " Hz...")
                    ' The DUT start frequency and its CW frequency are both set to the
                    ' fundamental, and the spectrum analyzer is centred on the same value.
                    vna.SetStartFreq(1, startFreq, VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)
                    ReportActivity("Setting DUT CW Frequency to " & startFreq.ToString & " Hz...")
                    vna.SetCwFreq(1, startFreq, VectorNetworkAnalyzer_Base.FrequencyUnit.Hz)
                    ReportActivity("Setting SPA Center Frequency to " & startFreq.ToString & " Hz...")
                    spa.SetCenterFreq(startFreq, InstrumentObject.FrequencyUnit.Hz)
                    ' Measure and get fundamental peak
                    ReportActivity("Reading peak value...")
                    Dim fdMkrPwr As Double = 0
                    Dim FdTrMkrFrq As Decimal = startFreq
                    '--- Fundemental value at first only
                    ReportActivity("Set Harmonic Order to 1")
                    ' The marker is placed at the fundamental and the peak read after a full
                    ' sweep. This raw reading is what the threshold check uses.
                    fdMkrPwr = GetPeakValues(spa, FdTrMkrFrq)
                    dutSBD = startFreq / 1000000
                    Dim calFdMrkFreqUL As Double = specSPAPower_1 + specThresholdMargin
                    Dim calFdMrkFreqLL As Double = specSPAPower_1 - specThresholdMargin
                    ReportActivity("Checking Threshold limits...")
                    ' The window is the port power plus or minus the margin. For example, -10 dBm
                    ' with a 3 dB margin accepts -13 to -7 dBm; anything outside aborts the whole
                    ' test.
                    If fdMkrPwr < calFdMrkFreqLL OrElse fdMkrPwr > calFdMrkFreqUL Then
                        Throw New InstrumentException("Failed threshold level check." & vbNewLine & "Check setup and RF cabling and run the test again.")
                    End If

                    'Adjust sa output for cable loss.
                    ' Frequency var is mhz
                    CalculateCableLosses(fdMkrPwr, dutSBD, cableLoss, specMeasured_2_3ghz_GHz, specMeasured_2_3ghz_loss)

                    ' From here fdMkrPwr is the cable-corrected fundamental. The spectrum analyzer
                    ' moves to the harmonic: for example, 500 MHz with a multiplier of 2 is
                    ' centred on 1000 MHz.
                    ReportActivity("Setting SPA Center Frequency to " & (CDec(specSPANumAver) * startFreq).ToString & " Hz...")
                    spa.SetCenterFreq(CDec(specSPANumAver) * startFreq, InstrumentObject.FrequencyUnit.Hz)
                    ReportActivity("Reading peak value...")
                    Dim DefaultDataValue As Decimal = startFreq * CDec(specSPANumAver)
                    Dim fdDEFMkrPwr As Double = 0
                    '--- Harmonic value at Harmonic Level  
                    ReportActivity("Set Harmonic Order to " & specSPANumAver.ToString())
                    fdDEFMkrPwr = GetPeakValues(spa, DefaultDataValue)
                    oorDwb = DefaultDataValue / 1000000
                    ' The harmonic reading gets the same cable-loss correction, evaluated at the
                    ' harmonic frequency in MHz.
                    CalculateCableLosses(fdDEFMkrPwr, oorDwb, cableLoss, specMeasured_2_3ghz_GHz, specMeasured_2_3ghz_loss)
                    oorFrequency.Add(oorDwb)
                    ' Harmonic minus fundamental, rounded to 0.1 dB. For example, -60.4 dBm
                    ' against -10.2 dBm gives -50.2 dBc.
                    Dim specNumber As Double = Math.Round(fdDEFMkrPwr - fdMkrPwr, 1)
                    ReportActivity("Delta power " & specNumber.ToString() & " dBc...")

                    getEvals.Add(specNumber)

                    ' Tracks the highest delta, the one closest to the fundamental, together with
                    ' its fundamental frequency in MHz. The first measured point seeds both
                    ' values.
                    If iCount = 0 Then
                        maxDelta = specNumber
                        behFreq = dutSBD
                    Else
                        If specNumber > maxDelta Then
                            maxDelta = specNumber
                            behFreq = dutSBD
                        End If
                    End If
                    ' Limits come from each test-point row, not from the spec row, so different
                    ' frequencies can have different limits.
                    Dim testPointLL As Double = CDbl(drFreq("TestPointTestSpecLowerLimit"))
                    Dim testPointUL As Double = CDbl(drFreq("TestPointTestSpecUpperLimit"))
                    lowerLines.Add(testPointLL)
                    upperLines.Add(testPointUL)

                    ReportActivity("Sending trace data to graph...")
                    ReportData(specTestDescription & " (" & specMeasDescription & ")", dutSBD, specNumber, testPointUL, testPointLL)

                    ' One result row per measured point, keyed by its TestPointID. It is saved
                    ' with the final SaveResultsIntoDatabase call.
                    newRow = dtTempResult.NewRow
                    newRow("TestPointID") = drFreq("TestPointID")
                    newRow("Result") = specNumber
                    dtTempResult.Rows.Add(newRow)

                    iCount += 1
                    progCount += ProgressBarTemp
                    ProgressBar = CInt(progCount)
                    ' The first non-Success point status sticks as the test status; later Success
                    ' results do not clear it.
                    Dim pointStatus As ReturnCode = EvaluateTestPointResult(specNumber, CLng((drFreq("TestPointID"))))
                    If testStatus = ReturnCode.Success Then
                        testStatus = pointStatus
                    End If
                End If
            Next drFreq
            Thread.Sleep(1500)
            ProgressBar = 95
            ' The highest delta and its frequency are the headline result; the per-point table
            ' carries every measured value.
            SaveResultsIntoDatabase(CBool(testStatus), maxDelta, "Max : " & maxDelta.ToString() & " dBc", behFreq, "Max : " & behFreq.ToString() & " MHz", "", dtTempResult)
            ' Sweep mode is returned to continuous here after GetPeakValues set it to single for each reading.
            spa.SetSweepMode(SpectrumAnalyzer_Base.SweepModeEnum.Continuous_Sweep)

            Return testStatus
        Catch ex As ThreadAbortException
            ' On errors the DUT is returned to continuous sweep and closed, and the spectrum
            ' analyzer session is closed only if it is open.
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            If Not spa Is Nothing Then
                If spa.IsSessionOpen Then
                    spa.CloseSession()
                End If
                spa = Nothing
            End If
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            If Not spa Is Nothing Then
                If spa.IsSessionOpen Then
                    spa.CloseSession()
                End If
                spa = Nothing
            End If
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException
        Finally
            ProgressBar = 100
        End Try
    End Function

    ''' <summary>
    ''' Returns the DUT to continuous sweep and closes it, then in Finally repeats that call and
    ''' closes the spectrum analyzer if its session is open.
    ''' </summary>
    Public Function HarmonicDistortionUsingSPA_Terminate(ByVal iteration As Integer, ByRef args As List(Of Object)) As Integer
        Dim resultCode As ReturnCode = ReturnCode.ErrorCode
        Dim vna As Rendalor_MS46000x = DirectCast(args.Item(0), Rendalor_MS46000x)
        Dim spa As SpectrumAnalyzer.Rendalor_HandHeld_SH = DirectCast(args.Item(1), SpectrumAnalyzer.Rendalor_HandHeld_SH)

        Try
            ProgressBar = 98

            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)

            Return ReturnCode.Success
        Catch ex As ThreadAbortException
            Return ReturnCode.TestTerminated
        Catch exc As Exception
            ReportError(exc.Message)
            Return ReturnCode.RunTimeException				' Failure status of test code.
        Finally
            Call ReturnVNAToContinuousSweepCloseDUTSession(vna)
            If Not spa Is Nothing Then
                If spa.IsSessionOpen Then
                    spa.CloseSession()
                End If
                spa = Nothing
            End If

            ProgressBar = 0
        End Try
    End Function

    ' Take Sweep Measurement
    Public Function SweepAndWait(ByRef extSPA As SpectrumAnalyzer.Rendalor_HandHeld_SH, ByVal timeoutInSeconds As Integer) As Boolean
        ' Triggers one spectrum analyzer sweep and polls IsSweepComplete once a second until it is
        ' done or timeoutInSeconds polls have passed. It returns False with a reported error on
        ' timeout, and True otherwise. While waiting it nudges ProgressBar so the bar keeps moving
        ' during long sweeps.
        extSPA.TriggerSweep()
        Thread.Sleep(1000)
        ReportActivity("Waiting for full sweep...")

        Dim isSweepComplete As Boolean = False
        Dim sweepElapsedTimeInSeconds As Integer = 0
        ' The loop stops once elapsed equals the timeout, with no further check at that point.
        ' With a timeout of 120, the sweep must be seen complete within 120 one-second waits. A
        ' timeout of 0 returns False without polling.
        Do While Not isSweepComplete AndAlso sweepElapsedTimeInSeconds < timeoutInSeconds

            isSweepComplete = extSPA.IsSweepComplete()

            If isSweepComplete = False Then
                Thread.Sleep(1000)
                sweepElapsedTimeInSeconds += 1
                ' The bar moves up one step per second but drops back to 50 once it passes 95, so
                ' long waits never reach 100.
                If ProgressBar > 95 Then          ' 95% Full <- controls color...then reset to 50% !
                    ProgressBar = 50              ' So DON'T let bar increase after this point -
                Else
                    ProgressBar += 1            ' as the ISSUE is between 95% & 100% ?!?!?
                End If
            End If
        Loop

        ' Check to see if sweep timed out.
        If sweepElapsedTimeInSeconds = timeoutInSeconds Then
            ' The timeout is reported here. GetPeakValues turns the False result into an
            ' InstrumentException.
            ReportError("Sweep timed out after " + timeoutInSeconds.ToString() + " seconds")
            Return False
        End If
        Return True
    End Function

    ' Get value at specified frequency
    Public Function GetPeakValues(ByVal extSPA As SpectrumAnalyzer.Rendalor_HandHeld_SH, ByVal frequencyInHz As Decimal) As Double
        ' Puts marker 1 at the requested frequency, selects positive-peak detection, sets the
        ' sweep mode, waits up to 120 s for a full sweep, and returns the marker's level as a
        ' Double. The level is also logged with the frequency in MHz.
        Dim returnValue As Double = 0
        Dim maxAmp As Decimal = 0

        ' The marker is placed before the sweep, so its reading after the sweep is taken at the
        ' requested frequency.
        extSPA.SetMarkerToXValue(1, frequencyInHz, "Hz")
        ' To prevent picket fencing
        extSPA.SetDetectionMethod(SpectrumAnalyzer.Rendalor_HandHeld_SH.DetectionMethodEnum.POSitive)
        'To prevent RF control error
        extSPA.SetSweepMode(CType(0, SpectrumAnalyzer_Base.SweepModeEnum))
        ' Wait for full sweep.
        If Not SweepAndWait(extSPA, 120) Then
            Throw New InstrumentException("SPA failed to complete sweep.")
        End If

        ' PEAK value
        Dim txtDbm As String = String.Empty
        ' Marker 1 is read as a Decimal, logged, and converted to Double for the caller.
        maxAmp = extSPA.GetMarkerYValue(1)
        txtDbm = "Frequency: " & (CDec(frequencyInHz / 1000000)).ToString() & " MHz   Measured Level = " & maxAmp.ToString & " dBm..." & vbCrLf
        ReportActivity(txtDbm)
        returnValue = CDbl(maxAmp)

        Return returnValue
    End Function

    ' Sub routine to claculate cable losses 
    Public Sub CalculateCableLosses(ByRef freqLevel As Double, ByVal frequencyInMHz As Double, ByVal cableLossOffsetDB As Double, ByVal measuredAtFreqInGHz As Double, ByVal measuredLossAt0dBmAtFreqInGHz As Double)
        ' Adds cable loss to freqLevel in place, through ByRef. The correction is the loss per GHz
        ' at the reference frequency times the frequency in GHz, plus a fixed offset. For example,
        ' 2.3 dB measured at 2.3 GHz gives 1 dB per GHz; at 500 MHz that adds 0.5 dB, plus a 1 dB
        ' offset, so the level rises by 1.5 dB.
        ReportActivity("Calculating Cable loss...")
        'Calculate loss delta per hz
        Dim deltaLossPerHz As Double = frequencyInMHz / 1000
        ' Loss per GHz at the reference point. A measuredAtFreqInGHz of 0 makes this division
        ' return infinity or NaN rather than throw, because the operands are Double.
        Dim lossesForRange As Double = measuredLossAt0dBmAtFreqInGHz / measuredAtFreqInGHz
        ' Loss is added, so a lossy path raises the reported level back towards the level at the
        ' source.
        freqLevel = freqLevel + (lossesForRange * deltaLossPerHz) + cableLossOffsetDB
        Dim txtDbm As String = String.Empty
        txtDbm = "Frequency: " & (frequencyInMHz).ToString() & " MHz  "
        txtDbm = txtDbm & "Adjusted Level for Cable losses = " & freqLevel.ToString & " dBm..." & vbCrLf
        ReportActivity(txtDbm)
    End Sub
#End Region
#End Region
End Class
