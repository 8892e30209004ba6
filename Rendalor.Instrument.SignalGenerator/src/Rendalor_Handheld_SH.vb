' Drives a handheld instrument's vector signal generator mode by building SCPI command strings and
' sending them through the inherited Write, Query, Read and ReadByte calls, so hardware calls need
' an open session from OpenSession first. Setters usually either pause for a fixed empirical delay
' or read the value back through ValidateQueryResponse before returning. Getters parse the text
' reply into numbers, dates, enums or the nested structures. File transfers wrap payloads in IEEE
' 488.2 definite-length blocks ("#", a digit count, the length, then the bytes), and
' StripFileHeader removes that header on the way in. When SimulationMode is set, identity, version
' and application queries return canned constants instead of talking to the hardware, and
' VerifyAndSelectMode combines SelectMode, GetCurrentApplicationNumber and interactive retry
' dialogs to switch modes.
Imports System.Drawing
Imports System.IO
Imports Rendalor.Instrument


''' <summary>
''' Lets instances be serialized; apart from constants, the simulated identity string below is the
''' only instance field this class adds, so it travels with the object.
''' </summary>
<Serializable()>
Public Class Rendalor_Handheld_SH
    Inherits VectorSignalGenerator_Base

#Region "Constants"

    ''' <summary>
    ''' Canned reply for IdentityQuery in simulation mode, built as four comma-separated fields in
    ''' *IDN? order. It is an instance field rather than a Const, so each object carries its own
    ''' copy.
    ''' </summary>
    Private SIMULATION_DEFAULT_IDN_RESPONSE As String =
        "Rendalor" & "," & "MT8222B" & "," & "12345678" & "," & "V0.00"
    Private Const SIMULATION_DEFAULT_FREQ_UPPER_BOUND As Double = 10000000
    Private Const SIMULATION_DEFAULT_FREQ_LOWER_BOUND As Double = 7.1E+9
    ''' <summary>
    ''' Returned as the version text by GetApplicationVersion, GetPackageVersion, GetDeviceInfo and
    ''' GetDeviceInfoSonic when SimulationMode is set.
    ''' </summary>
    Private Const SIMULATION_DEFAULT_VERSION As String = "0.00"
    ''' <summary>
    ''' Simulated current application: GetCurrentApplicationNumber returns its value 25 and
    ''' GetCurrentApplicationName returns its name "VSG".
    ''' </summary>
    Private Const SIMULATION_DEFAULT_APPLICATION As Rendalor_Handheld_SH.ApplicationNumber = ApplicationNumber.VSG

    ''' <summary>
    ''' Pause in milliseconds after most setters before control returns. LONG_EMPIRICAL_DELAY (1500
    ''' ms) is used after frequency, modulation-state, GPS and pattern changes.
    ''' </summary>
    Private Const EMPIRICAL_DELAY As Integer = 500
    Private Const LONG_EMPIRICAL_DELAY As Integer = 1500 'This is used for empirical delay that usually greater than 1 sec.
    ''' <summary>
    ''' FormatVersion decodes a firmware number with these offsets. A value above
    ''' TEST_VERSION_OFFSET gets a "T" prefix and the offset removed. The millions then give the
    ''' major part, the ten-thousands within a million give the minor part, and the last four digits
    ''' give the build.
    ''' </summary>
    Private Const TEST_VERSION_OFFSET As Integer = 100000000 'Test Version
    Private Const MAJOR_VERSION_OFFSET As Integer = 1000000 'Major version
    Private Const MINOR_VERSION_OFFSET As Integer = 10000 'Minor version
    ''' <summary>
    ''' Largest chunk in bytes (2^19 - 1) that IO_GetFile requests per BASe:FILe:GET command; larger
    ''' files are fetched in several chunks and reassembled.
    ''' </summary>
    Private Const MAX_DATA_TRANSFER_SIZE As Long = 524287
#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' Both constructors pass the connection details to the base class and then call
    ''' InitializeForSimulation, which has no body in this class.
    ''' </summary>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
        InitializeForSimulation()
    End Sub


    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
        InitializeForSimulation()
    End Sub
#End Region

    ''' <summary>
    ''' Empty override: simulated answers come instead from the SimulationMode checks in
    ''' IdentityQuery and in the version and application getters.
    ''' </summary>
    Protected Overrides Sub InitializeForSimulation()
    End Sub

    ''' <summary>
    ''' VerifyAndSelectMode calls this with all defaults when it reopens a session after a failure.
    ''' The fourth base argument is fixed at True and is not exposed to callers.
    ''' </summary>
    Public Overloads Sub OpenSession(Optional ByVal timeOutValue As Integer = 150000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True)
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, True)
    End Sub

    ''' <summary>
    ''' Thin pass-through to the base Write, used by the keypad, touch, LED, backlight and
    ''' remote-lockout methods.
    ''' </summary>
    Protected Sub WriteOPC(command As String)
        MyBase.Write(command)
    End Sub

    Protected Sub QueryOPC(ByVal command As String, ByRef responseString As String)
        MyBase.Query(command, responseString)
    End Sub

    ''' <summary>
    ''' Converts to hertz first so the range check works in one unit. For example, 2.4 GHz becomes
    ''' 2400000000 and passes, while 350 MHz becomes 350000000 and throws.
    ''' </summary>
    Public Overrides Sub SetFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        Dim freqInHz As Decimal = InstrumentObject.ConvertToHertz(frequency, unit)

        ' Inclusive window: exactly 400000000 Hz and exactly 6000000000 Hz are both accepted. The
        ' inner ArgumentException carries the converted hertz value.
        If freqInHz < 400000000 Or freqInHz > 6000000000D Then
            Throw New InstrumentException("Frequency must be between 400 MHz to 6 GHz",
                                          New ArgumentException("Frequency: " & freqInHz, "frequency"))
        End If

        ' The invariant culture keeps a period as the decimal separator, so the command never
        ' carries a comma on machines with other regional settings.
        Write(":SENSe:FREQuency:CENTer " & freqInHz.ToString(System.Globalization.CultureInfo.InvariantCulture))

        ' Blocks the calling thread for 1.5 s before returning, so back-to-back frequency changes
        ' are spaced at least that far apart.
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' No range check is made. The dBm value is formatted with the invariant culture (for example
    ''' -10.5 goes out as "-10.5"), and the call then blocks for 500 ms.
    ''' </summary>
    Public Overrides Sub SetPower(ByVal powerInDBm As Double)
        Write(":SENSe:SIGNal:POWer " & powerInDBm.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub


    ''' <summary>
    ''' RF on and off are plain writes followed by the short 500 ms delay; no read-back confirms the
    ''' state.
    ''' </summary>
    Public Overrides Sub SetRFOutputOff()
        Write(":SENSe:RF OFF")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overrides Sub SetRFOutputOn()
        Write(":SENSe:RF ON")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Only State.On maps to 1; any other State value sends 0. The longer 1.5 s pause follows
    ''' either way.
    ''' </summary>
    Public Overrides Sub SetDigitalModState(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.On Then
            Write(":SENSe:SIGNal:MOD 1")
        Else
            Write(":SENSe:SIGNal:MOD 0")
        End If

        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sends the pattern's numeric value, then reads the same setting back through
    ''' ValidateQueryResponse with the expected integer and a label for its error text. For example,
    ''' MODULATION_DIGITAL_QAM goes out and is checked as 7.
    ''' </summary>
    Public Overridable Overloads Sub SetModulationPattern(ByVal modPattern As VSGModPattern)
        Write(":SENS:DEB:MOD1 " & modPattern)
        ValidateQueryResponse(":SENS:DEB:MOD1", CInt(modPattern), "Set Modulation Pattern")
    End Sub

    ''' <summary>
    ''' Pattern deletion is not available through this class: both delete overrides throw
    ''' NotSupportedException without touching the instrument.
    ''' </summary>
    Public Overrides Sub DeleteModulationPattern(ByVal patternParam As VectorSignalGenerator_Base.PatternParameter)
        Throw New NotSupportedException("Unsupported method. Please use the Rendalor_MG3700x class to access this method.")
    End Sub
    Public Overrides Sub DeleteAllModulationPatterns()
        Throw New NotSupportedException("Unsupported method. Please use the Rendalor_MG3700x class to access this method.")
    End Sub

    ''' <summary>
    ''' In simulation mode the canned identity string is returned without any I/O; otherwise the
    ''' base class performs the query.
    ''' </summary>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub


    ''' <summary>
    ''' Reset is routed to Preset, so a subclass that overrides Preset changes Reset's behaviour
    ''' too.
    ''' </summary>
    Public Overrides Sub Reset()
        Preset()
    End Sub

    Public Overridable Sub Preset()
        Write(":SYSTem:PRESet")
        Dim responseString As String = String.Empty

        ' The *IDN? round-trip makes Preset wait until the instrument answers again after the
        ' preset. The reply text is discarded.
        Query("*IDN?", responseString)
    End Sub

    ''' <summary>
    ''' Selects the instrument mode to use (SPA, VNA, etc...)
    ''' </summary>
    ''' <param name="appNumber">Application Number</param>
    ''' <param name="waitTimeInSec">The wait time in seconds for the mode to complete switching (i.e. Booting Software)</param>
    ''' <remarks></remarks>
    Public Overridable Sub SelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 10)
        Dim cmd As String = String.Empty
        ' When ModelNumber is still empty, an identity query is issued first and its reply
        ' discarded. The model check below reads ModelNumber after that.
        If String.IsNullOrEmpty(MyBase.ModelNumber) Then
            Dim dummy As String = String.Empty
            IdentityQuery(dummy)
        End If

        ' Two specific models use a different command for the SPA application. Every other model
        ' and application combination uses INSTrument:NSELect.
        If appNumber = ApplicationNumber.SPA And (ModelNumber = "S331E" Or ModelNumber = "S361E") Then
            cmd = "base:paramval 14,"
        Else
            cmd = "INSTrument:NSELect"
        End If

        ' The number is appended after a space. For example, SPA (1) gives "INSTrument:NSELect 1",
        ' while the alternate form gives "base:paramval 14, 1".
        Write(cmd & " " & CInt(appNumber))
        ' Waits the caller-given number of seconds before asking which application is active. With
        ' the default 10 s plus the fixed 5 s below, one call takes at least 15 s.
        Threading.Thread.Sleep(waitTimeInSec * 1000)
        ' The read-back uses INSTrument:NSELect even when the alternate command was sent, and
        ' compares the reported number with the requested one.
        ValidateQueryResponse("INSTrument:NSELect", CInt(appNumber), "Switch Mode to " & appNumber.ToString)

        'Empirical situation: In SSM mode, LMR15 firmware design can't set correct mode-switching. Add sleep time to monitor application set external INT to low then app status all hardware.
        Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>
    ''' Verify and select mode.  This will use error recovery.  This method should be used with caution, as there is no error recovery on user selected scripts.
    ''' </summary>
    ''' <param name="appNumber"></param>
    ''' <param name="waitTimeInSec"></param>
    ''' <remarks></remarks>
    Public Overloads Sub VerifyAndSelectMode(ByVal appNumber As ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60)
        ' Starts at -1, which matches no ApplicationNumber value, so the outer loop runs at least
        ' once. The loop ends only when the instrument reports the requested application, so a
        ' switch that completes without taking effect is attempted again.
        Dim currentAppNumber As Integer = -1
        While currentAppNumber <> appNumber
            Dim MsgBoxID As MsgBoxResult = MsgBoxResult.Retry
            ' Inner retry loop: a failed read shows a Retry/Cancel dialog. Cancel rethrows the
            ' failure, while Retry closes and reopens the session and tries again. MsgBox blocks
            ' the thread, so this method needs an interactive desktop.
            While MsgBoxID = MsgBoxResult.Retry
                Try
                    currentAppNumber = GetCurrentApplicationNumber()
                    MsgBoxID = MsgBoxResult.Ok
                Catch ex As Exception
                    MsgBoxID = MsgBox("Failed to Get Current Application Number!", MsgBoxStyle.RetryCancel)
                    If MsgBoxID = MsgBoxResult.Cancel Then
                        Throw ex
                    End If
                End Try

                ' Retry is only possible here after a failure, because success sets the value to
                ' Ok. The session is rebuilt with OpenSession defaults before the next attempt.
                If MsgBoxID = MsgBoxResult.Retry Then
                    If Me.IsSessionOpen Then
                        Me.CloseSession()
                    End If
                    Me.OpenSession()
                End If
            End While

            ' Switching is skipped when the instrument already runs the requested application.
            ' Otherwise SelectMode gets the same dialog-driven retry treatment, and the outer loop
            ' then re-reads the application number to confirm.
            If currentAppNumber <> appNumber Then
                MsgBoxID = MsgBoxResult.Retry
                While MsgBoxID = MsgBoxResult.Retry
                    Try
                        SelectMode(appNumber, waitTimeInSec)
                        MsgBoxID = MsgBoxResult.Ok
                    Catch ex As Exception
                        MsgBoxID = MsgBox("Failed to Select Mode!", MsgBoxStyle.RetryCancel)
                        If MsgBoxID = MsgBoxResult.Cancel Then
                            Throw ex
                        End If
                    End Try

                    If MsgBoxID = MsgBoxResult.Retry Then
                        If Me.IsSessionOpen Then
                            Me.CloseSession()
                        End If
                        Me.OpenSession()
                    End If
                End While
            End If
        End While

        ' Adds one extra second after the application is confirmed, before control returns to the
        ' caller.
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Returns the raw option list exactly as the instrument sends it, without trimming or
    ''' splitting.
    ''' </summary>
    Public Overrides Function GetOptions() As String
        Dim options As String = String.Empty
        Query(":SYSTem:OPTions?", options)

        Return options
    End Function

    Public Overridable Sub SetDateTime(ByVal value As Date)
        'Expected format is numbers of seconds since 1/1/1970
        Dim startDate As New Date(1970, 1, 1)
        Dim numSeconds As Long
        Try
            ' Subtracting Date values ignores DateTimeKind, so a local time is sent unchanged as
            ' if it matched the epoch's time base. The Double TotalSeconds is rounded to even when
            ' stored in the Long, so 12.5 s becomes 12.
            numSeconds = (value - startDate).TotalSeconds
        Catch ex As Exception
            Throw New InstrumentException("Failed to set new date/time", ex)
        End Try

        ' The seconds count is concatenated as a whole number with no range check; a date before
        ' the start date produces a negative count.
        Write("SENSe:BASE:Time " & numSeconds)
    End Sub

    ''' <summary>
    ''' Reverses SetDateTime: the reply is taken as a count of seconds and added to the same start
    ''' date.
    ''' </summary>
    Public Overridable Function GetDateTime() As Date
        Dim queryCommand As String = "SENSe:BASE:Time?"
        Dim currentDateTime As Date

        Dim responseString As String = String.Empty
        Query(queryCommand, responseString)

        Dim responseString_Double As Double
        Try
            ' CDbl parses with the current culture. Both parse failures and out-of-range
            ' AddSeconds results are wrapped in an InstrumentException that names the query.
            responseString_Double = CDbl(responseString)
            '1/1/1970 is standard
            Dim startDate As New Date(1970, 1, 1)
            Dim dt As Date = startDate
            currentDateTime = dt.AddSeconds(responseString_Double)
        Catch ex As Exception
            Throw New InstrumentException("Invalid number of seconds", queryCommand, ex)
        End Try
        Return currentDateTime
    End Function

    Public Overridable Function GetApplicationVersion(ByVal appNumber As ApplicationNumber) As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        Dim versionNumber_Double As Double
        Dim responseString As String = String.Empty
        Dim returnString As String = String.Empty

        ' The application number goes out as an integer argument, so VSG queries with 25. The
        ' numeric reply is turned into text by FormatVersion, and a non-numeric reply makes CDbl
        ' throw before any formatting.
        Query("SENSe:BASe:DEBug:VERsion:APP? " & CInt(appNumber), responseString)
        versionNumber_Double = CDbl(responseString)
        returnString = FormatVersion(versionNumber_Double)
        Return returnString
    End Function

    ''' <summary>
    ''' Uses the same decoding as GetApplicationVersion, applied to the package-level version
    ''' number.
    ''' </summary>
    Public Overridable Function GetPackageVersion() As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        Dim versionNumber_Double As Double
        Dim responseString As String = String.Empty
        Dim returnString As String = String.Empty

        Query("SENSe:BASe:DEBug:VERsion:PACKage?", responseString)
        versionNumber_Double = CDbl(responseString)
        returnString = FormatVersion(versionNumber_Double)

        Return returnString
    End Function

    ''' <summary>
    ''' Returns the FPGA reply untrimmed and unparsed.
    ''' </summary>
    Public Overridable Function GetLMRSGFPGAVersion() As String
        Dim queryResponse As String = String.Empty
        Query("SENSe:LMR:FPGA?", queryResponse)
        Return queryResponse
    End Function

    Public Overridable Function GetMBTimer() As String
        Dim responseString As String = String.Empty

        Query(":BASe:TIMEON?", responseString)

        Return responseString
    End Function

    ''' <summary>
    ''' VerifyAndSelectMode compares this number with the requested ApplicationNumber to decide
    ''' whether a switch is still needed.
    ''' </summary>
    Public Overridable Function GetCurrentApplicationNumber() As Integer
        If SimulationMode Then
            Return SIMULATION_DEFAULT_APPLICATION
        End If

        Dim responseString As String = String.Empty

        Query(":INST:NSEL?", responseString)

        ' CInt throws on a blank or non-numeric reply, which VerifyAndSelectMode turns into its
        ' retry dialog.
        Return CInt(responseString)
    End Function

    ''' <summary>
    ''' In simulation this returns the ApplicationNumber name of the canned default instead of
    ''' querying.
    ''' </summary>
    Public Overridable Function GetCurrentApplicationName() As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_APPLICATION.ToString
        End If

        Dim returnString As String = String.Empty

        'The returned string is in format of VNA.
        'VNA? will return "VNA"
        Query(":INST?", returnString)

        'Remove the quote. 
        returnString = Replace(returnString, Chr(34), "")

        ' Quotes are removed before trimming, so a quoted name followed by a line ending comes
        ' back as just the bare name.
        Return returnString.Trim
    End Function

    ''' <summary>
    ''' Numeric parsing is delegated to the base QueryDouble helper, which fills the local through
    ''' its ByRef argument.
    ''' </summary>
    Public Overrides Function GetTemperature() As Double
        Dim temperature As Double
        QueryDouble("BASE:TEMPerature?", temperature)
        Return temperature
    End Function

    ''' <summary>
    ''' The tachometer reading is returned as trimmed text, not converted to a number.
    ''' </summary>
    Public Overridable Function GetFanTachometerReading() As String
        Dim result As String = String.Empty

        Query("BASE:FANTach?", result)

        Return result.Trim
    End Function

    ''' <summary>
    ''' Converting the reply into a Boolean is delegated to the base QueryBoolean.
    ''' </summary>
    Public Overridable Function GetFanFault() As Boolean
        Dim result As Boolean
        QueryBoolean("BASE:FANFault?", result)
        Return result
    End Function

    Public Overridable Function GetBatterySN() As String
        Dim serialString As String = String.Empty

        Query(":BASe:BATTery:SERialnumber?", serialString)
        Return serialString.Trim
    End Function

    ''' <summary>
    ''' Retrieves the battery information for the MS272xB. In the case that the return from the instrument is fewer than 23 pieces of information, returns false
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBatteryInfo(ByRef info As BatteryInformation) As Boolean
        Dim queryResponse As String = String.Empty
        Query(":SENSe:BASe:BATTeryinfo?", queryResponse)

        ' The reply is a flat comma list of name,value pairs such as "temp,25,volt,8100,...". At
        ' least 23 fields are required before parsing starts; otherwise False is returned and info
        ' is left untouched.
        Dim arr As String() = Split(queryResponse, ",")
        If arr.Length < 23 Then
            Return False
        End If

        Dim fieldName As String
        Dim fieldValue As Integer
        Try
            ' Walks the fields two at a time: even indexes hold names and odd indexes their
            ' values. An odd field count leaves the last name without a value, and the resulting
            ' index error surfaces as the InstrumentException below.
            For i As Integer = 0 To arr.Length - 1 Step 2
                fieldName = LCase(arr(i))
                ' Integer.Parse rejects decimals and blanks, so "25.5" throws and aborts the read.
                ' Members already assigned in info keep their new values.
                fieldValue = Integer.Parse(arr(i + 1))
                ' Names are matched in lower case and exactly, including the spaces inside the
                ' multi-word names. Unknown names are skipped, and members whose names never
                ' appear keep whatever values info already held.
                Select Case fieldName
                    Case Is = "temp"
                        info.Temperature = fieldValue
                    Case Is = "volt"
                        info.Voltage = fieldValue
                    Case Is = "curr"
                        info.Current = fieldValue
                    Case Is = "rel"
                        info.RelativeCharge = fieldValue
                    Case Is = "abs"
                        info.AbsoluteCharge = fieldValue
                    Case Is = "t2mt"
                        info.TimeToEmpty = fieldValue
                    Case Is = "cycl"
                        info.CycleCount = fieldValue
                    Case Is = "max error"
                        info.MaxError = fieldValue
                    Case Is = "remaining capacity"
                        info.RemainingCapacity = fieldValue
                    Case Is = "full charge capacity"
                        info.FullChargeCapacity = fieldValue
                    Case Is = "design capacity"
                        info.DesignCapacity = fieldValue
                End Select
            Next
        Catch ex As Exception
            ' The response text is included for diagnosis; the caught exception is not attached as
            ' an inner exception.
            Throw New InstrumentException("Failed to get battery information" & vbNewLine &
                                           "Response: " & queryResponse)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Gets the Battery Information as a string (for logging). Use GetBatteryInfo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBatteryInfo() As String
        ' Sends the same query as the structured overload, but the reply is only trimmed, which
        ' suits logging.
        Dim queryResponse As String = String.Empty
        Query(":SENSe:BASe:BATTeryinfo?", queryResponse)

        Return queryResponse.Trim
    End Function

    Public Overridable Function IsBatteryPowered() As Boolean
        Dim queryResponse As String = String.Empty
        Query("BASe:POWerinfo?", queryResponse)

        Dim response As Long = Long.Parse(queryResponse)
        Return True
    End Function

    ''' <summary>
    ''' Accepts 0 to 100 inclusive; values outside that range throw before anything is sent.
    ''' </summary>
    Public Overridable Sub SetFanSpeed(ByVal speed As Integer)
        'Check the value
        If speed < 0 Or speed > 100 Then
            Throw New InstrumentException("Fan speed is invalid",
                New ArgumentException("Fan speed must be between 0 and 100", "speed"))
        End If

        Write("SENSe:BASe:FANSpeed " & speed)
    End Sub

    ''' <summary>
    ''' Accepts 0 to 100 inclusive, like SetFanSpeed, and rejects other values before writing.
    ''' </summary>
    Public Overridable Sub SetVolume(ByVal level As Integer)
        'Check the value
        If level < 0 Or level > 100 Then
            Throw New InstrumentException("Volume level is invalid",
                New ArgumentException("Volume level must be between 0 and 100", "level"))
        End If

        Write(":SENSe:BASe:VOLume " & level)
    End Sub

    ''' <summary>
    ''' RebootAsFactoryDefault and FactoryDefaultReset send the identical command.
    ''' </summary>
    Public Overridable Sub RebootAsFactoryDefault()
        Write(":CONFigure:BASe:FACTorydefault")
    End Sub

    Public Overridable Sub FactoryDefaultReset()
        Write(":CONFigure:BASe:FACTorydefault")
    End Sub

    ''' <summary>
    ''' Writes the master reset command with no delay or read-back.
    ''' </summary>
    Public Overridable Sub MasterReset()
        Write(":CONFigure:BASe:MASTerreset")
    End Sub

    ''' <summary>
    ''' Resume and suspend each block for 2 s after the write; neither reads a confirmation.
    ''' </summary>
    Public Overridable Sub ResumeMeasurement()
        Write(":INITiate:BASe:RESumemeas")
        'Add empircal delay for system.
        Threading.Thread.Sleep(2000)
    End Sub

    Public Overridable Sub SuspendMeasurement()
        Write(":ABORt")
        'Add empircal delay for system.
        Threading.Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' The query is written and read in two separate steps with a 2 s wait between them. The reply
    ''' is parsed into MBSelfTestStruct as an overall code followed by thirteen value/flag pairs.
    ''' </summary>
    Public Overridable Sub SelfTest(ByRef response As String, ByRef selfTestResult As MBSelfTestStruct)
        Write("BASe:SELFtest?")
        'Add empircal delay for system.
        Threading.Thread.Sleep(2000)

        'We will read it here, because the response string will have extra data.
        response = ""
        Read(response)

        ' Needs at least 27 comma-separated fields. A shorter reply raises an index error partway
        ' through, leaving the earlier members already filled.
        Dim arr As String() = Split(response, ",")
        selfTestResult.OverallFailureCode = CInt(arr(0))
        ' Val reads the leading number and ignores trailing text. Dividing by 1000 scales the
        ' reported integer down, so "3300" becomes 3.3.
        selfTestResult.VSys = Val(arr(1)) / 1000
        ' The flag text converts to Boolean by VB rules: "0" gives False, any other number gives
        ' True, and text other than a number or True/False throws.
        selfTestResult.VSysFailFlag = arr(2)

        selfTestResult.V3_3 = Val(arr(3)) / 1000
        selfTestResult.V3_3FailFlag = arr(4)

        selfTestResult.V2_0 = Val(arr(5)) / 1000
        selfTestResult.V2_0FailFlag = arr(6)

        selfTestResult.VDSP = Val(arr(7)) / 1000
        selfTestResult.VDSPFailFlag = arr(8)

        selfTestResult.V2_5 = Val(arr(9)) / 1000
        selfTestResult.V2_5FailFlag = arr(10)

        selfTestResult.V5_0 = Val(arr(11)) / 1000
        selfTestResult.V5_0FailFlag = arr(12)

        selfTestResult.V4_0 = Val(arr(13)) / 1000
        selfTestResult.V4_0FailFlag = arr(14)

        selfTestResult.V5_8 = Val(arr(15)) / 1000
        selfTestResult.V5_8FailFlag = arr(16)

        selfTestResult.V13_2 = Val(arr(17)) / 1000
        selfTestResult.V13_2FailFlag = arr(18)

        selfTestResult.V24_0 = Val(arr(19)) / 1000
        selfTestResult.V24_0FailFlag = arr(20)

        selfTestResult.VN5_8 = Val(arr(21)) / 1000
        selfTestResult.VN5_8FailFlag = arr(22)

        selfTestResult.VN15_0 = Val(arr(23)) / 1000
        selfTestResult.VN15_0FailFlag = arr(24)

        selfTestResult.VRTC = Val(arr(25)) / 1000
        selfTestResult.VRTC_FailFlag = arr(26)
    End Sub

    ''' <summary>
    ''' Sends the State member's name with its first character removed; no numeric value is used
    ''' here.
    ''' </summary>
    Public Overridable Sub ToggleGPS(ByVal gpsState As InstrumentObject.State)
        Write(":SENSe:GPS " & gpsState.ToString.Substring(1))
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The reference-source query is read instead of a GPS-specific status.
    ''' </summary>
    Public Overridable Function IsGPSLocked() As Boolean
        Dim queryResponse As String = String.Empty

        'We are using the debug model.  
        'This is different then the regular model because the regular model has internal fault in it.
        Query("SENSe:DEBug:REFerence:SOURce?", queryResponse)

        Dim responseValue As Integer
        Try
            responseValue = Integer.Parse(queryResponse)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response string: " & queryResponse)
        End Try

        ' Only a parsed value of exactly 4 counts as locked. Any other integer returns False, and
        ' a non-integer reply throws above.
        Return responseValue = 4
    End Function

    Public Overridable Sub SetGPSBiasTee(ByVal voltage As GPSBiasTeeVoltage)
        Write("SENSe:GPS:VOLTage " & CInt(voltage))
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function GetGPSBiasTee() As GPSBiasTeeVoltage
        Dim queryResponse As String = String.Empty

        Query("SENSe:GPS:VOLTage?", queryResponse)

        Try
            ' CType does not check that the integer is a defined member. An unexpected reply such
            ' as 7 therefore comes back as an undefined GPSBiasTeeVoltage rather than an error.
            Return CType(Integer.Parse(queryResponse), GPSBiasTeeVoltage)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse response to get Bias Tee voltage",
                                          "SENSe:GPS:VOLTage?", ex)
        End Try
    End Function

    ''' <summary>
    ''' The value is read first and the 1 s pause comes after it, so the returned reading was taken
    ''' before the wait.
    ''' </summary>
    Public Overridable Function GetGPSCurrent() As Decimal
        Dim current As Decimal
        QueryDecimal("SENSe:GPS:CURRent?", current)
        'Let program logic wait to get current value for GPS warm-up process.
        Threading.Thread.Sleep(1 * 1000)
        Return current
    End Function


    Public Overridable Function GetGPSInfo() As String
        Dim queryResponse As String = String.Empty
        Query("FETCh:GPS?", queryResponse)
        Return queryResponse
    End Function

    Public Overridable Sub LockTo100MHz()
        Write(":SENSe:BASe:REFerence:DBLock")
    End Sub

    ''' <summary>
    ''' The enum name is sent as is (for example EXTernal), so the mixed case of the member names
    ''' reaches the instrument unchanged.
    ''' </summary>
    Public Overridable Sub SetTriggerType(ByVal trigType As TriggerType)
        Write("TRIGger:SEQuence:SOURce " & trigType.ToString)
    End Sub

    Public Overridable Function TransferData(ByVal sourceFileName As String,
            Optional ByVal destinationFileName As String = Nothing) As Bitmap

        'Does not make sense to copy the file before it is stored.  
        'sent the S2?200 jpeg response to the UI through a bitmap instance.
        If sourceFileName = "" Then
            ' In VB, Nothing compares equal to an empty string, so a null source name also throws
            ' here.
            Throw New InstrumentException("Missing source file name", "sourceFileName")
        End If

        Write(":MMEMory:DATA? '" & sourceFileName & "'")

        Dim fileHeaderLength As Integer
        Dim rawData As Byte() = Nothing
        ' The reply is binary image data, so it is read with ReadByte rather than the text Read.
        ReadByte(rawData)
        ' StripFileHeader removes the #-prefixed length header and returns only the declared
        ' payload bytes.
        rawData = StripFileHeader(rawData, fileHeaderLength)
        ' Because Nothing equals "" in VB, the default Nothing destination means no file is
        ' written.
        If destinationFileName <> "" Then
            ConvertByteArrayToFile(rawData, destinationFileName)
        End If

        ' The MemoryStream covers exactly the stripped payload. The Bitmap constructor throws
        ' ArgumentException if the bytes are not an image format GDI+ can decode.
        Dim memStream As New MemoryStream(rawData, 0, rawData.Length)
        Dim streamBmp As New Bitmap(memStream)
        ' A Bitmap built from a stream needs that stream for its lifetime, so a copy is made. The
        ' stream-backed bitmap and the stream can then be released, and the caller owns the copy.
        Dim bmp As New Bitmap(streamBmp)
        streamBmp.Dispose()

        memStream.Close()

        Return bmp
    End Function

    ''' <summary>
    ''' Folder and file names are wrapped in double quotes (Chr(34)) inside the command.
    ''' </summary>
    Public Overridable Sub IO_DeleteFolder(ByVal folderName As String)
        Write("BASe:DIRectory:DELete " & Chr(34) & folderName & Chr(34))
    End Sub

    Public Overridable Sub IO_DeleteFile(ByVal fileName As String)
        Write(":BASe:FILe:DELete " & Chr(34) & fileName & Chr(34))
    End Sub

    Public Overridable Function IO_FileExists(ByVal fileName As String) As Boolean
        Dim fileExists As Boolean
        Dim fileResponse As String = String.Empty
        Dim count As Integer
        Const RETRY_NUM As Integer = 5

        Write("BASe:FILe:EXIST? " & Chr(34) & fileName & Chr(34))
        ' Polls with up to five reads, sleeping 1 s after each empty one, so a silent instrument
        ' costs about 5 s before False is returned.
        Do
            Read(fileResponse)
            If fileResponse <> "" Then
                Exit Do
            End If
            System.Threading.Thread.Sleep(1000)
            count += 1
        Loop While count < RETRY_NUM

        ' Only the exact reply "2" means the file exists; "0", "1" or an empty string all give
        ' False.
        If fileResponse = "2" Then
            fileExists = True
        End If

        Return fileExists
    End Function

    Public Overridable Function IO_ReadTextFile(ByVal fileName As String) As String
        Write("BASe:FILe:GET " & Chr(34) & fileName & Chr(34))

        Dim returnString As String
        Dim dataIncludingByteCount As String = String.Empty
        Read(dataIncludingByteCount)
        Try
            ' The reply is a definite-length block: the second character is the digit count n, and
            ' the text starts at 1-based position n + 3. For example, "#15hello" gives n = 1 and
            ' returns "hello". The declared length itself is not used, so any trailing characters
            ' are kept.
            returnString = Mid(dataIncludingByteCount, Integer.Parse(Mid(dataIncludingByteCount, 2, 1)) + 3)
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse data when getting file", ex)
        End Try

        Return returnString
    End Function

    ''' <summary>
    ''' Retrieves file or User Configuration file from MS based platform.
    ''' </summary>
    ''' <param name="sourceFileName"></param>
    ''' <param name="destinationFileName"></param>
    ''' <remarks></remarks>
    Public Overridable Function IO_GetFile(ByVal sourceFileName As String, Optional ByVal destinationFileName As String = "") As Byte()
        ' Existence and size are checked first with separate round-trips to IO_FileExists and
        ' GetFileSize. The file is then read in chunks of at most MAX_DATA_TRANSFER_SIZE bytes.
        Dim isFilePresent As Boolean
        isFilePresent = IO_FileExists(sourceFileName)
        If Not isFilePresent Then
            Throw New InstrumentException("File not found!", sourceFileName)
        End If

        Dim fileSize As Long = GetFileSize(sourceFileName)
        Dim stripAtBeginning As Boolean
        Dim fileHeaderLength, readSize As Integer
        Dim numIterations As Long
        Dim remainder As Long
        ' DivRem gives the number of full chunks and the leftover. For example, 1000000 bytes
        ' gives one full chunk of 524287 and a remainder of 475713. The loop runs numIterations +
        ' 1 times, and the last pass fetches the remainder.
        numIterations = System.Math.DivRem(fileSize, MAX_DATA_TRANSFER_SIZE, remainder)

        Dim returnData() As Byte = Nothing
        Dim dataChunk() As Byte
        stripAtBeginning = True
        ' The header length is predicted from the digit count of the total size plus the '#' and
        ' digit-count characters, so 1000000 (7 digits) gives 9. StripFileHeader overwrites it
        ' with the length found in each chunk.
        fileHeaderLength = fileSize.ToString.Length + 2
        'This is a special case.
        'In the old way in VBC#, vbc# is using byte array directly from the file,
        'but later, put everything into the memory stream, before sending TCP/IP
        'However, it affects user configuration size >512KB.

        For i As Integer = 0 To numIterations
            dataChunk = Nothing
            Dim position As Integer
            If i = numIterations Then
                ' The last request asks for the remainder plus one header length per pass made:
                ' 475713 + 2 * 9 = 475731 in the example above.
                position = remainder + ((numIterations + 1) * fileHeaderLength)
                Write("BASe:FILe:GET " & Chr(34) & sourceFileName & Chr(34) & ", " & readSize & ", " & position)
                ReadByte(position, dataChunk)
            Else
                ' Each GET names the offset already received (readSize) and the count wanted, and
                ' ReadByte is told how many bytes to expect.
                Write("BASe:FILe:GET " & Chr(34) & sourceFileName & Chr(34) & ", " & readSize & ", " & MAX_DATA_TRANSFER_SIZE)
                ReadByte(MAX_DATA_TRANSFER_SIZE, dataChunk)
            End If

            dataChunk = StripFileHeader(dataChunk, fileHeaderLength)
            ' ReDim Preserve grows the buffer by the chunk's length while keeping the bytes
            ' received so far. In the example, it grows from 524287 to 1000000 bytes when the
            ' second chunk holds the remainder.
            ReDim Preserve returnData(readSize + dataChunk.GetUpperBound(0))
            If stripAtBeginning Then
                Array.Copy(dataChunk, 0, returnData, 0, dataChunk.Length)
            Else
                Array.Copy(dataChunk, 0, returnData, readSize, dataChunk.Length)
            End If
            ' readSize becomes the total received so far. It serves as both the next offset sent
            ' to the instrument and the copy position for the next chunk.
            readSize = returnData.GetUpperBound(0) + 1
            stripAtBeginning = False
        Next

        ' As in TransferData, an empty destination means the bytes are only returned, not saved.
        If destinationFileName <> "" Then
            ConvertByteArrayToFile(returnData, destinationFileName)
        End If
        Return returnData
    End Function

    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As String)
        ' Sends the whole text in one command as a definite-length block made of the length's
        ' digit count, the length and the data, so "abc" yields ",3,0,#13abc". Any reply other
        ' than "1" throws.
        Dim dataLength As String = data.Length.ToString
        'Using the OLD syntax.  Old syntax will close the session with ALL the WRTIE/READ session.
        'Please do the querybyte.

        Write("BASe:FILe:PUT " & Chr(34) & targetFile & Chr(34) & "," & dataLength & ",0,#" & dataLength.Length & dataLength & data)

        Dim response As String = String.Empty
        Read(response)

        If response <> "1" Then
            Throw New InstrumentException("Response after writing file was not '1'")
        End If
    End Sub

    ''' <summary>
    ''' Splits the data into requests of at most 8192 bytes. Each request carries the total size,
    ''' the offset already sent and a definite-length block, so 20000 bytes go out as 8192, 8192 and
    ''' 3616 at offsets 0, 8192 and 16384. Empty data sends nothing.
    ''' </summary>
    Public Overridable Sub IO_PutFile(ByVal targetFile As String, ByVal data As Byte())
        Dim maxChars As Integer
        Dim command As String
        Dim handle As Integer
        Dim nextRequestSize As Integer
        Dim numBytesWritten As Integer
        Dim memStream = New MemoryStream(data)

        Dim totalNumBytesToWrite As Long = memStream.Length
        maxChars = totalNumBytesToWrite
        ' maxChars counts the bytes still to send and falls by each request's size until it
        ' reaches zero.
        While maxChars <> 0
            If maxChars < 8192 Then
                nextRequestSize = maxChars
            Else
                nextRequestSize = 8192
            End If

            ' Update Number of Bytes written
            numBytesWritten = totalNumBytesToWrite - maxChars

            ' The header ends with the block prefix, for example "#43616" for the final 3616-byte
            ' chunk above. The data bytes follow it in the same buffer.
            command = "BASe:FILe:PUT " & Chr(34) & targetFile & Chr(34) & "," & totalNumBytesToWrite.ToString & "," & numBytesWritten.ToString & ",#" & nextRequestSize.ToString.Length & nextRequestSize.ToString
            Try

                '
                ' Allocate one larger byte to add a 0 character,
                ' to make a null terminated C-style string.
                '
                Dim bufferByte = New Byte((nextRequestSize + command.Length)) {}
                Dim inputData As Byte() = Nothing

                ' Convert.ToByte on a Char throws OverflowException for characters above 255, so
                ' the target name must stay within single-byte characters.
                For i As Integer = 0 To command.Length - 1 Step 1
                    bufferByte(i) = Convert.ToByte(command(i))
                Next

                ' Seek over the previously sent data
                If handle <> 0 Then
                    memStream.Seek(numBytesWritten, SeekOrigin.Begin)
                End If

                ' Note that charBuffer begins after the added length of the command.
                memStream.Read(bufferByte, command.Length, nextRequestSize)
                Threading.Thread.Sleep(50)

                ' Write the length to a Signal, converting to byte type for function call.
                Query(bufferByte, inputData)
                ' The instrument acknowledges each chunk with a single byte, and anything other
                ' than one byte of value 49 (ASCII "1") stops the upload.
                If inputData.Length <> 1 OrElse inputData(0) <> 49 Then
                    memStream.Close()
                    Throw New InstrumentException("Invalid byte received (" & If(inputData.Length > 0, CStr(inputData(0)), "") & ") after sending data", "BASe:FILe:PUT")
                End If
            Catch ex As Exception
                memStream.Close()
                ' Failures inside the Try close the stream before rethrowing, and the bare Throw
                ' keeps the original stack trace.
                Throw
            End Try

            ' Update the count of remaining bytes to be sent  
            maxChars = maxChars - nextRequestSize
        End While
        memStream.Close()

    End Sub

    Public Overridable Function GetMACAddress() As String
        Dim returnString As String
        Dim queryResult As String = String.Empty
        Dim responseIndex As Integer

        Query(":SENSe:BASe:MACaddress?", queryResult)
        returnString = String.Empty
        responseIndex = 0
        ' Takes two characters at offsets 0, 3, 6, 9, 12 and 15, skipping the separator after each
        ' pair, and upper-cases the resulting twelve characters. A reply shorter than 17
        ' characters makes Substring throw.
        Do
            returnString = returnString & queryResult.Substring(responseIndex, 2)
            responseIndex += 3
        Loop While responseIndex <= 15
        Return UCase(returnString)

    End Function

    ''' <summary>
    ''' The StorageLocation name is sent verbatim, including its mixed case, for example INTernal.
    ''' </summary>
    Public Overridable Sub SetStorageLocation(ByVal location As StorageLocation)
        Write(":MMEMory:MSIS " & location.ToString)
    End Sub

    ''' <summary>
    ''' Returns as soon as the command is written; nothing waits for the save to finish.
    ''' </summary>
    Public Overridable Sub SaveSetup(ByVal fileName As String)
        Write(":MMEMory:STORe:STATe 0," & Chr(34) & fileName & Chr(34))
        'This is a long process.  May have timeout problem.
    End Sub

    Public Overridable Sub SaveJPEG(ByVal fileName As String)
        'Do not use the save to define file type.
        Write(":MMEMory:STORe:JPEG " & Chr(34) & fileName & Chr(34))
        'This is a long process.  May have timeout problem.
    End Sub

    Public Overridable Sub SaveTrace(ByVal fileName As String)
        Write(":MMEMory:STORe:TRACe 0," & Chr(34) & fileName & Chr(34))
    End Sub

    ''' <summary>
    ''' The extension check is case-sensitive, so "setup.STP" becomes "setup.STP.stp". A name with
    ''' any other extension gets .stp appended after it.
    ''' </summary>
    Public Overridable Sub RecallSetup(ByVal fileName As String)
        'Allow user to call the recall without extension.
        If IO.Path.GetExtension(fileName) <> ".stp" Then
            fileName = fileName & ".stp"
        End If

        Write(":MMEMory:LOAD:STATe 1," & Chr(34) & fileName & Chr(34))
    End Sub

    Public Overridable Sub RecallTrace(ByVal fileName As String)
        Write(":MMEMory:LOAD:TRACe 1," & Chr(34) & fileName & Chr(34))
    End Sub

    ''' <summary>
    ''' Blocks for 40 s after the load command, with no read-back.
    ''' </summary>
    Public Overridable Sub LoadInstacalData(ByVal fileName As String)
        Write(":MMEMory:LOAD:INSTacal 1," & Chr(34) & fileName & Chr(34))
        Threading.Thread.Sleep(40000)
    End Sub

    ''' <summary>
    ''' The key's numeric value is sent as a decimal integer, so ENTER_KEY_DOWN goes out as 51.
    ''' </summary>
    Public Overridable Sub SendKeyPress(ByVal keyPressValue As KeyPressEnum)
        Write(":BASE:KEYPress " & CInt(keyPressValue))

    End Sub

    ''' <summary>
    ''' The serial text is trimmed before returning.
    ''' </summary>
    Public Overridable Function GetExternalSN() As String
        Dim queryResult As String = String.Empty

        Query(":SENSe:BASe:EXTserial?", queryResult)
        Return Trim(queryResult)

    End Function

    Public Overridable Function GetDeviceInfo(ByVal deviceID As DeviceID) As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        Dim versionNumber_Double As Double
        Dim responseString As String = String.Empty

        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & CInt(deviceID), responseString)

        ' The raw reply is reshaped according to the device type. Any ID not listed falls to Case
        ' Else and is returned unchanged and untrimmed.
        Select Case deviceID
            Case DeviceID.DEV_CPU_FPGA_VERSION, DeviceID.DEV_CLK_VERSION, DeviceID.DEV_DEC_VERSION, DeviceID.DEV_MEZZ_FPGA_VERSION,
            DeviceID.DEV_SPA_FPGA, DeviceID.DEV_DSP_FPGA, DeviceID.DEV_MWVNA_DSP_FPGA, DeviceID.DEV_PIM_FPGA
                ' Val reads the number, and the result is 1 + value/100 formatted with two
                ' decimals. So "25" gives 1.25 and "5" gives 1.05.
                responseString = 1 + (Val(responseString) / 100)
                responseString = Format(Val(responseString), "#.00")

            ' There is no added 1 here: "125" gives 1.25 and "50" gives .50, because the # format
            ' digit drops a leading zero.
            Case DeviceID.DEV_TG_FPGA
                responseString = Val(responseString) / 100
                responseString = Format(Val(responseString), "#.00")
            Case DeviceID.DEV_MWVNA_FPGA
                versionNumber_Double = Convert.ToDouble(responseString)
                responseString = FormatVersion(versionNumber_Double)

            ' Serial numbers shorter than eight characters get leading zeros, so "12345" becomes
            ' "00012345". Longer serials are left unchanged.
            Case DeviceID.DEV_SPA_SN, DeviceID.DEV_VNA_SN, DeviceID.DEV_TG_SN, DeviceID.DEV_MWVNA_SN
                'SN : XX-10227-011-012345
                'pad left with zeros to ensure the correct value is obtained.
                responseString = responseString.PadLeft(8, "0"c)
            Case Else
        End Select

        Return responseString
    End Function

    ''' <summary>
    ''' No range check is made; the value is sent as a whole number and followed by a 500 ms pause.
    ''' </summary>
    Public Overridable Sub Set26MHzDAC(ByVal value As Long)
        Write(":SENSe:BASe:REFerence:MBTune " & value)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Overridable Function Get26MHzDAC() As Long
        Dim response As String = ""
        Query(":SENSe:BASe:REFerence:MBTune?", response)
        ' The String reply converts implicitly to Long, which throws InvalidCastException for
        ' non-numeric text and rounds a decimal value.
        Return response
    End Function

    Public Overridable Sub LockModelForService(ByVal lockState As InstrumentObject.State)
        If lockState = State.On Then
            Write(":DEBug:SYSTem:LOCK " & Chr(39) & "<service-passcode>" & Chr(39) & ",1")
        Else
            Write(":DEBug:SYSTem:LOCK " & Chr(39) & "<service-passcode>" & Chr(39) & ",0")
        End If
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub


    Public Overridable Function GetBatteryInfoSonic(ByRef info As BatteryInformationSonic) As Boolean
        Dim queryResponse As String = String.Empty
        Query(":SENSe:BASe:BATTeryinfo?", queryResponse)

        System.Threading.Thread.Sleep(MINOR_VERSION_OFFSET)

        ' The reply must contain exactly one ">", and only the part after it is used.
        Dim ExtSupplyArr As String() = Split(queryResponse, ">")
        If ExtSupplyArr.Length <> 2 Then
            Return False
        End If

        ' Exactly nine comma-separated fields are expected and assigned in order. Any other count
        ' returns False without changing info.
        Dim arr As String() = Split(ExtSupplyArr(1), ",")
        If arr.Length <> 9 Then
            Return False
        End If

        ' CInt rounds decimals and throws on text, and a failure midway leaves the earlier fields
        ' already written to info.
        Try
            info.ExtSupplyPresent = CInt(arr(0))
            info.Batt1Installed = CInt(arr(1))
            info.Batt1Fault = CInt(arr(2))
            info.Batt1Charging = CInt(arr(3))
            info.PercentChargeRemaining1 = CInt(arr(4))
            info.Batt2Installed = CInt(arr(5))
            info.Batt2Fault = CInt(arr(6))
            info.Batt2Charging = CInt(arr(7))
            info.PercentChargeRemaining2 = CInt(arr(8))
        Catch ex As Exception
            Throw New InstrumentException("Failed to get battery information" & vbNewLine &
                                           "Response: " & queryResponse)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The State's numeric value is written and then read back for confirmation through
    ''' ValidateQueryResponse.
    ''' </summary>
    Public Overridable Sub SetAudioState(ByVal audioState As InstrumentObject.State)
        Write(":SENSe:BASe:VOLume:AUDio " & CInt(audioState))
        ValidateQueryResponse(":SENSe:BASe:VOLume:AUDio", CInt(audioState), "Set Audio State")
    End Sub

    ''' <summary>
    ''' Accepts 0 to 10 inclusive, a narrower range than the volume and fan setters, and throws
    ''' before writing for other values.
    ''' </summary>
    Public Overridable Sub SetBrightnessLevel(ByVal level As Integer)
        'Check the value
        If level < 0 Or level > 10 Then
            Throw New InstrumentException("Brightness level is invalid",
                New ArgumentException("Brightness level must be between 0 and 10", "level"))
        End If

        Write(":SENSe:BASe:BRIGhtness " & level)
    End Sub

    ''' <summary>
    ''' Unlike GetDeviceInfo, the reply is only trimmed and never reformatted.
    ''' </summary>
    Public Overridable Function GetDeviceInfoSonic(ByVal deviceID As DeviceIDSonic) As String
        If SimulationMode Then
            Return SIMULATION_DEFAULT_VERSION
        End If

        Dim responseString As String = String.Empty

        Query(":SENSe:BASe:DEBug:VERsion:DEVice? " & CInt(deviceID), responseString)
        'Looks like Sonic version starts off with V1.0 as defalut.  
        'Changes only for production version.
        Return Trim(responseString)
    End Function

    ''' <summary>
    ''' The serial is sent unquoted, and the read-back is compared with the same string.
    ''' </summary>
    Public Overridable Sub SetSonicModuleSN(ByVal moduleSN As String)
        Write("SENSe:BASe:OPTserial " & moduleSN)
        ValidateQueryResponse("SENSe:BASe:OPTserial", moduleSN, "Set Module SN")

    End Sub


    Public Overridable Sub LoadKeyPadTest()
        WriteOPC("BASe:KEYPadtest")
    End Sub

    Public Overridable Sub SetTouchScreenDisplay()

        WriteOPC("SENSe:BASe:TOUChtest")
    End Sub


    ''' <summary>
    ''' The leading underscore of the PowerLEDState name is removed, so _INT is sent as INT.
    ''' </summary>
    Public Overridable Sub SetLEDPowerState(ByVal state As PowerLEDState)
        WriteOPC("DEBug:LED:TEST:POWer " & state.ToString.Remove(0, 1))
    End Sub

    Public Overridable Sub SetLEDChargeColor(ByVal color As ChargeLEDColor)
        ' ChargeLEDColor names are sent verbatim, for example YELLOW.
        WriteOPC("DEBug:LED:TEST:CHARging " & color.ToString)
    End Sub

    Public Overridable Sub SetBacklightState(ByVal state As InstrumentObject.State)
        ' Drops the first character of the State member's name, as ToggleGPS does.
        WriteOPC("DEBug:BACKlight:TEST " & state.ToString.Remove(0, 1))
    End Sub

    Public Overridable Sub StartLEDTest()
        WriteOPC("DEBug:LED:TEST:STARt")
    End Sub

    Public Overridable Sub StopLEDTest()
        WriteOPC("DEBug:LED:TEST:END")
    End Sub


    ''' <summary>
    ''' Uses the same block format as IO_PutFile(String), but with the PUT? query form. A reply
    ''' other than "1" yields False instead of an exception.
    ''' </summary>
    Public Overridable Function IO_PutFileSonic(ByVal targetFile As String, ByVal data As String) As Boolean
        Dim isOK As Boolean
        Dim dataLength As String = data.Length.ToString
        'Using the OLD syntax.  Old syntax will close the session with ALL the WRTIE/READ session.
        'Please do the querybyte.

        Write("BASe:FILe:PUT? " & Chr(34) & targetFile & Chr(34) & "," & dataLength & ",0,#" & dataLength.Length & dataLength & data)

        Dim response As String = String.Empty
        Read(response)

        If response = "1" Then
            isOK = True
        Else
            isOK = False
        End If

        Return isOK
    End Function


    ''' <summary>
    ''' True sends 1 and False sends 0, with no read-back.
    ''' </summary>
    Public Overridable Sub SetRemoteLockOut(ByVal isRemoteLockoutMode As Boolean)
        Dim scpi_command As Integer = 0
        If isRemoteLockoutMode Then
            scpi_command = 1
        Else
            scpi_command = 0
        End If

        WriteOPC("BASe:REMote " & scpi_command.ToString)
    End Sub


