' Provides calibration test routines for a benchtop VNA, plus a per-label time stamp kept in a
' text file in the ATE data folder. Common writes the current time to
' ReceiverCal_<label>_CalDate.txt after a passing receiver calibration. It later reads that stamp
' back to decide whether the calibration is older than a limit in minutes. Calibration derives
' from Common, and every routine follows the same steps: prompt the operator, open and set up the
' instrument, choose Pass, Fail or Abort, save the result to the database, then close the
' instrument in a finally block. Each routine returns its ReturnCode as an Integer, and any
' exception other than a thread abort is reported and becomes Error.
Imports System.IO

Imports System
Imports System.Data
Imports System.Threading
Imports System.Math

Imports Rendalor
Imports Rendalor.Instrument
Imports Rendalor.Instrument.VectorNetworkAnalyzer
Imports Rendalor.DatabaseLibrary

''' <summary>
''' Adds receiver-calibration date handling on top of the shared VNA test base, and serves as the
''' base for Calibration.
''' </summary>
Friend Class Common

    Inherits Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.Common

    ''' <summary>
    ''' Passes the test IDs, database adapter and pipe name to the base class and also keeps its own
    ''' read-only references to them.
    ''' </summary>
    Public Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As Adapter, ByVal pipeName As String)
        MyBase.New(selectedTestID, databaseAdapter, pipeName)
        Me.m_selectedTestID = selectedTestID
        Me.m_databaseAdapter = databaseAdapter
        Me.m_pipeName = pipeName
    End Sub

    ''' <summary>
    ''' Adds no cleanup of its own; all disposal is left to the base class.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal isDisposing As Boolean)
        MyBase.Dispose(isDisposing)
    End Sub

#Region "Class Data"

    ''' <summary>
    ''' These private copies are set only by the constructor; the base class receives the same
    ''' values through MyBase.New.
    ''' </summary>
    Private ReadOnly m_selectedTestID() As Long
    Private ReadOnly m_databaseAdapter As Adapter
    Private ReadOnly m_pipeName As String

#End Region


#Region "Receiver Calibration validation routine"

    ''' <summary>
    ''' Returns True when a new calibration is needed: when the stamp file is missing, when reading
    ''' or parsing it fails, or when the stamp is at least receiverCalValidationTimeInMins old. The
    ''' labelMessage must match the one passed to SetReceiverCalibrationDate, because both build the
    ''' same file name from it.
    ''' </summary>
    Public Function ValidateReceiverCalibrationDate(ByVal receiverCalValidationTimeInMins As Integer, ByVal labelMessage As String) As Boolean
        ' The path must be built exactly as in SetReceiverCalibrationDate so that the two methods
        ' read and write the same file.
        Dim timeStampFile As String = System.IO.Path.Combine(Me.ATEDataFolder, "ReceiverCal_" + labelMessage + "_CalDate.txt")
        Dim readTimeStampStream As StreamReader = Nothing
        ' The default is True, so if there is no file or an exception occurs, the method reports
        ' that a calibration is required.
        Dim result As Boolean = True

        ReportActivity("Reading the VNA ReceiverCal_" + labelMessage + " calibration date time stamp from the file " + timeStampFile.ToString)
        Try
            ' A missing file skips the check entirely and leaves result True.
            If System.IO.File.Exists(timeStampFile) = True Then
                readTimeStampStream = System.IO.File.OpenText(timeStampFile)
                ' The stamp is parsed with the same locale that SetReceiverCalibrationDate used to
                ' write it, so the text round-trips; a parse failure goes to the catch block and
                ' leaves result True.
                Dim previousTime As DateTime = DateTime.Parse(readTimeStampStream.ReadToEnd(), locale)
                Dim currentTime As DateTime = System.DateTime.Now
                ' Subtracting the current time from an older stamp gives a negative span, and
                ' Duration takes its absolute value. For example, a stamp from 90 minutes ago
                ' gives -90 minutes, which becomes 90.
                Dim timeDifference As TimeSpan = previousTime.Subtract(currentTime)
                Dim duration = timeDifference.Duration

                ' With a 60-minute limit, 90 >= 60 sets result True (a calibration is required)
                ' and 30 minutes sets it False; exactly 60 also counts as required.
                result = (duration.TotalMinutes >= receiverCalValidationTimeInMins)
                ReportActivity("Time elapsed from last ReceiverCal_" + labelMessage + " calibration in mins : " & timeDifference.Duration.TotalMinutes.ToString(locale) & Environment.NewLine &
                               "A ReceiverCal_" + labelMessage + " calibration is required : " + If(result = True, "YES", "NO"))
            End If
        Catch e As System.Exception
            ' Failures are only logged here, not raised as errors, so the caller sees the True
            ' default and schedules a calibration.
            ReportActivity("Error reading date time stamp of last vna ReceiverCal_" + labelMessage + "_CalDate.txt calibration : " + e.Message)
        Finally
            ' Closes the reader whether or not parsing succeeded, which releases the file so a
            ' later SetReceiverCalibrationDate can overwrite it.
            If readTimeStampStream IsNot Nothing Then
                readTimeStampStream.Close()
                readTimeStampStream = Nothing
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Stores the current time as the stamp for labelMessage and returns False if the file cannot
    ''' be written. ReceiverCal calls it only after a passing calibration.
    ''' </summary>
    Public Function SetReceiverCalibrationDate(ByVal labelMessage As String) As Boolean
        Dim successfullyLogged As Boolean = True

        ReportActivity("Saving current cal date on local PC for ReceiverCal_" + labelMessage + "...")
        Dim timeStampLogFile As String = System.IO.Path.Combine(Me.ATEDataFolder, "ReceiverCal_" + labelMessage + "_CalDate.txt")
        Dim writeTimeStampStream As StreamWriter = Nothing
        Try
            ' CreateText replaces any earlier stamp, so the file always holds only the latest
            ' calibration time.
            writeTimeStampStream = System.IO.File.CreateText(timeStampLogFile)
            ' The time is written with the locale that ValidateReceiverCalibrationDate uses when
            ' parsing it back.
            writeTimeStampStream.Write(System.DateTime.Now.ToString(locale))
        Catch e As System.Exception
            ' The failure is reported as an error, not just an activity line, and the False return
            ' lets ReceiverCal abort the run.
            successfullyLogged = False
            ReportError("Error saving date time stamp of ReceiverCal_" + labelMessage + "_CalDate.txt..." + e.Message)
        Finally
            If writeTimeStampStream IsNot Nothing Then
                writeTimeStampStream.Close()
                writeTimeStampStream = Nothing
            End If
        End Try

        Return successfullyLogged

    End Function

