' Adds GPS queries, reference oscillator source, bandwidth and DAC control, reference
' self-calibration triggers, mass-memory commands, self-test parsing, step attenuator control and
' debug calibration data transfer to the signal generator driver class. Each member builds a
' SCPI-style command string and passes it to the inherited Query, Write, Read or WriteOPC helpers,
' then turns the text reply into an enum, a number or a string. The option checks call GetOptions
' every time they run, and the reference oscillator setters use them to decide which source modes
' are allowed and which command path is used. The self-test methods send the query, wait a fixed
' time, read a single JSON reply and walk the deserialized arrays of dictionaries.
Imports Rendalor.Instrument
Imports System.Web.Script.Serialization
Imports System.Threading

Partial Public Class Rendalor_MG36200x
    Inherits SignalGenerator_Base
    Implements IRendalorSignalGenerator

#Region "GPS"
    ''' <summary>
    ''' Trims and uppercases the reply so that both the word forms ON/OFF and the numeric forms 1/0
    ''' map to the same State value; any other text throws with the raw reply and the command
    ''' attached.
    ''' </summary>
    Public Overridable Function GetGPSState() As InstrumentObject.State
        Dim data As String = String.Empty
        Query(":SYSTem:GPS:STATe?", data)
        data = data.Trim()

        Select Case data.ToUpper()
            Case "ON", "1"
                Return InstrumentObject.State.ON
            Case "OFF", "0"
                Return InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetGPSState' method (Response = " & data & ")", ":SYSTem:GPS:STATe?")
        End Select
    End Function

    ''' <summary>
    ''' Returns the raw fix report trimmed and uppercased, with no parsing, so callers see the same
    ''' text that GetGPSLocation splits.
    ''' </summary>
    Public Overridable Function FetchGPSFix() As String
        Dim data As String = String.Empty
        Query(":FETCh:GPS?", data)
        data = data.Trim()
        data = data.ToUpper()
        Return data
    End Function

    ''' <summary>
    ''' Latitude and longitude are changed only when a fix exists; on "NO FIX" the method returns
    ''' False and leaves the caller's values untouched.
    ''' </summary>
    Public Overridable Function GetGPSLocation(ByRef Latitude As Double, ByRef longitude As Double) As Boolean
        Dim data As String = String.Empty
        Query(":FETCh:GPS?", data)
        ' The reply is treated as comma-separated fields: field 0 holds the fix status, and fields
        ' 2 and 3 hold latitude and longitude. A reply of "FIX,x,12.5,-3.25" gives Latitude 12.5
        ' and longitude -3.25.
        Dim strArray() As String = Split(data, ",")
        ' The reply is not trimmed or uppercased here, so the "NO FIX" test only matches when
        ' field 0 is exactly that text.
        If strArray(0) = "NO FIX" Then
            Return False
        Else
            Latitude = CDbl(strArray(2))
            longitude = CDbl(strArray(3))
            Return True
        End If
    End Function
#End Region

#Region "Reference Oscillator"
    ''' <summary>
    ''' Each option check needs an exact match of one comma-separated token in the option list. A
    ''' list of "0003,0056" gives True here, but a token carrying extra spaces would not match.
    ''' </summary>
    Public Overridable Function IsLowPhaseNoiseOption() As Boolean
        Dim opt As String = GetOptions()
        IsLowPhaseNoiseOption = True
        If Not opt.Split(",").Contains("0003") Then IsLowPhaseNoiseOption = False
    End Function

    Public Overridable Function IsUltraLowPhaseNoiseOption() As Boolean
        Dim opt As String = GetOptions()
        IsUltraLowPhaseNoiseOption = True
        If Not opt.Split(",").Contains("0013") Then IsUltraLowPhaseNoiseOption = False
    End Function

    Public Overridable Function IsUltraStableRubidiumReferenceOption() As Boolean
        Dim opt As String = GetOptions()
        IsUltraStableRubidiumReferenceOption = True
        If Not opt.Split(",").Contains("0056") Then IsUltraStableRubidiumReferenceOption = False
    End Function

    Public Overridable Function IsGNSSGPSAtomicClockReceiverOption() As Boolean
        Dim opt As String = GetOptions()
        IsGNSSGPSAtomicClockReceiverOption = True
        If Not opt.Split(",").Contains("0066") Then IsGNSSGPSAtomicClockReceiverOption = False
    End Function

    ''' <summary>
    ''' Rejects the request before anything is sent when the needed options are missing, so the
    ''' instrument never receives an override it cannot honour. Option 0003 is required for every
    ''' mode. AUTO, INTernal and EXTernal need nothing more.
    ''' </summary>
    Public Overridable Sub SetLFRefSrcOscMode(ByVal LFRefSrcOscMode As LFRefSrcOscMode)
        ' All three option lookups run up front, even though most modes need at most one or two of
        ' them.
        Dim LFLPN As Boolean = IsLowPhaseNoiseOption()
        Dim USRR As Boolean = IsUltraStableRubidiumReferenceOption()
        Dim GNSSGPSACR As Boolean = IsGNSSGPSAtomicClockReceiverOption()
        If LFLPN = True Then
            Select Case LFRefSrcOscMode
                Case Rendalor_MG36200x.LFRefSrcOscMode.INTernal
                    'Any condition when internal selected
                Case Rendalor_MG36200x.LFRefSrcOscMode.IRUBidium
                    If USRR <> True Then Throw New InstrumentException("Missing Ultra Stable Rubidium Reference option 0056.")
                Case Rendalor_MG36200x.LFRefSrcOscMode.GPPS
                    If GNSSGPSACR <> True Then Throw New InstrumentException("Missing GNSS/GPS Atomic Clock Receiver option 0066.")
                Case Rendalor_MG36200x.LFRefSrcOscMode.EXTernal
                    'Any condition when external selected
                Case Rendalor_MG36200x.LFRefSrcOscMode.EPPS
                    ' EPPS passes when either option 0056 or option 0066 is installed; it throws
                    ' only when both are absent.
                    If ((USRR = False) And (GNSSGPSACR = False)) Then Throw New InstrumentException("Missing Ultra Stable Rubidium Reference option 0056 and GNSS/GPS Atomic Clock Receiver option 0066.")
                Case Rendalor_MG36200x.LFRefSrcOscMode.RPPS
                    If USRR <> True Then Throw New InstrumentException("Missing Ultra Stable Rubidium Reference option 0056.")
            End Select
        Else
            Throw New InstrumentException("Missing Low Phase Noise option 0003.")
        End If
        ' The enum member name is sent as the command argument, so the member names must match
        ' tokens the instrument accepts, for example "INTernal".
        WriteOPC("SOURce:ROSCillator:LFRequency:SOURce:OVERride " & LFRefSrcOscMode.ToString(), 60)
    End Sub

    Public Overridable Function GetLFRefSrcOscMode() As Rendalor_MG36200x.LFRefSrcOscMode
        Dim data As String = String.Empty
        Query("SOURce:ROSCillator:LFRequency:SOURce:OVERride?", data)
        ' Accepts both the short and the long form of each mnemonic that the instrument may echo
        ' back. Any reply outside this list throws.
        Select Case data.ToUpper()
            Case "AUTO"
                Return Rendalor_MG36200x.LFRefSrcOscMode.AUTO
            Case "INT", "INTERNAL"
                Return Rendalor_MG36200x.LFRefSrcOscMode.INTernal
            Case "IRUB", "IRUBIDIUM"
                Return Rendalor_MG36200x.LFRefSrcOscMode.IRUBidium
            Case "GPPS"
                Return Rendalor_MG36200x.LFRefSrcOscMode.GPPS
            Case "EXT", "EXTERNAL"
                Return Rendalor_MG36200x.LFRefSrcOscMode.EXTernal
            Case "EPPS"
                Return Rendalor_MG36200x.LFRefSrcOscMode.EPPS
            Case "RPPS"
                Return Rendalor_MG36200x.LFRefSrcOscMode.RPPS
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetLFRefSrcOscMode' method (Response = " & data & ")", "SOURce:ROSCillator:LFRequency:SOURce:OVERride?")
        End Select
    End Function

    ''' <summary>
    ''' Routes the same mode value to the low-frequency override when option 0003 is present, and to
    ''' the high-frequency override when it is not.
    ''' </summary>
    Public Overridable Sub SetRefSrcOscMode(ByVal RefSrcOscMode As RefSrcOscMode)
        Dim lpn As Boolean = IsLowPhaseNoiseOption()
        If lpn = True Then
            WriteOPC("SOURce:ROSCillator:LFRequency:SOURce:OVERride " & RefSrcOscMode.ToString(), 60)
        Else
            WriteOPC("SOURce:ROSCillator:HFRequency:SOURce:OVERride " & RefSrcOscMode.ToString(), 60)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same option-based routing as SetRefSrcOscMode, so a read-back queries the path that
    ''' the setter wrote to.
    ''' </summary>
    Public Overridable Function GetRefSrcOscMode() As Rendalor_MG36200x.RefSrcOscMode
        Dim ILpn As Boolean = IsLowPhaseNoiseOption()
        Dim data As String = String.Empty
        Dim strCmd As String
        If ILpn = True Then
            strCmd = "SOURce:ROSCillator:LFRequency:SOURce:OVERride?"
        Else
            strCmd = "SOURce:ROSCillator:HFRequency:SOURce:OVERride?"
        End If
        Query(strCmd, data)

        Select Case data.ToUpper()
            Case "AUTO"
                Return Rendalor_MG36200x.RefSrcOscMode.AUTO
            Case "INT", "INTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.INTernal
            Case "EXT", "EXTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.EXTernal
            Case Else
                ' The error carries whichever command was actually chosen, so the message shows
                ' which path failed.
                Throw New InstrumentException("Invalid response received from 'GetRefSrcOscMode' method (Response = " & data & ")", strCmd)
        End Select
    End Function

    ''' <summary>
    ''' Always writes the high-frequency path, whatever options are installed. By contrast,
    ''' SetRefSrcOscMode picks the path from option 0003.
    ''' </summary>
    Public Overridable Sub SetHighFreqRefSrcOscMode(ByVal RefSrcOscMode As RefSrcOscMode)
        WriteOPC("SOURce:ROSCillator:HFRequency:SOURce:OVERride " & RefSrcOscMode.ToString(), 60)
    End Sub

    Public Overridable Function GetHighFreqRefSrcOscMode() As Rendalor_MG36200x.RefSrcOscMode
        Dim data As String = String.Empty
        Query("SOURce:ROSCillator:HFRequency:SOURce:OVERride?", data)
        Select Case data.ToUpper()
            Case "AUTO"
                Return Rendalor_MG36200x.RefSrcOscMode.AUTO
            Case "INT", "INTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.INTernal
            Case "EXT", "EXTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.EXTernal
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetHighFreqRefOscSource' method (Response = " & data & ")", "SOURce:ROSCillator:HFRequency:SOURce:OVERride?")
        End Select
    End Function

    ''' <summary>
    ''' Sends the bandwidth enum name verbatim; GetHighFreqRefBandwidth accepts the reply in either
    ''' "NARROW" or "NARR" form.
    ''' </summary>
    Public Overridable Sub SetHighFreqRefBandwidth(ByVal refBW As HighFreqRefBandwidth)
        WriteOPC("SOURce:ROSCillator:HFRequency:BWIDth " & refBW.ToString(), 60)
    End Sub

    Public Overridable Function GetHighFreqRefBandwidth() As HighFreqRefBandwidth
        Dim data As String = String.Empty
        Query("SOURce:ROSCillator:HFRequency:BWIDth?", data)
        Select Case data.ToUpper()
            Case "WIDE"
                Return HighFreqRefBandwidth.WIDE
            Case "NARROW", "NARR"
                Return HighFreqRefBandwidth.NARRow
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetHighFreqRefBandwidth' method (Response = " & data & ")", "SOURce:ROSCillator:HFRequency:BWIDth?")
        End Select
    End Function

    ''' <summary>
    ''' Targets the multiplied reference path, which takes the same three-value RefSrcOscMode as the
    ''' high-frequency path.
    ''' </summary>
    Public Overridable Sub SetMultipliedRefSrcOscMode(ByVal RefSrcOscMode As RefSrcOscMode)
        WriteOPC("SOURce:ROSCillator:MULTiplied:SOURce:OVERride " & RefSrcOscMode.ToString(), 60)
    End Sub

    Public Overridable Function GetMultipliedRefSrcOscMode() As Rendalor_MG36200x.RefSrcOscMode
        Dim data As String = String.Empty
        Query("SOURce:ROSCillator:MULTiplied:SOURce:OVERride?", data)
        Select Case data.ToUpper()
            Case "AUTO"
                Return Rendalor_MG36200x.RefSrcOscMode.AUTO
            Case "INT", "INTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.INTernal
            Case "EXT", "EXTERNAL"
                Return Rendalor_MG36200x.RefSrcOscMode.EXTernal
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetMultipliedRefOscSource' method (Response = " & data & ")", "SOURce:ROSCillator:MULTiplied:SOURce:OVERride?")
        End Select
    End Function

    ''' <summary>
    ''' The accepted range, 0 to 65535, is the full unsigned 16-bit range. Values outside it raise
    ''' ArgumentException before anything is sent to the instrument.
    ''' </summary>
    Public Overridable Sub SetRefSrcOscDAC(ByVal dacValue As Integer)
        If (dacValue < 0) OrElse (dacValue > 65535) Then
            Throw New ArgumentException("Invalid DAC value (" & dacValue.ToString() & ")!  DAC value has to be between 0 - 65535.", "dacValue")
        End If
        WriteOPC(":SOURce:ROSCillator:INTernal:DAC " & dacValue.ToString(), 60)
    End Sub

    ''' <summary>
    ''' When the reply does not parse, TryParse leaves value at 0. A failed read therefore looks the
    ''' same as a real DAC setting of 0.
    ''' </summary>
    Public Overridable Function GetRefSrcOscDAC() As Integer
        Dim buffer As String = String.Empty
        Dim value As Integer = 0
        Query(":SOURce:ROSCillator:INTernal:DAC?", buffer)
        Integer.TryParse(buffer, value)
        Return value
    End Function

    ''' <summary>
    ''' Sends the save command on its own with no value; whatever DAC setting the instrument
    ''' currently holds is the one stored.
    ''' </summary>
    Public Overridable Sub SaveRefSrcOscDAC()
        WriteOPC(":SOURce:ROSCillator:INTernal:DAC:SAVE", 60)
    End Sub

    ''' <summary>
    ''' Uses the same 0 to 65535 range check as the fine DAC setter, but writes to the coarse DAC
    ''' command.
    ''' </summary>
    Public Overridable Sub SetHPRefSrc10MHzOscCoarseDAC(ByVal dacValue As Integer)
        If (dacValue < 0) OrElse (dacValue > 65535) Then
            Throw New ArgumentException("Invalid DAC value (" & dacValue.ToString() & ")!  DAC value has to be between 0 - 65535.", "dacValue")
        End If
        WriteOPC(":SOURce:ROSCillator:INTernal:COARse:DAC " & dacValue.ToString(), 60)
    End Sub

    ''' <summary>
    ''' Like GetRefSrcOscDAC, this returns 0 when the reply cannot be parsed as an integer.
    ''' </summary>
    Public Overridable Function GetHPRefSrc10MHzOscCoarseDAC() As Integer
        Dim buffer As String = String.Empty
        Dim value As Integer = 0
        Query(":SOURce:ROSCillator:INTernal:COARse:DAC?", buffer)
        Integer.TryParse(buffer, value)
        Return value
    End Function

    Public Overridable Sub SaveHPRefSrc10MHzOscCoarseDAC()
        WriteOPC(":SOURce:ROSCillator:INTernal:COARse:DAC:SAVE", 60)
    End Sub

    ''' <summary>
    ''' Starts the reference self-calibration; Get100MHzRefOscSelfCalibrationStatus reads its
    ''' progress text afterwards.
    ''' </summary>
    Public Overridable Sub Initiate100MHzRefOscSelfCalibration()
        WriteOPC(":DIAGnostic:CALibration:REFerence:INITiate", 60)
    End Sub

    ''' <summary>
    ''' Returns the trimmed status text without interpreting it, so the caller decides what counts
    ''' as done or failed.
    ''' </summary>
    Public Overridable Function Get100MHzRefOscSelfCalibrationStatus() As String
        Dim data As String = String.Empty
        Dim status As String = CType(0, String)
        Query(":DIAGnostic:CALibration:REFerence:STATus?", data)
        status = data.Trim()
        Return status
    End Function

    ''' <summary>
    ''' Low-frequency counterpart of Initiate100MHzRefOscSelfCalibration; poll
    ''' Get10MHzRefOscSelfCalibrationStatus to follow it.
    ''' </summary>
    Public Overridable Sub Initiate10MHzRefOscSelfCalibration()
        WriteOPC(":DIAGnostic:CALibration:REFerence:LFRequency:INITiate", 60)
    End Sub

    Public Overridable Function Get10MHzRefOscSelfCalibrationStatus() As String
        Dim data As String = String.Empty
        Dim status As String = CType(0, String)
        Query(":DIAGnostic:CALibration:REFerence:LFRequency:STATus?", data)
        status = data.Trim()
        Return status
    End Function

    ''' <summary>
    ''' True only when the reported loop lock state is exactly the ECOL member; every other lock
    ''' state returns False.
    ''' </summary>
    Public Overridable Function IsReferenceSystemCold() As Boolean
        Return (GetReferenceLoopLockState().Equals(Rendalor_MG36200x.RefOscLoopLockState.ECOL))
    End Function
#End Region

#Region "Memory"
    Public Overridable Function GetStorageDevices() As String
        Dim Devices As String = String.Empty
        Query(":MMEMory:CATalog:MSUSs?", Devices)
        Return Devices
    End Function

    Public Overridable Sub DeleteStorageDevicesDirectory(ByVal directory As String, ByVal device As String)
        ' Each argument is wrapped in double quotes (Chr(34)) and the arguments are separated by a
        ' comma. This member uses plain Write, not the WriteOPC used by the oscillator setters.
        Write(":MMEMory:DELete:DIRectory " & Chr(34) & directory & Chr(34) & "," & Chr(34) & device & Chr(34))
    End Sub

    Public Overridable Sub StoreTraceOnStorageDevice(ByVal label As String, ByVal filePath As String, ByVal device As String)
        ' Builds three quoted, comma-separated arguments, in the order label, file path, device.
        Write(":MMEMory:STORe:TRACe " & Chr(34) & label & Chr(34) & "," & Chr(34) & filePath & Chr(34) & "," & Chr(34) & device & Chr(34))
    End Sub

    Public Overridable Function GetStorageDeviceDirectory(ByVal directory As String, ByVal device As String) As String
        Dim directories As String = String.Empty
        ' The directory and device are quoted the same way as in the delete command, and the raw
        ' catalogue reply is returned unparsed.
        Query(":MMEMory:CATalog:DIRectory? " & Chr(34) & directory & Chr(34) & "," & Chr(34) & device & Chr(34), directories)
        Return directories
    End Function
#End Region

#Region "Self Test"
    ''' <summary>
    ''' Returns False when any entry in the first SYSTEM block reports both "overall status" and
    ''' "fail" in its flattened text. Every entry of that block is also appended to selfTestData.
    ''' The method throws when no element of the reply has a SYSTEM key.
    ''' </summary>
    Public Overridable Function SelfTest(ByRef selfTestData As List(Of String)) As Boolean
        Dim bRetVal As Boolean = True
        Dim bDataFound As Boolean = False
        Dim message As String = String.Empty
        Dim jss As JavaScriptSerializer
        Dim objSelfTestList As Object()
        Dim objSystemList As Object()
        Dim dicSystem As Dictionary(Of String, Object)
        Dim dicInput As Dictionary(Of String, Object)
        Dim dicEntry As KeyValuePair(Of String, Object)
        Dim strMessage As String
        Dim lLoop As Integer
        Dim lLoopInnner As Integer

        ' The query must be written before the sleep and the read; the reply is then taken with a
        ' single Read rather than a Query round trip.
        Write(":TEST:SELFtest?")

        Thread.Sleep(2000) ' Empirical delay for the unit to fill the buffer with data
        Read(message)

        jss = New JavaScriptSerializer()
        ' The reply is expected to be a JSON array of objects, which arrive here as dictionaries.
        ' A reply that is not an array will fail on this assignment.
        objSelfTestList = jss.DeserializeObject(message)

        For lLoop = 0 To objSelfTestList.Length - 1
            dicInput = objSelfTestList(lLoop)
            If dicInput.ContainsKey("SYSTEM") Then
                objSystemList = dicInput("SYSTEM")
                bDataFound = True

                For lLoopInnner = 0 To objSystemList.Length - 1
                    dicSystem = objSystemList(lLoopInnner)
                    ' Flattens an entry into "name<::> key,value :: key,value :: ". For example,
                    ' {"name":"Overall Status","value":"FAIL"} becomes "Overall Status<::>
                    ' value,FAIL :: ", which then sets the result to False.
                    strMessage = dicSystem("name").ToString() & "<::> "
                    For Each dicEntry In dicSystem
                        ' The name key is skipped here because it already leads the message; this
                        ' comparison ignores case.
                        If dicEntry.Key.ToUpper() <> "NAME" Then
                            strMessage = strMessage & dicEntry.Key & "," & dicEntry.Value.ToString() & " :: "
                        End If
                    Next

                    selfTestData.Add(strMessage)
                    If InStr(strMessage.ToUpper(), "OVERALL STATUS") > 0 AndAlso _
                        InStr(strMessage.ToUpper(), "FAIL") > 0 Then
                        bRetVal = False
                    End If
                Next

                'Break out because the data was already collected
                Exit For
            End If
        Next lLoop

        If bDataFound = False Then
            Throw New InstrumentException("System Self Test data was not returned from unit!")
        End If

        Return bRetVal
    End Function

    ''' <summary>
    ''' Returns each failing sub-test as a list of key/value tuples instead of flat strings. The
    ''' result turns False when a top-level "Overall Status" entry contains FAIL. Detail is gathered
    ''' only from SYSTEM or SG entries that appear after that status entry in the array, because the
    ''' detail branch tests the result flag as it stands at that point.
    ''' </summary>
    Public Overridable Function SelfTestOM(ByRef selfTestData As List(Of List(Of Tuple(Of String, String)))) As Boolean
        Dim bRetVal As Boolean = True
        Dim bDataFound As Boolean = False
        Dim message As String = String.Empty

        Try
            Write(":TEST:SELFtest?")

            Thread.Sleep(2000) ' Empirical delay for the unit to fill the buffer with data
            Read(message)

            Dim jss As New JavaScriptSerializer()
            Dim objSelfTestList As Object() = jss.DeserializeObject(message)

            Dim sFailStatus As String = String.Empty
            Dim sKeyCheck As String = String.Empty

            Dim dicFAIL As Object() = Nothing
            Dim dicSub As Dictionary(Of String, Object) = Nothing

            For lLoop = 0 To objSelfTestList.Length - 1
                Dim dicInput As Dictionary(Of String, Object) = objSelfTestList(lLoop)

                If dicInput.ContainsKey("Overall Status") Then
                    If dicInput("Overall Status").ToString.ToUpper().Contains("FAIL") Then
                        bRetVal = False
                    End If
                End If
                sKeyCheck = String.Empty

                ' Once the result flag has been cleared, it stays False for the rest of the loop,
                ' so every later SYSTEM or SG element is examined.
                If bRetVal = False And (dicInput.ContainsKey("SYSTEM") Or dicInput.ContainsKey("SG")) Then
                    ' The section is chosen by the dictionary's first key, not by ContainsKey. An
                    ' element holding SYSTEM under a different first key goes to Case Else, which
                    ' clears bDataFound and skips the element.
                    sKeyCheck = dicInput.Keys.ElementAtOrDefault(0)
                    bDataFound = True
                    Select Case sKeyCheck
                        Case "SYSTEM"
                            dicFAIL = dicInput("SYSTEM") 'sometimes key has new unused label before only FAIL, rely on VALUE in last key
                        Case "SG"
                            dicFAIL = dicInput("SG")
                        Case Else
                            bDataFound = False
                            Continue For
                    End Select

                    ' The last element of the section holds the section's overall verdict in its
                    ' "value" field; a section whose verdict contains PASS adds nothing.
                    sFailStatus = dicFAIL(dicFAIL.Length() - 1)("value").ToString
                    If sFailStatus.ToUpper.Contains("PASS") Then
                        Continue For
                    End If

                    ' Stops one short of the end so that the verdict element is not treated as a
                    ' sub-test.
                    For lLoopInner = 0 To dicFAIL.Length() - 2 'skips last Pass or Fail
                        ' The previous entry's dictionary is emptied before the variable moves on;
                        ' its contents have already been copied into tuples by then.
                        If Not IsNothing(dicSub) Then
                            dicSub.Clear()
                        End If
                        dicSub = dicFAIL(lLoopInner)
                        If dicSub("status").ToString.ToUpper.Contains("FAIL") Then
                            Dim lTuples As List(Of Tuple(Of String, String)) = New List(Of Tuple(Of String, String))()
                            For Each element As KeyValuePair(Of String, Object) In dicSub
                                ' Each key and value is stored as a string. An entry
                                ' {"name":"LO","status":"FAIL"} in SG becomes (name,LO),
                                ' (status,FAIL), followed by the (SG,"") marker added next.
                                lTuples.Add(New Tuple(Of String, String)(element.Key.ToString(), element.Value.ToString()))
                            Next
                            ' STUPID little fix to correct data structure used for the rest of the function
                            'change data back to tuple model so easy to load
                            lTuples.Add(New Tuple(Of String, String)(sKeyCheck, ""))
                            selfTestData.Add(lTuples)
                            lTuples = Nothing
                        End If
                    Next
                End If
            Next lLoop

            ' Throws only when a failure was reported but no SYSTEM or SG detail was matched. A
            ' passing result never throws, even if there is no detail data.
            If bDataFound = False And bRetVal = False Then
                Throw New InstrumentException("System Self Test data was not returned from unit!")
            End If
        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return bRetVal
    End Function