#Region "Private Functions"

    'Remove the header from a series of bytes.
    Private Function StripFileHeader(ByVal sourceData As Byte(), ByRef headerLength As Integer) As Byte()
        ' The byte at index 1 is the digit count n. For a block "#3512...", n = 3, the length text
        ' "512" sits at indexes 2 to 4, the header is 5 bytes and 512 payload bytes are copied
        ' from index 5. The byte at index 0 is not checked, and a non-digit at index 1 makes
        ' Convert.ToInt32 throw.
        Dim charToRead As Integer = Convert.ToInt32(Chr(sourceData(1)).ToString)
        Dim dataLengthString As String = String.Empty
        For i As Integer = 0 To charToRead - 1
            Dim temp As Char = Chr(sourceData(i + 2))
            dataLengthString += temp.ToString
        Next

        ' The digit string converts implicitly to Long. If the block claims more bytes than were
        ' received, Array.Copy throws.
        Dim numberOfBytes As Long = dataLengthString
        ' headerLength is reported back through ByRef so callers learn how many bytes preceded the
        ' payload.
        headerLength = charToRead + 2
        Dim startOfFile As Integer = headerLength
        Dim returnData() As Byte = New Byte(numberOfBytes - 1) {}

        Array.Copy(sourceData, startOfFile, returnData, 0, numberOfBytes)
        Return returnData
    End Function

    'helper function to get the total number of bytes of a file on the handheld
    Private Function GetFileSize(ByVal fileName As String) As Long
        Dim directoryTree As String = String.Empty
        Dim returnSize As Long

        Query("BASe:DIRectory:TREE", directoryTree)
        ' The directory tree is split into lines. Within each line, the space-separated fields at
        ' positions 0, 1 and 3 give the name, extension and size, and "/" + name + "." + extension
        ' must match the requested path, ignoring case.
        Dim arr() As String = Split(directoryTree, vbCrLf)
        ' If no line matches, this stays empty and Convert.ToInt64 below throws FormatException.
        Dim strFileSize As String = String.Empty
        Dim arr2() As String

        For Each currentFile As String In arr
            arr2 = currentFile.Split(" "c)
            If String.Concat("/", arr2(0), ".", arr2(1)).ToUpper = fileName.ToUpper Then
                ' The first matching line wins, and later lines are not examined.
                strFileSize = arr2(3).Trim
                Exit For
            End If
        Next
        'Get file size from directory tree
        returnSize = Convert.ToInt64(strFileSize)


        Return returnSize
    End Function

    'Convert byte array to file
    Private Sub ConvertByteArrayToFile(ByVal data As Byte(), ByVal destinationFileName As String)
        ' FileMode.Create replaces any existing file at the destination path.
        Dim fs As New FileStream(destinationFileName, FileMode.Create, FileAccess.Write)

        fs.Write(data, 0, data.Length)
        fs.Close()

    End Sub

    'parses the version number in the handheld (i.e. 116164099) into a string (i.e. V116.16.4099)
    Private Function FormatVersion(ByVal versionNumber As Double) As String
        Dim version As String

        ' The test is strictly greater: exactly 100000000 keeps "V" and shows as major 100. For
        ' example, 102030005 becomes "T2.03.0005".
        If versionNumber > TEST_VERSION_OFFSET Then
            versionNumber = versionNumber - TEST_VERSION_OFFSET
            version = "T"
        Else
            version = "V"
        End If

        Dim minorVersion As Integer
        Dim majorVersion As Integer
        Dim testVersion As Integer

        ' The last four digits give the build, so 2030005 gives 5.
        testVersion = versionNumber Mod MINOR_VERSION_OFFSET
        ' Removing the build, taking the remainder below a million and dividing by 10000 gives the
        ' minor part: (2030000 Mod 1000000) / 10000 = 3, printed as "03".
        minorVersion = ((versionNumber - testVersion) Mod MAJOR_VERSION_OFFSET) / MINOR_VERSION_OFFSET
        ' Dropping everything below a million and dividing gives the major part, 2 in the example,
        ' assigned from a Double result to an Integer.
        majorVersion = (versionNumber - (versionNumber Mod MAJOR_VERSION_OFFSET)) / MAJOR_VERSION_OFFSET

        version = version & majorVersion & "."
        version = version & minorVersion.ToString.PadLeft(2, "0"c)

        'If testVersion is 0 at the end of the version then it is not displayed at all
        If testVersion <> 0 Then
            ' A non-zero build is padded to four digits, so 5 prints as 0005, while 3010000 prints
            ' as V3.01 with no build part.
            version = version & "." & testVersion.ToString.PadLeft(4, "0"c)
        End If

        Return version
    End Function

    'constructs a legacy command using the passed in values
    Private Function ConstructLegacyCommand(ByVal requestType As Integer, ByVal cmdParam As Integer, ByVal parameter As Double) As String
        ' Builds "LEG? type,param,value". parameter.ToString uses the current culture, so 1.5 can
        ' render with a comma under some regional settings.
        Return "LEG? " & requestType.ToString & "," & cmdParam.ToString & "," & parameter.ToString
    End Function