#End Region

End Class

''' <summary>
''' Holds the VNA calibration procedures that the test executive runs. Each one returns a ReturnCode
''' as an Integer and records the outcome through SaveResultsIntoDatabase.
''' </summary>
Friend Class Calibration

    Inherits Common

    ''' <summary>
    ''' Forwards the arguments to Common and keeps its own private read-only copies, separate from
    ''' the ones Common holds.
    ''' </summary>
    Public Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As Adapter, ByVal pipeName As String)
        MyBase.New(selectedTestID, databaseAdapter, pipeName)
        Me.m_selectedTestID = selectedTestID
        Me.m_databaseAdapter = databaseAdapter
        Me.m_pipeName = pipeName
    End Sub

    ''' <summary>
    ''' Only delegates to Common's Dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal isDisposing As Boolean)
        MyBase.Dispose(isDisposing)
    End Sub

#Region "Class Data"

    Private ReadOnly m_selectedTestID() As Long
    Private ReadOnly m_databaseAdapter As Adapter
    Private ReadOnly m_pipeName As String

#End Region

#Region "Timebase Calibration"

    ''' <summary>
    ''' This is a manual timebase calibration. The VNA is preset, given a 300 kHz to 6 GHz linear
    ''' sweep on channel 1 and handed back to local control so the operator can adjust it. The
    ''' operator's Yes/No/Cancel answer decides the result, but only after the instrument is
    ''' confirmed to be on its internal reference.
    ''' </summary>
    Public Function TimeBaseCalibration() As Integer

        ' rc starts as Abort, which is what a thread abort also produces.
        Dim rc As ReturnCode = ReturnCode.Abort
        Dim vna As Rendalor_MS46000x = Nothing

        Try
            ' Set the progress bar value to 0%
            Me.ProgressBar = 1

            ' Cancel on the first prompt raises an exception, which the general catch reports, so
            ' the result becomes Error rather than Abort.
            If Me.ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel = True Then
                Throw New NullReferenceException("Failed to get Test prompt from Database")
            End If

            Me.ProgressBar += 3

            ' Instantiate the vna object
            vna = New Rendalor_MS46000x(Me.devInfo.InterfaceType, Me.devInfo.InterfaceAddress)

            ' Open the VNA session
            ReportActivity("Opening DUT session...")
            ' This session stays open until TurnOffVnaAndClose in the finally block, even when a
            ' later step throws.
            vna.OpenSession(100000, False, True, True)

            Me.ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset(False)

            Me.ProgressBar += 3

            ReportActivity("Setting ShockLine Start and Stop frequencies to optimal values...")
            vna.SetStartFreq(1, 300, InstrumentObject.FrequencyUnit.kHz)
            vna.SetStopFreq(1, 6000, InstrumentObject.FrequencyUnit.MHz)

            Me.ProgressBar += 10

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Returning DUT to Local Control...")
            ' Local control has to be handed back before the next prompt, because the operator
            ' works on the instrument while that prompt is shown.
            vna.ReturnToLocalControl()

            Me.ProgressBar += 5

            ' The answer is kept, but it is only turned into a result after the reference-source
            ' check below.
            Dim testResult As MsgBoxResult = Me.ShowTestPrompt(2, MsgBoxStyle.YesNoCancel)

            'Reset the progress bar
            Me.ProgressBar = 80

            'Set DUT to internal reference
            ReportActivity("Setting DUT to Internal Reference...")
            vna.SetReferenceSource(Rendalor_MS46000x.ReferenceSource.Internal)
            ' The three-second pause lets the reference switch settle before the source is read
            ' back.
            System.Threading.Thread.Sleep(3000)

            'Check whether VNA is set to Internal 
            Dim actualSource As Rendalor_MS46000x.ReferenceSource = vna.GetReferenceSource()

            ' Only an External readback counts as a failure. If the source is not Internal, the
            ' operator's answer is thrown away and the result becomes Error.
            If (Rendalor_MS46000x.ReferenceSource.External = actualSource) Then
                Throw New InstrumentException("Failed to switch DUT to Internal reference")
            End If

            Dim status As String = String.Empty

            ' Yes gives Pass, Cancel gives Abort, and No (or any other answer) gives Fail.
            If (MsgBoxResult.Yes = testResult) Then
                rc = ReturnCode.Pass
                status = "Pass"

            ElseIf (MsgBoxResult.Cancel = testResult) Then
                rc = ReturnCode.Abort
                status = "Abort"
            Else
                rc = ReturnCode.Fail
                status = "Fail"
            End If

            'Reset the progress bar
            Me.ProgressBar = 95

            'Store the Reults in the Database
            Dim table As System.Data.DataTable = Nothing
            ' The same ReturnCode value is passed converted to both Boolean and Double, and no
            ' data table is sent with it.
            Me.SaveResultsIntoDatabase(CBool(rc), CDbl(rc), status, 0, String.Empty, String.Empty, table, False)

        Catch ex As ThreadAbortException
            rc = ReturnCode.Abort
        Catch ex As Exception
            Me.ReportError(ex.Message)
            rc = ReturnCode.Error
        Finally
            ' Turn the VNA off and close the session
            Me.TurnOffVnaAndClose(vna, 1)

            Me.ProgressBar = 100
        End Try

        ' Return the overall result from the test
        Return CType(rc, Integer)

    End Function


    ''' <summary>
    ''' This is an automatic timebase calibration. A frequency counter measures the VNA output and
    ''' each reading is fed back to the VNA until the VNA reports 100 percent. The four
    ''' comma-separated Stimulas fields (channel, sampling rate, resolution, input 1 attenuator) are
    ''' cast straight to the counter's enum types.
    ''' </summary>
    Public Function TimeBaseCalibration_1Port() As Integer

        Dim rc As ReturnCode = ReturnCode.Abort
        Dim vna As Rendalor_MS46000x = Nothing
        Dim uutFreqCounter As Instrument.FrequencyCounter.Rendalor_MF2400x = Nothing

        Try
            ' Set the progress bar value to 0%
            Me.ProgressBar = 1

            If Me.ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel = True Then
                Throw New NullReferenceException("Failed to get Test prompt from Database")
            End If

            Me.ProgressBar += 3

            ' Get the stimuli data from the database              
            Dim specsRow As DataRow = Me.GetSpecsRow("Stimulas")

            ' Without a spec row the routine stops before any instrument is opened.
            If (specsRow Is Nothing) = True Then
                Throw New NullReferenceException("Failed to get 'stimulas' from Database")
            End If

            Dim stimuli() As String = Nothing
            ' Fewer than four comma-separated fields cause an index exception, and a non-numeric
            ' field causes a conversion exception; both end as Error.
            stimuli = Strings.Split(specsRow("Stimulas").ToString, ",")
            Dim counterChannelNumber As Integer = CInt(stimuli(0).Trim)
            Dim counterSamplingRate As Integer = CInt(stimuli(1).Trim)
            Dim counterResolution As Integer = CInt(stimuli(2).Trim)
            Dim counterInput1Attenuator As Integer = CInt(stimuli(3).Trim)

            'Get Handle of Frequency Counter
            uutFreqCounter = CType(Instrument.FrequencyCounter.FrequencyCounterFactory.GetFrequencyCounters(Me.assets, 1)(0), Instrument.FrequencyCounter.Rendalor_MF2400x)

            ' The counter used is the first one returned for the assets; the cast fails unless it
            ' is an MF2400x.
            ReportActivity("Opening Frequency Counter session...")
            uutFreqCounter.OpenSession(60000, False, True, True)
            ReportActivity("Resetting Frequency Counter...")
            ' The reset clears any earlier counter settings before the channel, sampling rate,
            ' burst mode, resolution and attenuator are applied in turn.
            uutFreqCounter.Reset()

            Me.ProgressBar += 5

            'Set the Active Channel
            Dim counterChannelValue As Instrument.FrequencyCounter.FrequencyCounter_Base.ChannelNumber = CType(counterChannelNumber, Instrument.FrequencyCounter.FrequencyCounter_Base.ChannelNumber)
            ReportActivity("Setting Frequency Counter active channel to Channel " & counterChannelValue.ToString & "...")
            uutFreqCounter.SetActiveChannel(counterChannelValue)

            'Set Frequency Counter sampling rate
            Dim samplingRate As Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.SamplingRate = CType(counterSamplingRate, Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.SamplingRate)
            ReportActivity("Setting Frequency Counter Sampling rate to " & samplingRate.ToString & "...")
            uutFreqCounter.SetSamplingRate(samplingRate)

            'Set Frequency Counter burst mode to OFF
            ReportActivity("Setting Frequency Counter Burst mode state to OFF..")
            uutFreqCounter.SetBurstModeState(InstrumentObject.State.OFF)

            'Set Frequency Counter resolution
            Dim Resolution As Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.FrequencyResolution = CType(counterResolution, Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.FrequencyResolution)
            ReportActivity("Setting Frequency Counter resolution to " & Resolution.ToString() & "...")
            uutFreqCounter.SetResolution(Resolution)

            'Set Frequency Counter Input 1 attenuator
            Dim Input1Attenuator As Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.Input1Attenuator = CType(counterInput1Attenuator, Rendalor.Instrument.FrequencyCounter.Rendalor_MF2400x.Input1Attenuator)
            ReportActivity("Setting Frequency Counter input 1 attenuator to " & Input1Attenuator.ToString() & "...")
            uutFreqCounter.SetInput1Attenuation(Input1Attenuator)

            ' Instantiate the vna object
            vna = New Rendalor_MS46000x(Me.devInfo.InterfaceType, Me.devInfo.InterfaceAddress)

            ' Open the VNA session
            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True, True)

            Me.ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset(False)

            Me.ProgressBar += 3

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(1, Rendalor_MS46000x.SweepType.Linear)

            ReportActivity("Initiate DUT for Timebase Calibration mode. ...")
            ' Puts the VNA into timebase-calibration mode before any frequency is sent, so that
            ' SetFrequencyForTimeBaseCalibration calls are accepted.
            vna.InitiateTimeBaseCalibration()

            ' The two-second pause gives the VNA output time to settle before the first counter
            ' reading.
            System.Threading.Thread.Sleep(2000)

            ReportActivity("Getting Frequency Counter Frequency Measurement...")
            ' The same sampling rate used to configure the counter is passed to every reading.
            Dim meSUT As Decimal = uutFreqCounter.GetMeasuredFreqWithSampleRate(samplingRate)
            Dim triggerReceiverCalStatus As Integer = 0
            Dim dutFreq As Double
            Dim prevMeSUT As Decimal = meSUT
            Dim timeBaseCalibrationAbort As Boolean = False

            ' Each pass sends the latest reading in Hz and gets back a completion percentage, and
            ' the loop ends when it reaches 100.
            Do
                dutFreq = CDbl(meSUT)
                ReportActivity("DUT Freq = " & dutFreq.ToString & " Hz")
                triggerReceiverCalStatus = vna.SetFrequencyForTimeBaseCalibration(dutFreq)
                ReportActivity("Calibration status = " & triggerReceiverCalStatus.ToString & "%")

                ' While below 100, a new reading is taken and compared with the previous one. A
                ' reading that equals or exceeds the previous one lets the loop continue.
                If (triggerReceiverCalStatus <> 100) Then
                    meSUT = uutFreqCounter.GetMeasuredFreqWithSampleRate(samplingRate)
                    ' A drop ends the calibration. For example, 10000000.5 Hz followed by
                    ' 10000000.3 Hz aborts the VNA calibration and exits the loop with the abort
                    ' flag set.
                    If (prevMeSUT > CDec(meSUT)) Then
                        vna.AbortTimeBaseCalibration()
                        timeBaseCalibrationAbort = True
                        Exit Do
                    End If
                    prevMeSUT = meSUT
                End If

            Loop Until triggerReceiverCalStatus = 100

            Dim status As String = String.Empty

            ' Reaching 100 percent gives Pass, and an aborted loop gives Fail.
            If (timeBaseCalibrationAbort = False) Then
                rc = ReturnCode.Pass
                status = "Pass"
            Else
                rc = ReturnCode.Fail
                status = "Fail"
            End If

            'Reset the progress bar
            Me.ProgressBar = 95

            'Store the Reults in the Database
            Dim table As System.Data.DataTable = Nothing
            Me.SaveResultsIntoDatabase(CBool(rc), CDbl(rc), status, 0, String.Empty, String.Empty, table, False)

        Catch ex As ThreadAbortException
            rc = ReturnCode.Abort
        Catch ex As Exception
            Me.ReportError(ex.Message)
            rc = ReturnCode.Error
        Finally
            ' Turn the VNA off and close the session
            If (uutFreqCounter IsNot Nothing) Then
                ' The counter session is closed first, and only when the counter was actually
                ' obtained, because an exception before that leaves it Nothing.
                uutFreqCounter.CloseSession()
                uutFreqCounter = Nothing
            End If

            ' The VNA is closed after the counter and also runs when the VNA was never created.
            Me.TurnOffVnaAndClose(vna, 1)

            Me.ProgressBar = 100
        End Try

        ' Return the overall result from the test
        Return CType(rc, Integer)

    End Function

