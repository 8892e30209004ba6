Option Explicit On

''' <summary>
''' Handheld driver built directly on SpectrumAnalyzer_Base. It also switches instrument
''' applications and asks the operator to retry when that fails.
''' </summary>
<Serializable()>
Public Class Keysight_Handheld
    Inherits SpectrumAnalyzer_Base

    ''' <summary>
    ''' Create a new spectrum analyzer object based on an HW interface type and the address
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <param name="address">address string, IP address or GPIB address</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub 'New

    ''' <summary>
    ''' Create a new spectrum analyzer object based on a GPIB or LAN resoure name
    ''' </summary>
    ''' <param name="resourceName">A GPIB or LAN resource name string</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub 'New

    ''' <summary>
    ''' Member names are sent as the application names, quoted by SelectMode and compared bare
    ''' by VerifyAndSelectMode, so renaming one changes what is sent and expected.
    ''' </summary>
    Public Enum Application
        CAT
        NA
        SA
        VVM
        ERTA
    End Enum 'Application

    ''' <summary>
    ''' SetDetectionMethod sends member names verbatim, so their spelling is the command text.
    ''' </summary>
    Public Enum DetectionMethodEnum
        AUTO
        NORMal
        POSitive
        NEGative
        SAMPle
        AVERage
    End Enum 'DetectionMethodEnum

    Public Enum FFTSweepModeEnum
        AUTO
        FFT
        ''' <summary>
        ''' Named STEP_MODE because Step is a reserved word in Visual Basic; SetFFTSweepMode
        ''' maps it back to STEP.
        ''' </summary>
        STEP_MODE
    End Enum 'FFTSweepModeEnum

    Public Enum FrequencyReference
        INT
        EXT
    End Enum 'FrequencyReference

    ''' <summary>
    ''' Selects a new measurement for each Channel/IF bandwidth marker
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MeasureMaskEnum
        ChannelPower
        OccupiedBandwidth
        AdjacentChannelPower
        NoCurrentChannelMeas
    End Enum 'MeasureMaskEnum


    ''' <summary>
    ''' The numeric values never reach the instrument, because SetTraceAveragingType sends the
    ''' member name, not the number.
    ''' </summary>
    Public Enum TraceAvgTypeEnum
        LOG = 3
        AUTO = 9
        POW = 10
    End Enum 'AverageType

    ''' <summary>
    ''' Sets the detection method to use with the spectrum analyzer
    ''' </summary>
    ''' <param name="detectionMethod">Detection Method type</param>
    ''' <remarks></remarks>
    Public Sub SetDetectionMethod(ByVal detectionMethod As DetectionMethodEnum)

        Me.Write(":SENSe:DET:FUNC " & detectionMethod.ToString)
    End Sub 'SetDetectionMethod

    ''' <summary>
    ''' SetSweepMode
    ''' </summary>
    ''' <param name="fftSweepMode">sweepMode</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFFTSweepMode(ByVal fftSweepMode As FFTSweepModeEnum)
        Select Case fftSweepMode
            Case FFTSweepModeEnum.STEP_MODE
                Me.Write(":SWEep:TYPE STEP")
            Case Else
                Me.Write(":SWEep:TYPE " & fftSweepMode.ToString)
        End Select
    End Sub 'SetFFTSetMode

    ''' <summary>
    ''' Triggers a new sweep operation
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub TriggerSweep()
        Me.WriteOPC(":INITiate:IMMediate", 60)
    End Sub 'TriggerSweep

    Public Overridable Function GetTraceDataParsed(ByVal traceName As String, Optional ByVal numOfPoints As Integer = 401) As Decimal()
        Dim traceData As String = String.Empty
        Me.Query(":TRACe:DATA? " & traceName, traceData)
        Dim traceList As New List(Of Decimal)
        Dim trace As String()
        ' parse the results for numOfPoints
        trace = Split(traceData, Chr(44)) ' ","


        'make sure there are only numOfPoints trace points
        If (trace.Length <> numOfPoints) Then
            Throw New InstrumentException("Trace points is not equal to " & numOfPoints)
        End If

        Try
            For i As Integer = 0 To numOfPoints - 1
                traceList.Add(ConvertStringToDecimal(trace(i)))
            Next
        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data", ex)
        End Try

        Return traceList.ToArray
    End Function 'GetTraceDataParsed

    ''' <summary>
    ''' Preset the spectrum analyzer
    '''  Modification: Test program does some reset of the SA or set up
    ''' which takes Keysight CAT/NA instruments sometimes up to 10 - 20 seconds
    ''' to complete before returning from a preset for the first time.  
    ''' This is an issue when ASI is used, as ASI is not expecting a delay 
    ''' longer than about 6 seconds.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Preset()
        ' should this be /*rst? :system:fset? resets the device
        ' and clears all errors and status registers
        Me.Write(":SYSTem:PRESet:MODE")
        ' The identity string returned here is discarded.
        Dim modelNum As String = String.Empty
        Me.IdentityQuery(modelNum)
    End Sub 'Preset

    ''' <summary>
    ''' Sets the frequency reference source
    ''' </summary>
    ''' <param name="freqReference">Reference frequency to set</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetFreqRefSource(ByVal freqReference As FrequencyReference)
        Me.Write(":ROSCillator:SOURce " & freqReference.ToString)
    End Sub 'SetFreqRefSource

    ''' <summary>
    ''' Place a marker on the highest point of the trace.
    ''' </summary>
    ''' <param name="markerNumber">Index of the marker to set to the peak</param>
    ''' <remarks>Overridden for Keysight</remarks>
    Public Overrides Sub SetMarkerToPeak(ByVal markerNumber As Integer)
        Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":FUNC:MAX")
    End Sub

    ''' <summary>
    ''' Selects a new measurement for each Channel/IF bandwidth marker
    ''' </summary>
    ''' <param name="measureMask">Flag used to select measurement</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetActiveMeasurement(ByVal measureMask As MeasureMaskEnum)
        Dim activeMeasCmd As String = String.Empty

        Select Case measureMask
            Case MeasureMaskEnum.ChannelPower
                activeMeasCmd = "MEAS:CHAN CHP"
            Case MeasureMaskEnum.OccupiedBandwidth
                activeMeasCmd = "MEAS:CHAN OBW"
            Case MeasureMaskEnum.AdjacentChannelPower
                activeMeasCmd = "MEAS:CHAN ACPR"
            Case Else
                ' NoCurrentChannelMeas and any value outside the enum both send NONE.
                activeMeasCmd = "MEAS:CHAN NONE"
        End Select


        Me.Write(activeMeasCmd)

    End Sub 'SetActiveMeasurement

    ''' <summary>
    ''' Sets the trace averaging type
    ''' </summary>
    ''' <param name="averagingType">Type of averaging to use</param>
    ''' <remarks>Uses the instrument specific averaging types</remarks>
    Public Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum)
        ' enum has instrument specific values
        Me.Write(":SENSe:AVERage:TYPE " & averagingType.ToString)
    End Sub
    ''' <summary>
    ''' Sets the trace averaging type
    ''' </summary>
    ''' <param name="averagingType">Type of averaging to use</param>
    ''' <remarks>Overridden for Keysight because the instrument does not support the trace averaging base class types</remarks>
    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)
        ' This overload always throws. Callers must pass Keysight_Handheld.TraceAvgTypeEnum to
        ' reach the overload above.
        Throw New ArgumentException("Base spectrum analyzer averaging types are not supported.")

    End Sub

    ''' <summary>
    ''' Sets a marker to a specific X-Axis value
    ''' </summary>
    ''' <param name="markerNumber">Marker Index</param>
    ''' <param name="xValue">X-Axis Value</param>
    ''' <remarks>Overridden for Keysight</remarks>
    Public Overrides Sub SetMarkerToXValue(ByVal markerNumber As Integer, ByVal xValue As Decimal)
        Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":X " & xValue)
    End Sub 'SetMarkerToXValue


    ''' <summary>
    ''' Sets or clears a marker based on supplied parameters.
    ''' </summary>
    ''' <param name="markerNumber">Marker Index</param>
    ''' <param name="markerState">Value is instrumentObject.State value</param>
    ''' <remarks>Overridden for Keysight</remarks>
    Public Overrides Sub SetMarkerState(ByVal markerNumber As Integer, ByVal markerState As InstrumentObject.State)
        If markerState = InstrumentObject.State.ON Then
            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":ACTivate")
        Else
            ' Any state other than ON sends AOFF.
            Me.Write(":CALCulate:MARKer" & markerNumber.ToString & ":AOFF")
        End If

    End Sub 'SetMarkerState

    Public Function GetMeasData() As String
        Dim markerValue As String = String.Empty
        Me.Query("CALCulate:MEASurement:DATA?", markerValue)

        ' Returned raw apart from trimming; the caller parses the measurement text.
        Return markerValue.Trim
    End Function 'GetMeasData

    Public Overridable Sub SelectMode(app As Application, Optional waitTimeInSec As Integer = 10)
        Dim cmd As String = String.Empty
        Dim param As String = String.Empty
        Dim expectedResponse As String = String.Empty
        'Make sure model number was cached
        If String.IsNullOrEmpty(Me.ModelNumber) Then
            Dim model As String = String.Empty
            Me.IdentityQuery(model)
        End If

        cmd = "INSTrument:SELect"
        'Prepare the command
        param = """" + [Enum].GetName(GetType(Application), app) + """"
        expectedResponse = param

        ' Write the command
        Me.Write(cmd & " " & param)
        ' waitTimeInSec is converted to milliseconds here. With the default 10 and the fixed
        ' 5000 ms after validation, each call takes at least 15 seconds. Values above 2147483
        ' overflow the multiplication and throw.
        System.Threading.Thread.Sleep(waitTimeInSec * 1000)
        ' Validate the response
        Me.ValidateQueryResponse("INSTrument:SELect", expectedResponse, "Switch Mode to " & [Enum].GetName(GetType(Application), app))
        System.Threading.Thread.Sleep(5000)
    End Sub

    Public Overridable Function GetCurrentApplication() As String
        Dim currentApp As String = String.Empty
        Me.Query(":INST:SEL?", currentApp)
        ' Quotes are stripped here so the result compares directly with bare Application
        ' names, unlike the quoted check in SelectMode.
        currentApp = currentApp.Replace("""", "")
        Return currentApp
    End Function

    Public Sub VerifyAndSelectMode(app As Application, Optional waitTimeInSec As Integer = 60)

        'First Get the Current Mode
        Dim currentApp As Object = ""
        ' currentApp starts empty, so the loop always runs at least once. There is no attempt
        ' limit: it ends only when the reported application matches, or when the operator
        ' picks Cancel, which rethrows the caught exception.
        While currentApp <> [Enum].GetName(GetType(Application), app)
            Dim RetryPopUp As MsgBoxResult = MsgBoxResult.Retry ' Sets the system to a default state that will NOT cause the upcoming while loop to fail
            While (RetryPopUp = MsgBoxResult.Retry)
                Try
                    currentApp = GetCurrentApplication()
                    RetryPopUp = MsgBoxResult.Ok ' If we make it here, then the call passed. Thus, we can reset the RetryPopup with a value that will break the retry loop
                Catch ex As Exception
                    RetryPopUp = MsgBox("Failed to Get Current Application!", MsgBoxStyle.RetryCancel)
                    If RetryPopUp = MsgBoxResult.Cancel Then Throw ex
                End Try
                ' Retry closes any open session and opens a new one before the query is tried
                ' again. The message box blocks until the operator answers.
                If RetryPopUp = MsgBoxResult.Retry Then
                    If Me.IsSessionOpen = True Then
                        Me.CloseSession()
                    End If
                    Me.OpenSession(60000, False, True, True)
                End If
            End While

            ' A successful SelectMode does not end the outer loop by itself; the application
            ' is read back again on the next pass.
            If currentApp <> [Enum].GetName(GetType(Application), app) Then
                ' We must be in the incorrect mode.  Set to the preferred SA measurement.
                Dim RetryPopupSelect As MsgBoxResult = MsgBoxResult.Retry ' Sets the system to a default state that will NOT cause the upcoming while loop to fail
                While (RetryPopupSelect = MsgBoxResult.Retry)
                    Try
                        ' The wait here defaults to 60 seconds, not SelectMode's 10.
                        Me.SelectMode(app, waitTimeInSec) ' Set the application to the passed enumeration value.
                        RetryPopupSelect = MsgBoxResult.Ok ' If we make it here, then the call passed. Thus, we can reset the RetryPopupSelect with a value that will break the retry loop
                    Catch ex As Exception
                        RetryPopupSelect = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If RetryPopupSelect = MsgBoxResult.Cancel Then Throw ex
                    End Try
                    If RetryPopupSelect = MsgBoxResult.Retry Then
                        If Me.IsSessionOpen = True Then
                            Me.CloseSession()
                        End If

                        Me.OpenSession(60000, False, True, True)
                    End If 'RetryPopupSelect = MsgBoxResult.Retry then
                End While 'RetryPopupSelect = MsgBoxResult.Retry
            End If
        End While
        ' allow instrument to setup
        System.Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Returns the currently set reference frequency
    ''' </summary>
    ''' <returns>Reference freq enum</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetFreqRefSource() As FrequencyReference
        Dim refSource As String = String.Empty

        Me.QueryOPC(":ROSCillator:SOURce?", refSource, 20)

        ' Enum.Parse is case-sensitive here, so a reply other than INT or EXT in that exact
        ' case throws ArgumentException, which IsLockedToExtRef passes on to its caller.
        Return CType(System.Enum.Parse(GetType(FrequencyReference), refSource), FrequencyReference)
    End Function 'GetFreqRefSource

    ''' <summary>
    ''' Returns an indication whether or not the instrument is locked to an external
    ''' reference signal.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Overridden for Keysight</remarks>
    Public Overrides Function IsLockedToExtRef() As Boolean
        Dim isLocked As Boolean = False
        ' The result reflects only the selected source: EXT gives True and INT gives False.
        If (Me.GetFreqRefSource() = FrequencyReference.EXT) Then
            isLocked = True
        End If
        Return isLocked
    End Function 'IsLockedToExtRef

End Class 'CLASS: Keysight_Handheld
