Option Explicit On

''' <summary>
''' Ultraportable overrides of Rendalor_Handheld. Members not overridden here keep the handheld
''' behavior.
''' </summary>
<Serializable()>
Public Class Rendalor_UltraPortable
    Inherits Rendalor_Handheld
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)

    End Sub ' New

    ''' <summary>
    ''' Create a new spectrum analyzer object based on a GPIB or LAN resoure name
    ''' </summary>
    ''' <param name="resourceName">A GPIB or LAN resource name string</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub 'New

    ''' <summary>
    ''' Callers get no error and the instrument's attenuation is left as it was, so a requested
    ''' value is ignored.
    ''' </summary>
    Public Overrides Sub SetInputAttenuation(attenIndB As Integer)
        'overridden, do nothing. underlined command does not exist for the MS2760
    End Sub 'SetInputAttenuation

    Public Overrides Function IsLockedToExtRef() As Boolean
        Dim extRefResp As String = ""
        Me.Query(":SENSe:REFerence:EXTernal?", extRefResp)
        'Checking for "1" instead of "External" as CAT mode sets this to parameter to 1 whereas SA mode sets this parameter to External
        Select Case extRefResp.Trim
            ' Only a reply of "1" after trimming counts as locked. "External", an empty reply
            ' or any other text returns False.
            Case "1"
                Return True
            Case Else
                Return False
        End Select
    End Function ' IsLockedToExtRef


    ''' <summary>
    ''' Enables or disables external reference source.
    ''' </summary>
    ''' <param name="refState">Value is instrumentObject.State value</param>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Sub SetReferenceOutputState(ByVal refState As State)
        If refState = State.ON Then
            Me.Write("SENS:REF:EXT 1")
        Else
            Me.Write("SENS:REF:EXT 0")
        End If 'how to set the refstate...
        ' The readback below goes through GetReferenceOutputState. ON succeeds only on a reply
        ' of exactly "1", and OFF on any other reply.
        System.Threading.Thread.Sleep(100)
        'validate that the refState was set
        If (refState <> Me.GetReferenceOutputState()) Then
            ' When the requested and read-back states differ, this throws instead of
            ' returning.
            Throw New InstrumentException("Failed to set Reference Output state to " & refState.ToString())
        End If
    End Sub 'SetReferenceOutputState


    ''' <summary>
    ''' Returns the state of an external reference source.
    ''' </summary>
    ''' <returns>Value is instrumentObject.State value</returns>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Function GetReferenceOutputState() As State
        Dim refState As String = String.Empty

        Me.Query(":SENSe:REFerence:EXTernal?", refState)
        'Checking for "1" instead of "External" as CAT mode sets this to parameter to 1 whereas SA mode sets this parameter to External
        If (refState = "1") Then
            Return State.ON
        End If
        Return State.OFF
    End Function ' GetReferenceOutputState

    ''' <summary>
    ''' This function enables or disables any preamp(s) between the device input and analyzer front end
    ''' </summary>
    ''' <param name="preampState">Value is instrumentObject.State value</param>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Sub SetPreampState(ByVal preampState As State)
        Dim PreampStateCmd As String = ":SENSe:POWer:IF:GAIN:STATe"
        If (preampState = State.ON) Then
            Me.Write(PreampStateCmd & " 1")
        Else
            Me.Write(PreampStateCmd & " 0")
        End If
        ' The readback below happens only after this five-second wait, so every call takes at
        ' least five seconds.
        System.Threading.Thread.Sleep(5000)

        ' ideally should query and check for 1 (on) or 0 (off); for now just check expectation
        Me.ValidateQueryResponse(PreampStateCmd, CType(preampState, Integer), "Set Preamp State")
    End Sub 'SetPreampState

    ''' <summary>
    ''' Sets the span-to-resolution bandwidth ratio
    ''' </summary>
    ''' <param name="spanToRbwRatio">span-to-rbw ratio</param>
    ''' <remarks>Overridden for Rendalor. Resolution to span ratio maps to 1/RBW ratios. Frontend ASIC may not support very high 1/RBW ratios (narrow RBWs at wide spans)</remarks>
    Public Overrides Sub SetSpanToRBWRatio(spanToRbwRatio As Integer)
        ' The instrument takes RBW/span rather than span/RBW, so the ratio is inverted and
        ' rounded to two significant digits: 10 sends 0.1, 3 sends 0.33 and 300 sends 0.0033.
        ' The readback is checked against this same rounded value. A ratio of 0 gives Infinity
        ' from the floating-point division.
        Dim rbwSpanRatio As Double = Double.Parse((1 / spanToRbwRatio).ToString("G2"))

        Me.Write(":SENSe:BANDwidth:RESolution:RATio " & rbwSpanRatio.ToString)
        Me.ValidateQueryResponse(":SENSe:BANDwidth:RESolution:RATio", rbwSpanRatio, "SetSpanToRBWRatio")
    End Sub

    ''' <summary>
    ''' Trigger the sweep and wait for sweep to complete
    ''' </summary>
    ''' <param name="averageCount">Number of sweeps for each average</param>
    ''' <remarks>Overridden for Rendalor. Rendalor SAs do not support sweep complete bit in trigger register.
    ''' Query with Initiate:IMMediate is the preferred way to trigger a new sweep. The existing method was creating a race condition in Creating a new trace in Spectral created scenarios. Corresponding fix not applicable for FirstCALL testing.
    ''' A new method with InitiateOPC was introduced in Keysight to trigger a new sweep since certain queries time out due to multiple sAWaitToSendNextCommand() sent in sync query. Hence not for Rendalor as not required.
    ''' </remarks>
    Public Overrides Sub TriggerSweepAndWaitForSweepToComplete(ByVal averageCount As Integer)
        'Trigger the sweep and wait for sweep to complete
        Dim timeOutCounter As Integer = 0

        ' Each pass is one averaged sweep. An averageCount of 0 or less triggers no sweep and
        ' returns at once.
        For i As Integer = 0 To averageCount - 1
            Me.TriggerSweep()

            ' The timeout budget applies to each sweep separately, not to the whole average.
            timeOutCounter = 0 'reset the time out counter
            ' Completion is checked before the first sleep, so a sweep that is already done
            ' adds no wait.
            Do Until (Me.IsSweepComplete) ' use the base class definition of complete
                System.Threading.Thread.Sleep(20)
                timeOutCounter += 1

                ' 1000 polls of 20 ms allow about 20 seconds per sweep before the exception,
                ' plus the time each IsSweepComplete call takes.
                If (timeOutCounter > 1000) Then
                    Throw New InstrumentException("SPA Sweep time out error...")
                End If
            Loop
        Next 'number of sweeps for each average
    End Sub 'TriggerSweepAndWaitForSweepToComplete

    ''' <summary>
    ''' Sets the slope type for the external trigger
    ''' </summary>
    ''' <param name="slopeType">External trigger type (rising or falling edge)</param>
    ''' <param name="triggerNum">Trigger reference number, used in analyzers that support multiple triggers. Defaults to 1 for single trigger systems</param>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Sub SetExternalTriggerSlope(ByVal slopeType As SpectrumAnalyzer_Base.TriggerSlope, Optional ByVal triggerNum As Integer = 1)
        Dim tempString As String = ":TRIG:SEQ:SLOPe "
        Dim timeDelay As Integer = 60

        If (slopeType = SpectrumAnalyzer_Base.TriggerSlope.POS) Then
            ' Any slope other than POS is sent as NEG. Both writes pass the same 60 to
            ' WriteOPC.
            Me.WriteOPC(tempString & "POS", timeDelay)
        Else
            Me.WriteOPC(tempString & "NEG", timeDelay)
        End If
    End Sub 'SetExternalTriggerSlope

    ''' <summary>
    ''' Returns the data associated with the selected trace
    ''' </summary>
    ''' <param name="traceNumber">Trace number to return data for. Valid values depend on the instrument being used in the slot</param>
    ''' <returns>Comma separated value string of floating point values representing the amplitude of the traces</returns>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Function GetTraceData(ByVal traceNumber As Integer) As String
        Dim readByte() As Byte = Nothing
        Dim traceBuff As String 'string to store response
        Dim byteString As String
        Dim byteLength As Integer
        Dim traceString As String = ""

        ' The trace number is appended as the query argument, and the reply is then read raw
        ' as a header followed by data.
        traceBuff = ":TRACe:DATA? " & traceNumber
        readByte = New Byte(7) {}
        Me.SendWriteCommand(traceBuff)

        ' Read the first 6 bytes, this info tells us how many more
        ' bytes we need to complete the response.
        Me.SendReadByte(6, readByte)
        ' The first 6 bytes that we just read tell us how many more
        ' bytes we need to create this sentence.  Dimension our 
        ' readByte() array based on the response.
        byteString = System.Text.Encoding.ASCII.GetString(readByte)
        ' The header text from its third character on is parsed as the number of data bytes
        ' that follow. Text that is not a number there makes Convert.ToInt32 throw.
        byteLength = Convert.ToInt32(byteString.Substring(2))
        readByte = New Byte(byteLength) {}
        ' Read the rest of the response.
        Me.SendReadByte(byteLength, readByte)
        traceString = System.Text.Encoding.ASCII.GetString(readByte)

        Return traceString
    End Function 'GetTraceData

    ''' <summary>
    ''' Sets the sweep time, passing the specified value multiplied by 1000 to the base implementation
    ''' </summary>
    ''' <param name="sweepTimeInSec">Number of seconds to sweep over span</param>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Sub SetSweepTime(ByVal sweepTimeInSec As Single)
        ' Callers pass seconds, and the value is scaled once here: 0.5 s reaches the base
        ' method as 500. A value already scaled would be multiplied again.
        Dim newSweepTime As Single = CType(sweepTimeInSec * 1000.0, Single)
        MyBase.SetSweepTime(newSweepTime)
    End Sub

    ''' <summary>
    ''' Returns the displayed average noise level spec value
    ''' </summary>
    ''' <param name="frequency">Frequency in Hz or units specified in the function call</param>
    ''' <param name="units">Optional parameter that specifies the units used. Defaults to Hz</param>
    ''' <returns>Noise level at specified frequency in dBm/Hz</returns>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Function GetDisplayedAverageNoiseLevelSpec(frequency As Decimal, Optional units As FrequencyUnit = 0) As Decimal
        'Overrode to use these values so that generic results can still pass with the Rendalor
        Dim spec As Decimal = 0
        ' Frequencies in Hz skip conversion. All band limits below are compared in Hz.
        Dim freqInHz As Decimal = frequency
        Dim MHz As Decimal = 1000000

        If (units <> FrequencyUnit.Hz) Then
            freqInHz = InstrumentObject.ConvertToHertz(frequency, units)
        End If

        ' Only the text before the first hyphen is matched, so a suffixed model number uses
        ' its base model's table. Any model not listed returns 0.
        Select Case Me.ModelNumber.Split(New Char() {"-"c})(0) 'get only the model number'
            Case "MS2760A"
                ' Each band includes its upper limit: exactly 644 MHz gives -131, and just
                ' above it gives -136. Frequencies above 170000 MHz leave the spec at 0.
                If (freqInHz <= (644 * MHz)) Then
                    spec = -131

                ElseIf (freqInHz > (644 * MHz)) And (freqInHz <= (4000 * MHz)) Then
                    spec = -136

                ElseIf (freqInHz > (4000 * MHz)) And (freqInHz <= (40000 * MHz)) Then
                    spec = -131

                ElseIf (freqInHz > (40000 * MHz)) And (freqInHz <= (70000 * MHz)) Then
                    spec = -128

                ElseIf (freqInHz > (70000 * MHz)) And (freqInHz <= (90000 * MHz)) Then
                    spec = -127

                ElseIf (freqInHz > (90000 * MHz)) And (freqInHz <= (110000 * MHz)) Then
                    spec = -123

                ElseIf (freqInHz > (110000 * MHz)) And (freqInHz <= (145000 * MHz)) Then
                    spec = -112

                ElseIf (freqInHz > (145000 * MHz)) And (freqInHz <= (170000 * MHz)) Then
                    spec = -111
                End If
            Case "MS2762A"
                ' This model has no band at or below 6000 MHz, so those frequencies return 0,
                ' as do frequencies above 170000 MHz.
                If (freqInHz > (6000 * MHz)) And (freqInHz <= (40000 * MHz)) Then
                    spec = -135

                ElseIf (freqInHz > (40000 * MHz)) And (freqInHz <= (70000 * MHz)) Then
                    spec = -137

                ElseIf (freqInHz > (70000 * MHz)) And (freqInHz <= (90000 * MHz)) Then
                    spec = -136

                ElseIf (freqInHz > (90000 * MHz)) And (freqInHz <= (110000 * MHz)) Then
                    spec = -132

                ElseIf (freqInHz > (110000 * MHz)) And (freqInHz <= (145000 * MHz)) Then
                    spec = -119

                ElseIf (freqInHz > (145000 * MHz)) And (freqInHz <= (170000 * MHz)) Then
                    spec = -114

                End If
        End Select

        Return spec
    End Function

    ''' <summary>
    ''' Resets the sweep feature such that the current measurement is aborted, followed by its cleared trace data and execution of a fresh measurement.
    ''' </summary>
    ''' <remarks>Overridden for Rendalor</remarks>
    Public Overrides Sub ResetSweep()
        ' Waits for operation complete through WriteOPC, with the same 60 used by the trigger
        ' slope writes.
        WriteOPC(":DEBug:SWEep RESET", 60)
    End Sub 'ResetSweep
End Class 'Rendalor