#End Region

#Region "Step Attenuator Methods"
    ''' <summary>
    ''' Purpose: Method returns if unit has step attenuator option
    ''' </summary>
    ''' <returns>
    '''      Returns true if unit has step attenuator
    '''      Returns false if unit has no step attenuator
    ''' </returns>
    Public Overridable Function CheckStepAttenuatorOption() As Boolean
        ' Option 0002 is the marker; the check is an exact token match in the comma-separated
        ' option list, like the oscillator option checks.
        Dim isStepAttenuatorAvailable As Boolean
        Dim opt As String = GetOptions()
        isStepAttenuatorAvailable = True
        If Not opt.Split(",").Contains("0002") Then isStepAttenuatorAvailable = False
        Return isStepAttenuatorAvailable
    End Function

    Public Overridable Sub SetPowerAttenuation(ByVal AttenValue As Attenuation)
        ' Sends the enum's underlying integer, not its name. A member whose value is 10 produces
        ' ":SOURce:POWer:ATTenuation 10 DB".
        Dim buffer As String = ":SOURce:POWer:ATTenuation " & Convert.ToInt32(AttenValue).ToString() & " DB"
        WriteOPC(buffer, 60)
    End Sub

    ''' <summary>
    ''' Returns Double.NaN instead of throwing when the reply does not parse, so callers must check
    ''' with Double.IsNaN.
    ''' </summary>
    Public Overridable Function GetPowerAttenuation() As Double
        Const CMD_POWER_ATTENUATION As String = ":SOURce:POWer:ATTenuation?"
        Dim buffer As String = String.Empty
        Dim value As Double
        Query(CMD_POWER_ATTENUATION, buffer)
        If Double.TryParse(buffer, value) Then
            Return value
        Else
            Return Double.NaN
        End If
    End Function

    Public Overrides Sub SetStepAttenuatorCouplingState(ByVal state As InstrumentObject.State)
        ' The argument sent is the State member name with its first character removed.
        WriteOPC(":SOURce:POWer:ATTenuation:AUTO " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Function GetStepAttenuatorCouplingState() As InstrumentObject.State
        Dim data As String = String.Empty
        Query(":SOURce:POWer:ATTenuation:AUTO?", data)
        data = data.Trim()

        Select Case data.ToUpper()
            Case "ON", "1"
                Return InstrumentObject.State.ON
            Case "OFF", "0"
                Return InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetStepAttenuatorCouplingState' method (Response = " & data & ")", ":SOURce:POWer:ATTenuation:AUTO?")
        End Select
    End Function
#End Region

#Region "RF Amplitude"
    Public Overridable Sub SetAmplitudeALCFlatnessCalState(ByVal state As InstrumentObject.State)
        ' Builds its argument the same way as SetStepAttenuatorCouplingState, dropping the first
        ' character of the State name.
        WriteOPC(":DIAGnostic:CALibration:AMPLitude:FLATness:STATe " & state.ToString().Remove(0, 1), 60)
    End Sub

    Public Overridable Function GetAmplitudeALCFlatnessCalState() As InstrumentObject.State
        Dim data As String = String.Empty
        Query(":DIAGnostic:CALibration:AMPLitude:FLATness:STATe?", data)
        data = data.Trim()

        Select Case data.ToUpper()
            Case "ON", "1"
                Return InstrumentObject.State.ON
            Case "OFF", "0"
                Return InstrumentObject.State.OFF
            Case Else
                Throw New InstrumentException("Invalid response received from 'GetAmplitudeALCFlatnessCalState' method (Response = " & data & ")", ":DIAGnostic:CALibration:AMPLitude:FLATness:STATe?")
        End Select
    End Function

    ''' <summary>
    ''' Sends the JSON text wrapped in single quotes to the data command for the chosen table, then
    ''' sleeps LONG_EMPIRICAL_DELAY after WriteOPC returns. A type that matches no Case leaves only
    ''' the base prefix as the command.
    ''' </summary>
    Public Overridable Sub SetDebugCalAmplitudeData(ByVal CalAmpl As CalAmplitudeType, ByVal CalAmplJSON_String As String)

        Dim sCmd As String = ":DIAGnostic:CALibration:AMPLitude:"
        Select Case CalAmpl
            Case CalAmplitudeType.AMPL_ALC_DATA
                sCmd = sCmd & "ALC:DATA"
            Case CalAmplitudeType.AMPL_BREAKPOINT_DATA
                sCmd = sCmd & "BREakpoint:DATA"
            Case CalAmplitudeType.AMPL_FLATNESS_DATA
                sCmd = sCmd & "FLATness:DATA"
            Case CalAmplitudeType.AMPL_OFFSET_DATA
                sCmd = sCmd & "OFFSet:DATA"
            Case CalAmplitudeType.AMPL_SHAPER_DATA
                sCmd = sCmd & "SHAPer:DATA"
        End Select
        WriteOPC(sCmd & " '" & CalAmplJSON_String & "'", 60)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Uses the same type-to-command mapping as SetDebugCalAmplitudeData, with "?" added to each
    ''' command.
    ''' </summary>
    Public Overridable Function GetDebugCalAmplitudeData(ByVal CalAmpl As CalAmplitudeType) As String

        Dim strReadString As String = String.Empty
        Dim strCmd As String = ":DIAGnostic:CALibration:AMPLitude:"

        Select Case CalAmpl
            Case CalAmplitudeType.AMPL_ALC_DATA
                strCmd = strCmd & "ALC:DATA?"
            Case CalAmplitudeType.AMPL_BREAKPOINT_DATA
                strCmd = strCmd & "BREakpoint:DATA?"
            Case CalAmplitudeType.AMPL_FLATNESS_DATA
                strCmd = strCmd & "FLATness:DATA?"
            Case CalAmplitudeType.AMPL_OFFSET_DATA
                strCmd = strCmd & "OFFSet:DATA?"
            Case CalAmplitudeType.AMPL_SHAPER_DATA
                strCmd = strCmd & "SHAPer:DATA?"
        End Select
        Query(strCmd, strReadString)

        ' Removes every carriage return and line feed, including any inside the body, so that the
        ' JSON comes back as a single line.
        strReadString = strReadString.Replace(Chr(13), "")
        strReadString = strReadString.Replace(Chr(10), "")
        Return strReadString

    End Function