#End Region

    ''' <summary>
    ''' Written and read as two steps with a 3 s wait between them; the raw reply is returned
    ''' unparsed.
    ''' </summary>
    Public Sub VSGSelfTest(ByRef response As String)
        Write("INITiate:VSG:SELFtest?")
        'This is longer process.  Add empirircal delay for system.
        Threading.Thread.Sleep(3000)

        'We will read it here, because it more string is more than response return length.
        response = ""
        Read(response)

    End Sub

    Public Function VSG_GetTemperature() As Single
        Dim responseString As String = String.Empty

        Query("DEBug:TGTemp?", responseString)

        Try
            ' Single.Parse uses the current culture. A malformed reply is rethrown as an
            ' InstrumentException carrying the text and the original error.
            Return Single.Parse(responseString)
        Catch ex As Exception
            Throw New InstrumentException("Invalid response: " & responseString, ex)
        End Try
    End Function

    ''' <summary>
    ''' The MOD2 and MOD3 debug setters both send the integer unchecked and pause 500 ms, with no
    ''' read-back.
    ''' </summary>
    Public Sub VSG_SetModDebug2(ByVal val As Integer)
        Write(":SENSe:DEBug:MOD2 " & val.ToString)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    Public Sub VSG_SetModDebug3(ByVal val As Integer)
        Write(":SENSe:DEBug:MOD3 " & val.ToString)
        Threading.Thread.Sleep(EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' Sets the pattern destination.  Note this is only used when loading patterns from a user file.  This should not be used from internal patterns.
    ''' </summary>
    ''' <param name="destination"></param>
    ''' <remarks></remarks>
    Public Overridable Sub VSG_SetPatternDestination(ByVal destination As Integer)
        ' The destination is read back through ValidateQueryResponse after writing.
        Write(":SENS:DEB:MOD4 " & destination)
        ValidateQueryResponse(":SENS:DEB:MOD4", destination, "Set Pattern Destination")
    End Sub

    Public Function VSG_GetPatternVersion() As String
        Dim returnString As String
        Dim queryResponse As String = String.Empty

        Query("BASe:FILe:GET '/card0/sys/app/VSG/patterns/VSG_STD_Pattern_Info.txt'", queryResponse)
        ' The fetched text is split on the PACKAGE_VERSION= marker, and the four characters after
        ' the first occurrence are trimmed and returned. A reply without the marker makes arr(1)
        ' throw.
        Dim arr As String() = Split(queryResponse, "PACKAGE_VERSION=")
        returnString = Mid(arr(1), 1, 4)
        Return returnString.Trim
    End Function

    Public Function VSG_LoadPatternFromBase() As Boolean
        ' The timeout is raised to 240000 while the standard patterns load and then set to 60000,
        ' not to the value in force before. If Read throws, the larger timeout stays in effect.
        SetInstrumentTimeout(240000)
        Write(":DEBug:PROGram:STANdard?")
        Threading.Thread.Sleep(2000)

        Dim queryResponse As String = String.Empty
        Read(queryResponse)
        SetInstrumentTimeout(60000)

        ' Only a trimmed reply of "1" counts as success.
        If queryResponse.Trim = "1" Then
            Return True
        End If
        Return False
    End Function

    Public Overridable Sub VSG_SetMainSignalState(ByVal state As InstrumentObject.State)
        Write(":SENS:SIGN:STAT " & CInt(state))
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
        ' The read-back runs 1.5 s after the write because the pause sits between them.
        ValidateQueryResponse(":SENS:SIGN:STAT", CInt(state), "Set Main Signal State")

    End Sub

    ''' <summary>
    ''' The noise and interferer setters write the value and confirm it through
    ''' ValidateQueryResponse with no delay. Power values use VB's default Double-to-String
    ''' conversion.
    ''' </summary>
    Public Sub VSG_SetNoiseState(ByVal state As InstrumentObject.State)
        Write(":SENS:NOIS:STAT " & CInt(state))
        ValidateQueryResponse(":SENS:NOIS:STAT", CInt(state), "Set Noise State")
    End Sub

    Public Sub VSG_SetNoisePower(ByVal powerInDBm As Double)
        Write(":SENS:NOI:POW " & powerInDBm)
        ValidateQueryResponse(":SENS:NOI:POW", powerInDBm, "Set Noise Power")
    End Sub

    Public Overridable Sub VSG_SetInterfererState(ByVal state As InstrumentObject.State)
        Write(":SENS:INT:STAT " & CInt(state))
        ValidateQueryResponse(":SENS:INT:STAT", CInt(state), "Set Interferer State")
    End Sub

    Public Sub VSG_SetInterfererPower(ByVal powerInDBm As Double)
        Write(":SENS:INT:POW " & powerInDBm)
        ValidateQueryResponse(":SENS:INT:POW", powerInDBm, "Set Interferer Power")
    End Sub

    Public Overridable Sub VSG_SetInterfererModState(ByVal state As InstrumentObject.State)
        Write(":SENS:INT:MOD " & CInt(state))
        ValidateQueryResponse(":SENS:INT:MOD", CInt(state), "Set Interferer Mod State")
    End Sub

    ''' <summary>
    ''' The offset is converted to hertz first and then both sent and checked in that unit.
    ''' Decimal.ToString here uses the current culture.
    ''' </summary>
    Public Sub VSG_SetFreqOffset(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz)
        Dim freqInHz As Decimal = InstrumentObject.ConvertToHertz(frequency, unit)
        Write(":SENS:FREQ:OFFS " & freqInHz.ToString)
        ValidateQueryResponse(":SENS:FREQ:OFFS", freqInHz, "Set Frequency Offset")
    End Sub

    ''' <summary>
    ''' Checks to See if the User Pattern is Available.
    ''' </summary>
    ''' <param name="pattern"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VSG_IsUserPatternAvailable(ByVal pattern As String) As Boolean
        Dim queryresponse As String = String.Empty
        Query("SENS:SIGN:USER:PATT:NAME? " & pattern, queryresponse)
        ' String.Compare without options is case-sensitive, so only an exact "OK" returns True. A
        ' reply with trailing whitespace or a line ending returns False.
        If String.Compare(queryresponse, "OK") = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads the pattern into the base unit and loads it into the MG3700x.
    ''' </summary>
    ''' <param name="internalFileName"></param>
    ''' <remarks></remarks>
    Public Sub VSG_LoadPatternFromFile(ByVal internalFileName As String)
        ' The name is sent unquoted, and only a 1.5 s pause follows, with no read-back of the load
        ' result.
        Write("SENS:SIGN:USER:PATT:LOAD " & internalFileName)

        'This may take over 10 seconds to run
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Sub VSG_SetUserModulationPattern(ByVal patternName As String)
        Write("SENSe:SIGNal:USER:PATTern:NAME " & patternName)
        'This may take over 10 seconds to run
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    ''' <summary>
    ''' The Boolean maps to 1 or 0 and is confirmed by ValidateQueryResponse.
    ''' VSG_GetTemperatureStableState reads the same setting and treats only 1 as stable.
    ''' </summary>
    Public Overridable Sub VSG_SetTemperatureStableState(ByVal isStable As Boolean)
        Dim scpi_command As Integer = 0
        If isStable Then
            scpi_command = 1
        Else
            scpi_command = 0
        End If

        Write("SENSe:VSGSPA:TEMPerature:STABle " & scpi_command)
        ValidateQueryResponse("SENSe:VSGSPA:TEMPerature:STABle", scpi_command, "Set VSG Temperature Stable State")
    End Sub

    Public Overridable Function VSG_GetTemperatureStableState() As Boolean
        Dim stableStateValue As Integer
        QueryInteger("SENSe:VSGSPA:TEMPerature:STABle?", stableStateValue)

        If stableStateValue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Function LMR_LoadPattern() As Boolean
        Write(":SOURce:DM:PATTern:LOAD")
        'Add empircial delay.
        Threading.Thread.Sleep(500)

        Dim queryResponse As String = String.Empty
        Read(queryResponse)

        ' Val returns 0 for an empty or non-numeric reply as well as for "0", so those cases also
        ' return True.
        If Val(queryResponse) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Selects a pattern by index; the name overload below looks up the index in the pattern list
    ''' first.
    ''' </summary>
    Public Sub LMR_SetModulationPattern(ByVal patternIndex As Integer)
        Write(":SOURce:DM:PATTern " & patternIndex)
        'Add empircal delay.
        Threading.Thread.Sleep(LONG_EMPIRICAL_DELAY)
    End Sub

    Public Sub LMR_SetModulationPattern(ByVal patternName As String)
        'This will find the pattern in the list, and if found, then set the pattern, by number

        Dim queryResult As String = String.Empty
        ' The list reply is comma-separated index:name entries such as "0:Alpha,1:Beta". Names are
        ' compared after trimming but case-sensitively, and the first match's index is passed to
        ' the integer overload.
        Query(":SOURce:DM:PATTern:LIST?", queryResult)
        Dim foundItems As String() = Split(queryResult, ",")

        For Each item As String In foundItems
            Dim splitArr As String() = item.Split(":"c)
            ' Entries without a colon are skipped, and CInt throws if a matched entry's index is
            ' not numeric.
            If splitArr.Length > 1 AndAlso patternName = splitArr(1).Trim Then
                LMR_SetModulationPattern(CInt(splitArr(0).Trim))
                Exit Sub
            End If
        Next

        'error cannot set pattern (not found)
        Throw New InstrumentException("Failed to set LMR pattern '" & patternName & "'!")

    End Sub

    Public Function LMR_GetModulationPatterns() As List(Of String)
        Dim queryResult As String = String.Empty
        Query(":SOURce:DM:PATTern:LIST?", queryResult)

        Dim arr As String() = Split(queryResult, ",")

        Dim returnVal As New List(Of String)
        Dim patternName As String = String.Empty

        For i As Integer = 0 To arr.Length - 1
            ' Entries that are empty or lack a colon are skipped. For an entry with several
            ' colons, only the text between the first and second colon is kept.
            If Not String.IsNullOrEmpty(arr(i)) And InStr(arr(i), ":") > 0 Then
                patternName = arr(i).Split(":"c)(1)
                returnVal.Add(patternName.Trim)
            End If
        Next

        Return returnVal

    End Function

#Region "Enumerations"
    '11/4/2009 enumeration and structure using pascal notation to correspond with defined SCPI
    'Added ADC Status for ADC RAC enumeration service guide 2.9.3 Hex 268435483L for reference SCPI
    Enum ADCStatus
        ''' <summary>
        ''' ADCStatus members take the values 0 to 3 in order.
        ''' </summary>
        ADC_V_NORMAL
        ADV_V_LOW
        ADV_V_HIGH
        ADV_V_UNKNOWN
    End Enum

    'Application number for the switching the instrument mode      'Display name is the name shown on the instrument's display
    Enum ApplicationNumber
        ''' <summary>
        ''' These values are sent as integers by SelectMode and GetApplicationVersion and compared
        ''' with the integer from GetCurrentApplicationNumber. Members without an explicit value
        ''' continue from the previous one, so SPA = 1 and VSG = 25.
        ''' </summary>
        BASE
        SPA
        VNA
        ISDB_T  'OFDM
        ''' <summary>
        ''' T3 and T1 share the value 4, so the following WCDMA is 5, and ToString on 4 returns only
        ''' one of the two names.
        ''' </summary>
        T3 = 4
        T1 = 4  'Barker
        WCDMA   'WCDMA & HSDPA
        POWER_METER
        CDMA
        GSM_ANALYZER
        EVDO    'CDMA2000 1x EV-DO
        USB_PM
        E1      'wireless streaming
        DVB_TH
        ''' <summary>
        ''' Explicit values leave gaps: no member has 13 or 20, with IA at 14 and DVBTH_SFN at 21.
        ''' </summary>
        IA = 14 'Interference Analyzer
        CH_SCAN
        ISDBT_SFN
        SCOPE
        WIMAX
        WIMAX_MOBILE
        DVBTH_SFN = 21
        CWSG
        TDSCDMA
        VNA_DIET
        VSG
        MWVNA
        TRANSMIT_MODE
        ''' <summary>
        ''' LTE jumps to 29 and P25 to 37, so 28 and 30 to 36 have no member.
        ''' </summary>
        LTE = 29 'Display name OFCMA, OFCMA Analyzer
        P25 = 37 'Display name: P25
        NXDN
        TDLTE
        OTDR
        DMR
        PTC
        NBFM
        P25_2 = 44
        TETRA
        PIMDTP
        CPRI = 49
        DPMR
        OBSAI = 52

        PTCACSES = 54
        ''' <summary>
        ''' POWER_MONITOR is 101, and VECTOR_VOLT_METER follows as 102.
        ''' </summary>
        POWER_MONITOR = 101
        VECTOR_VOLT_METER
    End Enum
    '11/4/2009 all structures use pascal notation to correspond with defined SCPI

    'Data structure for Self Test
    Public Structure MBSelfTestStruct
        ''' <summary>
        ''' SelfTest fills these in reply order: OverallFailureCode from field 0, then each voltage
        ''' from an odd field divided by 1000 and its flag from the next even field.
        ''' </summary>
        Public OverallFailureCode As Integer
        Public VSys As Single
        Public VSysFailFlag As Boolean
        Public V3_3 As Single
        Public V3_3FailFlag As Boolean
        Public V2_0 As Single
        Public V2_0FailFlag As Boolean
        Public VDSP As Single
        Public VDSPFailFlag As Boolean
        Public V2_5 As Single
        Public V2_5FailFlag As Boolean
        Public V5_0 As Single
        Public V5_0FailFlag As Boolean
        Public V4_0 As Single
        Public V4_0FailFlag As Boolean
        Public V5_8 As Single
        Public V5_8FailFlag As Boolean
        Public V13_2 As Single
        Public V13_2FailFlag As Boolean
        Public V24_0 As Single
        Public V24_0FailFlag As Boolean
        Public VN5_8 As Single
        Public VN5_8FailFlag As Boolean
        Public VN15_0 As Single
        Public VN15_0FailFlag As Boolean
        Public VRTC As Single
        Public VRTC_FailFlag As Boolean
    End Structure

    'Data structure for Battery
    Public Structure BatteryInformation
        ''' <summary>
        ''' GetBatteryInfo fills these from name/value pairs; a member whose name is absent from the
        ''' reply keeps its previous value.
        ''' </summary>
        Dim Temperature As Integer
        Dim Voltage As Integer
        Dim Current As Integer
        Dim RelativeCharge As Integer
        Dim AbsoluteCharge As Integer
        Dim TimeToEmpty As Integer
        Dim CycleCount As Integer
        Dim MaxError As Integer
        Dim RemainingCapacity As Integer
        Dim FullChargeCapacity As Integer
        Dim DesignCapacity As Integer
    End Structure

    Public Structure BatteryInformationSonic
        ''' <summary>
        ''' GetBatteryInfoSonic fills these in this exact order from the nine fields after the
        ''' "&gt;".
        ''' </summary>
        Dim ExtSupplyPresent As Integer
        Dim Batt1Installed As Integer
        Dim Batt1Fault As Integer
        Dim Batt1Charging As Integer
        Dim PercentChargeRemaining1 As Integer
        Dim Batt2Installed As Integer
        Dim Batt2Fault As Integer
        Dim Batt2Charging As Integer
        Dim PercentChargeRemaining2 As Integer
    End Structure

    'GPS Bias Tee Voltage choices
    Enum GPSBiasTeeVoltage
        ''' <summary>
        ''' Sent as 0 and 1 by SetGPSBiasTee.
        ''' </summary>
        V3_3
        V5_0
    End Enum

    'Power LEDs for Calibration per specs.
    Enum ChargeLEDColor
        ''' <summary>
        ''' SetLEDChargeColor sends these names verbatim.
        ''' </summary>
        OFF
        YELLOW
        GREEN
    End Enum
    Enum PowerLEDState
        ''' <summary>
        ''' The leading underscore is stripped before sending, so _OFF, _ON and _INT go out as OFF,
        ''' ON and INT.
        ''' </summary>
        _OFF
        _ON
        _INT
    End Enum

    'IF Bandwidth (BW) states supported by MT2-800 handheld base unit hardware.
    'Removed DEFAULT and changed NORMAL to 1.3 MHz wide BW for >40 MHz BW signals with 1 MHz BWs.
    Enum IFBandwidthState
        ''' <summary>
        ''' Numbering starts at 1, not 0.
        ''' </summary>
        NORMAL = 1 '  1.3 MHz wide
        BW_7MHz = 2 ' 7 MHz wide
        BW_10MHz = 3 'new for the MT8220T, overrides the 13 MHz BW
        BW_16MHz = 4 'new for the MT8220T, overrides the 13 MHz BW
        BW_32MHz = 5 'new for the MT8220T, overrides the 13 MHz BW
    End Enum

    Enum Color
        ''' <summary>
        ''' Members take the values 0 to 3 in order.
        ''' </summary>
        CLEAR
        RED
        GREEN
        GRAY
    End Enum

    'This is used with the GET_DEVICE_INFO command
    'USed with GetDeviceInfo()
    Enum DeviceID
        ''' <summary>
        ''' Sent as integers by GetDeviceInfo, whose Select Case chooses how each member's reply is
        ''' formatted.
        ''' </summary>
        DEV_CPU_FPGA_VERSION        '0
        DEV_CLK_VERSION             '1
        DEV_DEC_VERSION             '2
        DEV_BOARD_ID                '3
        DEV_MEZZ_BOARD_ID           '4
        DEV_MEZZ_FPGA_VERSION       '5
        DEV_SPA_SN                  '6
        DEV_SPA_FPGA                '7
        DEV_DSP_FPGA                '8
        DEV_VNA_SN                  '9
        DEV_TG_SN                   '10
        DEV_TG_FPGA                 '11
        DEV_SPA_ID                  '12
        DEV_VNA_ID                  '13
        DEV_VSG_ID                  '14
        DEV_MWVNA_ID                '15
        DEV_MWVNA_SN                '16
        DEV_MWVNA_FPGA              '17
        DEV_MWVNA_DSP_FPGA          '18
        ''' <summary>
        ''' Numbering jumps from 18 to 23, so IDs 19 to 22 have no member here.
        ''' </summary>
        DEV_BER_SN = 23             '23
        DEV_BER_BOARD_ID            '24
        DEV_TG_ANALOG_ID            '25
        DEV_SPA_DIGITAL_ID          '26
        DEV_TG_DIGITAL_ID           '27
        ''' <summary>
        ''' Continues from 27, so DEV_PIM_FPGA is 28, DEV_KEYPAD_FPGA 29, DEV_KEYPAD_ID 30 and
        ''' DEV_CPRI_ID 31.
        ''' </summary>
        DEV_PIM_FPGA
        DEV_KEYPAD_FPGA
        DEV_KEYPAD_ID
        DEV_CPRI_ID

    End Enum
    Enum DeviceIDSonic
        ''' <summary>
        ''' GetDeviceInfoSonic's IDs are 0, 9 and 13, then 19 to 24 for DEV_BSP_VERSION and the
        ''' members after it.
        ''' </summary>
        DEV_CPU_FPGA_VERSION        '0
        DEV_VNA_SN = 9       '9
        DEV_VNA_ID = 13   '13
        DEV_BSP_VERSION = 19 '19
        DEV_APP_VERSION
        DEV_OPT_BOARD_ID
        DEV_OPT_BOARD_SN
        DEV_KEYPAD_ID
        DEV_KEYPAD_FPGA
    End Enum
    'These are the numerical keypad values that the hardware sends over the touchscreens Pro 1110 interface
    'This is not the number that is printed on the key
    'SCPI command:  IMCH_WRITE?  <device>, 1 , 69  ---- KEY IDENTITIES FOR HARDWARE <Device> = 10 Pro 1110 interface board

    Enum KeyPressEnum
        ''' <summary>
        ''' SendKeyPress writes these numbers as decimal integers, and each key has separate UP and
        ''' DOWN codes.
        ''' </summary>
        HARD_KEY_1_UP = &H4C    '76
        HARD_KEY_2_UP = &H4B    '75
        HARD_KEY_3_UP = &H4A    '74
        HARD_KEY_4_UP = &H49    '73
        HARD_KEY_5_UP = &H48    '72
        HARD_KEY_6_UP = &HFF    ' not programmed
        HARD_KEY_1_DOWN = &H44  '68
        HARD_KEY_2_DOWN = &H43  '67
        HARD_KEY_3_DOWN = &H42  '66
        HARD_KEY_4_DOWN = &H41  '65
        HARD_KEY_5_DOWN = &H40  '64
        HARD_KEY_6_DOWN = &HFE    ' not programmed

        SOFT_KEY_1_UP = &H9     '9
        SOFT_KEY_2_UP = &HA     '10
        SOFT_KEY_3_UP = &H2A    '42
        SOFT_KEY_4_UP = &H29    '41
        SOFT_KEY_5_UP = &H2C    '44
        SOFT_KEY_6_UP = &H28    '40
        SOFT_KEY_7_UP = &H1E    '30
        SOFT_KEY_8_UP = &H3E    '62
        SOFT_KEY_1_DOWN = &H1     '1
        SOFT_KEY_2_DOWN = &H2     '2
        SOFT_KEY_3_DOWN = &H22    '34
        SOFT_KEY_4_DOWN = &H21    '33
        SOFT_KEY_5_DOWN = &H24    '36
        SOFT_KEY_6_DOWN = &H20    '32
        SOFT_KEY_7_DOWN = &H16    '22
        SOFT_KEY_8_DOWN = &H36    '54

        NUMERIC_KEY_0_UP = &H38 '56
        NUMERIC_KEY_1_UP = &H39
        NUMERIC_KEY_2_UP = &H3D
        NUMERIC_KEY_3_UP = &H3A
        NUMERIC_KEY_4_UP = &H1D
        NUMERIC_KEY_5_UP = &H1B
        NUMERIC_KEY_6_UP = &H1A
        NUMERIC_KEY_7_UP = &H19
        NUMERIC_KEY_8_UP = &H1C
        NUMERIC_KEY_9_UP = &H18
        NUMERIC_KEY_SIGN_UP = &H2D  '45
        NUMERIC_KEY_DECIMAL_UP = &H3C  '60
        NUMERIC_KEY_0_DOWN = &H30  '48
        NUMERIC_KEY_1_DOWN = &H31
        NUMERIC_KEY_2_DOWN = &H35
        NUMERIC_KEY_3_DOWN = &H32
        NUMERIC_KEY_4_DOWN = &H15
        NUMERIC_KEY_5_DOWN = &H13
        NUMERIC_KEY_6_DOWN = &H12
        NUMERIC_KEY_7_DOWN = &H11
        NUMERIC_KEY_8_DOWN = &H14
        NUMERIC_KEY_9_DOWN = &H10
        NUMERIC_KEY_SIGN_DOWN = &H25
        NUMERIC_KEY_DECIMAL_DOWN = &H34
        ESCAPE_KEY_UP = &H8  '8
        ESCAPE_KEY_DOWN = &H0  ' 0
        BACK_KEY_UP = &H2E  '46
        BACK_KEY_DOWN = &H26 '38
        SHIFT_KEY_UP = &H2B '43
        SHIFT_KEY_DOWN = &H23 ' 35
        ENTER_KEY_UP = &H3B ' 59
        ENTER_KEY_DOWN = &H33  '51
        UP_KEY_UP = &HE  '14
        UP_KEY_DOWN = &H6  ' 6
        DOWN_KEY_UP = &HD ' 13
        DOWN_KEY_DOWN = &H5 '5
        LEFT_KEY_UP = &HB '11
        LEFT_KEY_DOWN = &H3 ' 3
        RIGHT_KEY_UP = &HC  '12
        RIGHT_KEY_DOWN = &H4  ' 4
        TWIDDLE_ENTER_KEY_UP = &H5F '95
        TWIDDLE_ENTER_KEY_DOWN = &H57 '87
        DEBUG_MODE_KEY = &HA0 ' 160
        SERVICE_MODE_KEY = &HA1 ' 161
        MENU_KEY_UP = &H4D  ' 77
        MENU_KEY_DOWN = &H45  ' 69
    End Enum

    Enum ModelNumberEnum
        ''' <summary>
        ''' Members are numbered from 0, with explicit values restarting the count at several points
        ''' up to 100 for the last member.
        ''' </summary>
        MS2721A
        MS8911A
        DEBUG_MODEL
        MS2024A
        MS2026A
        MT8220A
        MT8222A
        MS2034A
        MS2036A
        MS2717A
        MP1026A

        MS2721B
        MS8911B
        MS2723B
        MS2724B
        MS2718B
        MS2719B
        MS2717B
        MT8220A_SM6306

        S331E = 20
        S332E
        S361E
        S362E
        MS2712E
        MS2713E
        MT8212E
        MT8222B
        MP1026B
        MS2028A
        MS2038C
        MT8213E = 33
        MT8221B
        MS2026B
        MS2723C
        MS2724C
        MS2725C
        MS2726C
        MS2722C = 41
        MS2026C
        MS2028C
        MS2036C
        MS2024B
        MS2034B
        MS2025B
        MS2035B
        S412E = 51
        MS2711E
        MW82119A = 54
        MS2720T
        MW82119B = 57
        S331L = 100
    End Enum

    Enum StorageLocation
        ''' <summary>
        ''' SetStorageLocation sends these names verbatim.
        ''' </summary>
        INTernal
        USB
    End Enum

    'System state is the state for the instrument to be only used by GISB/JSB.
    'Normal Locked is default.  It is controlled by GISB/JSB by firmware/sciprting/Serial Number.
    'Unloack Service is when the customer service engineers lock the system BEFORE shipping.
    'System can be only unlock by passcode uploaded by the customer CSE.
    'Unlock Service is to allow user know, data will be captured.
    'Unlock Debug is handset ONLY.  It is controlled by the UI.  It is for the service center. 
    Enum SystemLockLevel
        ''' <summary>
        ''' Values 0 to 2 in order.
        ''' </summary>
        Normal_Locked
        Unlocked_Service
        Unlocked_Debug
    End Enum

    Enum TriggerType
        ''' <summary>
        ''' SetTriggerType sends these names verbatim.
        ''' </summary>
        IMMediate
        EXTernal
        VIDeo
    End Enum
    Enum VSGModPattern
        ''' <summary>
        ''' Sent as integers by SetModulationPattern. Aliases reuse values, so ToString on 2 or 4
        ''' may return either name.
        ''' </summary>
        MODULATION_AM       '0      ' amplitude modulation
        MODULATION_FM       '1      ' frequency modulation
        MODULATION_SQ_WAVE  '2      ' AM or FM square-wave
        ''' <summary>
        ''' MODULATION_LAST_ANALOG aliases 2, and the next member, MODULATION_DIGITAL, continues at
        ''' 3. MODULATION_DIGITAL_FSK likewise aliases 4, so MSK is 5.
        ''' </summary>
        MODULATION_LAST_ANALOG = MODULATION_SQ_WAVE    '2
        MODULATION_DIGITAL          '3
        MODULATION_DIGITAL_OFFSET   '4
        MODULATION_DIGITAL_FSK = MODULATION_DIGITAL_OFFSET   '4
        MODULATION_DIGITAL_MSK      '5
        MODULATION_DIGITAL_PSK      '6
        MODULATION_DIGITAL_QAM      '7
        MODULATION_SIG_STD          '8
        MODULATION_CUSTOM           '9
        MODULATION_LAST             '10

        ' the different types of patterns
        MODULATION_AMS_OFFSET = 20
        ''' <summary>
        ''' After MODULATION_AMS_OFFSET = 20, the AMS members continue at 21 to 24.
        ''' </summary>
        MODULATION_AMS_1 '  = MODULATION_AMS_OFFSET + MODULATION_FM
        MODULATION_AMS_2 '  = MODULATION_AMS_OFFSET + MODULATION_SQ_WAVE
        MODULATION_AMS_3 '  = MODULATION_AMS_OFFSET + MODULATION_DIGITAL
        MODULATION_AMS_4 '  = MODULATION_AMS_OFFSET + MODULATION_DIGITAL_OFFSET
    End Enum

#End Region

End Class