#End Region


#Region "Calibration functions"

    ' VNA Receiver Calibration
    Public Function ReceiverCal() As Integer

        ' Reads every setting from the spec row, deletes the old cal file on the VNA, triggers
        ' a receiver calibration, saves the new file and, on a pass, records the stamp checked
        ' by ValidateReceiverCalibrationDate.
        Dim rc As ReturnCode = ReturnCode.Abort
        ' Reads every setting from the spec row, deletes the old calibration file on the VNA,
        ' triggers a receiver calibration, saves the new file and, on a pass, records the time
        ' stamp that ValidateReceiverCalibrationDate checks later.
        Dim vna As Rendalor_MS46000x = Nothing
        Dim testDescription As String
        Dim measurementDescription As String
        Dim calibrationFilePath As String
        Dim calibrationFileName As String

        Dim sParameterValue As String
        Dim testPortNumber As Integer
        Dim startFreq As Decimal
        Dim startFreqUnit As Instrument.InstrumentObject.FrequencyUnit
        Dim stopFreq As Decimal
        Dim stopFreqUnit As Instrument.InstrumentObject.FrequencyUnit

        Try
            ' Set the progress bar value to 0%
            Me.ProgressBar = 1

            ' Get the stimuli and measurment data from the database
            Dim specsRow As DataRow = Me.GetSpecsRow("TestDescription,MeasurementDescription,StartFreq,StartFreqUnits,StopFreq,StopFreqUnits,Stimulas,SParameter")

            If (specsRow Is Nothing) = True Then
                Throw New NullReferenceException("Failed to get test specifications from Database")
            End If

            Dim stimuli() As String = Nothing
            Dim paramTypeValue As String
            Dim paramDenominatorValue As String
            Dim paramTestPortValue As String

            ' Stimulas must hold at least twelve comma-separated fields, in this order: points,
            ' reference position, reference level, Y scale, IF bandwidth, power in dBm, parameter
            ' type, tracking state, denominator, test port, calibration folder, calibration file
            ' name.
            stimuli = Strings.Split(specsRow("Stimulas").ToString, ",")

            Dim yscaleValue As Single
            Dim pointsValue As Integer
            Dim refLevelValue As Single
            Dim refPositionValue As Integer
            Dim ifBndwdthValue As Long
            Dim powerLevldBm As Double

            Dim trackingState As String
            pointsValue = CInt(stimuli(0).Trim)
            refPositionValue = CInt(stimuli(1).Trim)
            refLevelValue = CSng(stimuli(2).Trim)
            yscaleValue = CSng(stimuli(3).Trim)
            ifBndwdthValue = CLng(stimuli(4).Trim)
            powerLevldBm = CDbl(stimuli(5).Trim)
            paramTypeValue = CStr(stimuli(6).Trim)
            trackingState = CStr(stimuli(7).Trim)
            paramDenominatorValue = CStr(stimuli(8).Trim)
            paramTestPortValue = CStr(stimuli(9).Trim)
            calibrationFilePath = CStr(stimuli(10).Trim)
            calibrationFileName = CStr(stimuli(11).Trim)

            ' Update the progress bar 
            Me.ProgressBar += 3

            ' Get the test description and measurement description
            testDescription = specsRow("TestDescription").ToString
            measurementDescription = specsRow("MeasurementDescription").ToString

            ' Get the S-parameter value
            sParameterValue = specsRow("SParameter").ToString
            ' Fixed at 1 and passed as the first argument of each channel-level setting below.
            testPortNumber = 1

            startFreq = CType(specsRow("StartFreq"), Decimal)
            ' The unit text is parsed without regard to case, so it must name a FrequencyUnit
            ' member; an unknown name throws and the result is Error.
            startFreqUnit = CType([Enum].Parse(GetType(Instrument.InstrumentObject.FrequencyUnit), CStr(specsRow("StartFreqUnits")), True), Instrument.InstrumentObject.FrequencyUnit)
            stopFreq = CType(specsRow("StopFreq"), Decimal)
            stopFreqUnit = CType([Enum].Parse(GetType(Instrument.InstrumentObject.FrequencyUnit), CStr(specsRow("StopFreqUnits")), True), Instrument.InstrumentObject.FrequencyUnit)
            ' The DUT port comes from the last character of the test port text. A value ending in
            ' 3 selects ports 3 and 4 for the power setting below, and a non-digit last character
            ' throws a conversion error.
            Dim dutPortNumber = CInt(paramTestPortValue.Substring(paramTestPortValue.Length - 1, 1))

            ' This prompt comes after all spec parsing, so a bad spec row fails before the
            ' operator is asked anything.
            If (Me.ShowTestPrompt(1, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel) Then
                Throw New NullReferenceException("Failed to get Test prompt from Database")
            End If

            Me.ProgressBar += 3

            ' Instantiate the vna object
            vna = New Rendalor_MS46000x(Me.devInfo.InterfaceType, Me.devInfo.InterfaceAddress)

            ' Open the VNA session
            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True, True)

            Me.ProgressBar += 3

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset(False)

            Me.ProgressBar += 3

            Dim calFilePath As String = System.IO.Path.Combine(calibrationFilePath, calibrationFileName)
            ReportActivity("Deleting existing calibration file: " & calFilePath & " if present...")
            ' Clearing the error queue first means the error read after the delete can only come
            ' from the delete itself.
            vna.ClearError()
            vna.DeleteFile(calFilePath)
            Dim sysError As String = vna.GetSystemError()
            ' An error that names the calibration file means the old file is still there. The run
            ' stops, so a stale file is never mistaken for the new one.
            If sysError.Contains(calibrationFileName) Then
                Throw New OperationCanceledException("Previous calibration file could not be deleted please check: " & calFilePath & Environment.NewLine &
                                                       "Manually delete this file and verify the folder is not write protected.")
            End If

            ReportActivity("Setting ShockLine Start and Stop frequencies...")
            ' These overloads take the start and stop values with units straight from the spec
            ' row, unlike the fixed values used in TimeBaseCalibration.
            vna.SetStartFreq(startFreq, startFreqUnit)
            vna.SetStopFreq(stopFreq, stopFreqUnit)

            Me.ProgressBar += 10

            ReportActivity("Setting DUT Sweep type to Linear ...")
            vna.SetSweepType(testPortNumber, Rendalor_MS46000x.SweepType.Linear)

            Me.ProgressBar += 5

            ' Sets up a single Log-Mag trace for the spec row's S-parameter before the
            ' user-defined parameter replaces what it measures.
            Me.SetDUTSngTraceLayoutFormatSParamResponse(vna, sParameterValue, VectorNetworkAnalyzer_Base.DisplayType.LogMag, "Log-Mag")

            ReportActivity("Setting user defined Parameter type to: " & paramTypeValue & " " & paramTestPortValue & " Driving...")
            ' The tracking state and the denominator are parsed with a leading underscore, and the
            ' test port text is parsed as it stands. All three must name MeasurementParameter
            ' members or the run ends as Error.
            vna.SetMeasurementParameter(testPortNumber, 1, Rendalor_MS46000x.MeasurementParameter.USR, CType([Enum].Parse(GetType(Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter), "_" & trackingState), Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter), CType([Enum].Parse(GetType(Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter), "_" & paramDenominatorValue), Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter), CType([Enum].Parse(GetType(Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter), paramTestPortValue), Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.MeasurementParameter))

            ReportActivity("Setting DUT Y Scale to " & yscaleValue.ToString(locale) & " dB...")
            vna.SetTracePerDivScale(testPortNumber, 1, yscaleValue)

            ReportActivity("Setting DUT Reference Level to " & refLevelValue.ToString(locale) & " dB...")
            vna.SetTraceReferenceLevel(testPortNumber, 1, refLevelValue)

            ReportActivity("Setting DUT Reference Position to " & refPositionValue.ToString & " dB...")
            vna.SetTraceReferencePosition(testPortNumber, 1, refPositionValue)

            ReportActivity("Setting datapoints to " & pointsValue & " with CW mode off...")
            ' The sweep point count is set before the pause, which gives the instrument time to
            ' apply it before the IF bandwidth changes.
            vna.SetSweepPoint(testPortNumber, pointsValue)

            System.Threading.Thread.Sleep(2000)

            ReportActivity("Setting DUT IF Bandwidth to " & ifBndwdthValue.ToString & " Hz...")
            vna.SetIFBW(testPortNumber, ifBndwdthValue)

            ReportActivity("Setting DUT Trace Smoothing to OFF...")
            ' Smoothing and averaging are switched off so that the calibration uses raw sweep
            ' data.
            vna.SetSmoothingState(testPortNumber, InstrumentObject.State.OFF)

            ReportActivity("Setting DUT Trace averaging to OFF...")
            vna.SetAverageState(testPortNumber, InstrumentObject.State.OFF)

            ' Power is set on the port pair that contains the DUT port: ports 1 and 2 for ports 1
            ' or 2, ports 3 and 4 for ports 3 or 4.
            If ((dutPortNumber = 1) OrElse (dutPortNumber = 2)) Then
                ReportActivity("Setting DUT Port1 Power to " & powerLevldBm.ToString & " dBm...")
                vna.SetPortPower(testPortNumber, 1, powerLevldBm)

                ReportActivity("Setting DUT Port2 Power to " & powerLevldBm.ToString & " dBm...")
                vna.SetPortPower(testPortNumber, 2, powerLevldBm)

            ElseIf ((dutPortNumber = 3) OrElse (dutPortNumber = 4)) Then
                ReportActivity("Setting DUT Port3 Power to " & powerLevldBm.ToString & " dBm...")
                vna.SetPortPower(testPortNumber, 3, powerLevldBm)

                ReportActivity("Setting DUT Port4 Power to " & powerLevldBm.ToString & " dBm...")
                vna.SetPortPower(testPortNumber, 4, powerLevldBm)
            Else
                ' Any other port number stops the run before IF gain calibration is turned off.
                Throw New ArgumentException("Invalid PORT value for this test '" & dutPortNumber & "'")
            End If

            ReportActivity("Disabling IF Gain Cal ...")
            ' IF gain cal stays off until it is re-enabled after the stamp step. An
            ' exception in between skips the re-enable, because the finally block only turns
            ' the VNA off.
            vna.SetIfCalState(InstrumentObject.State.OFF)

            ReportActivity("Trigger a receiver calibration...")
            ' Here the tracking state is parsed without the underscore, as a UserDefNumerator
            ' member. The returned status is then read as 0 for Pass, 2 for Abort and anything
            ' else for Fail.
            Dim triggerReceiverCalStatus As Integer = vna.TriggerReceiverCal(1, CType([Enum].Parse(GetType(Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.UserDefNumerator), trackingState), Instrument.VectorNetworkAnalyzer.Rendalor_MS46000x.UserDefNumerator), paramTestPortValue)

            ' The one-second pause comes before the save, after the calibration has been
            ' triggered.
            System.Threading.Thread.Sleep(1000)

            ReportActivity("Saving calibration data to file on internal disk. Location and file name = " + calFilePath)
            ' The file is saved whatever the calibration status was, so even a failed run leaves a
            ' file at the path that was cleared earlier.
            vna.SaveCalibrationFile(calFilePath)

            ' This gives the same label Common uses in the file name; for example, tracking state
            ' A with denominator B uses ReceiverCal_A_B_CalDate.txt.
            Dim labelMessage As String = trackingState & "_" & paramDenominatorValue
            ' The stamp is written once the file is saved, and only when triggerReceiverCalStatus
            ' is 0 (Pass). A Fail or Abort result keeps the previous calibration age.
            If triggerReceiverCalStatus = 0 AndAlso SetReceiverCalibrationDate(labelMessage) = False Then
                Throw New OperationCanceledException("Requires a VNA Receiver_" & labelMessage & " calibration...")
            End If

            ReportActivity("Enabling IF Gain Cal ...")
            vna.SetIfCalState(InstrumentObject.State.ON)

            Dim status As String = String.Empty
            ' The status codes map as follows: 0 to Pass, 2 to Abort, and any other value to Fail.
            If (triggerReceiverCalStatus = 0) Then
                rc = ReturnCode.Pass
                status = "Pass"
            ElseIf (triggerReceiverCalStatus = 2) Then
                rc = ReturnCode.Abort
                status = "Abort"
            Else
                rc = ReturnCode.Fail
                status = "Fail"
            End If

            ' Reset the progress bar
            Me.ProgressBar = 95

            ' Store the Reults in the Database
            Dim table As DataTable = Nothing
            ' Only a completed run reaches this point; an exception skips it and writes no
            ' database record.
            Me.SaveResultsIntoDatabase(CBool(rc), CDbl(rc), status, 0, String.Empty, String.Empty, table, False)

        Catch ex As ThreadAbortException
            rc = ReturnCode.Abort
        Catch ex As Exception
            Me.ReportError(ex.Message)
            rc = ReturnCode.Error
        Finally
            ' Turn the VNA off and close the session
            Me.TurnOffVnaAndClose(vna, 1)

            ' Update the progress bar
            Me.ProgressBar = 100
        End Try

        ' Return the overall result from the test
        Return CType(rc, Integer)

    End Function

    ''' <summary>
    ''' This is a manual low-harmonics check. The VNA is preset and returned to local control, and
    ''' the operator judges the result. On Yes the operator restarts the soft front panel before the
    ''' session is reopened.
    ''' </summary>
    Public Function LowHarmonicsCalibration() As Integer

        Dim rc As ReturnCode = ReturnCode.Abort
        Dim vna As Rendalor_MS46000x = Nothing

        Try
            ' Set the progress bar value to 0%
            Me.ProgressBar = 1

            ' Instantiate the vna object
            vna = New Rendalor_MS46000x(Me.devInfo.InterfaceType, Me.devInfo.InterfaceAddress)

            ' Open the VNA session
            ReportActivity("Opening DUT session...")
            vna.OpenSession(100000, False, True, True)

            Me.ProgressBar += 4

            ReportActivity("Resetting DUT to default setup...")
            vna.Preset(False)

            Me.ProgressBar += 5

            ReportActivity("Returning DUT to Local Control...")
            vna.ReturnToLocalControl()
            Me.ProgressBar += 5
            ' This is the only prompt before the decision; there is no separate opening
            ' instruction prompt as in the other routines.
            Dim testResult As MsgBoxResult = Me.ShowTestPrompt(1, MsgBoxStyle.YesNoCancel)

            'Reset the progress bar
            Me.ProgressBar = 80

            Dim status As String = String.Empty
            If (MsgBoxResult.Yes = testResult) Then
                rc = ReturnCode.Pass
                status = "Pass"
                ' The session is closed before the operator shuts down the soft front panel, and
                ' it is reopened only after both confirmations.
                vna.CloseSession()
                If (Me.ShowExecMessage("1. Shut down the DUT Soft Front Panel. " & Environment.NewLine &
                                       "2. Relaunch the Soft Front Panel." & Environment.NewLine,
                                       MsgBoxStyle.OkCancel, 0) = MsgBoxResult.Cancel) Then
                    Throw New OperationCanceledException("Test is cancelled.")
                End If

                If (Me.ShowExecMessage("Please click 'OK' after the DUT rebooted.",
                                        MsgBoxStyle.OkCancel, 0) = MsgBoxResult.Cancel) Then
                    Throw New OperationCanceledException("Test is cancelled.")
                End If

                ' Open the VNA session
                ReportActivity("Opening DUT session...")
                ' The session is reopened with a shorter timeout than the first open, so the
                ' finally block works on a live session after the restart.
                vna.OpenSession(60000, False, True, True)

            ElseIf (MsgBoxResult.Cancel = testResult) Then
                ' Cancel here raises an exception, which the general catch turns into Error rather
                ' than Abort, and no database record is written.
                Throw New OperationCanceledException("User pressed Cancel. Test Aborted...")
            Else
                ' A No answer records Fail without restarting the front panel.
                rc = ReturnCode.Fail
                status = "Fail"
            End If

            'Reset the progress bar
            Me.ProgressBar = 95

            'Store the Reults in the Database
            Dim table As System.Data.DataTable = Nothing
            Me.SaveResultsIntoDatabase(CBool(rc), CDbl(rc), status, 0, String.Empty, String.Empty, table, False)

        Catch ex As ThreadAbortException
            rc = ReturnCode.Abort
        Catch ex As Exception
            Me.ReportError(ex.Message.ToString)
            rc = ReturnCode.Error
        Finally
            ' Return the VNA to continuous sweep and close the session
            Me.ReturnVNAToContinuousSweepCloseDUTSession(vna, 1)

            ' The progress bar reaches 100 on every path, including exceptions, because this runs
            ' in the finally block.
            Me.ProgressBar = 100
        End Try

        ' Return the overall result from the test
        Return CType(rc, Integer)

    End Function

#End Region

End Class