#End Region

#Region "DRO"
    ''' <summary>
    ''' Wraps the initialization text in single quotes and waits LONG_EMPIRICAL_DELAY after the
    ''' write, in the same way as the amplitude data setter.
    ''' </summary>
    Public Overridable Sub SetDebugDROInitializationData(ByVal DROInitData As String)

        Dim sCmd As String = ":DIAGnostic:CALibration:DROscillator:INITialization:DATA"
        WriteOPC(sCmd & " '" & DROInitData & "'", 60)
        Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetDebugDROInitializationData(ByVal CalAmpl As CalAmplitudeType) As String

        Dim strReadString As String = String.Empty
        Dim strCmd As String = ":DIAGnostic:CALibration:DROscillator:INITialization:DATA?"
        ' The query string is fixed, and the reply has its CR and LF characters removed just as
        ' the amplitude reader does.
        Query(strCmd, strReadString)

        strReadString = strReadString.Replace(Chr(13), "")
        strReadString = strReadString.Replace(Chr(10), "")

        Return strReadString

    End Function
#End Region


#Region "ALC"
    ''' <summary>
    ''' Appends the integer value to the chosen ALC debug subcommand. For example, ALC_LEVEL with 5
    ''' sends ":DIAGnostic:DEBug:ALC:LEVel 5". UseWrite sends the command without WriteOPC, and
    ''' SkipDelay leaves out the EMPIRICAL_DELAY pause.
    ''' </summary>
    Public Overridable Sub SetDebugCalALC(ByVal eCalAlcType As CalALCType, ByVal CalAlcTypeValue As Integer, ByVal SkipDelay As Boolean, ByVal UseWrite As Boolean)

        Dim sCmd As String = ":DIAGnostic:DEBug:ALC:"

        Select Case eCalAlcType
            Case CalALCType.ALC_DETECTOR_BREAK_POINT
                sCmd = sCmd & "BREakpoint " & CalAlcTypeValue.ToString
            Case CalALCType.ALC_LEVEL
                sCmd = sCmd & "LEVel " & CalAlcTypeValue.ToString
            Case CalALCType.ALC_OFFSET
                sCmd = sCmd & "OFFset " & CalAlcTypeValue.ToString
        End Select

        If UseWrite Then
            Write(sCmd)
        Else
            WriteOPC(sCmd, 60)
        End If

        'Empirical delay to give the unit time to process the command
        If Not SkipDelay Then
            Thread.Sleep(EMPIRICAL_DELAY)
        End If

    End Sub
#End Region

End Class
