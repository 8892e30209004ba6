Imports System
Imports System.Math

''' <summary>
''' Handheld variant that overrides the tracking generator, input preamp and trace averaging
''' commands of the SH base.
''' </summary>
<Serializable()> Public Class Rendalor_HandHeld_Diet
    Inherits Rendalor_HandHeld_SH
#Region " Constructors "
    ''' <summary>
    ''' Creates a new Rendalor SH instrument class with the default VISA address.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    ''' <summary>
    ''' Creates a new Rendalor SH instrument class with the specified VISA address.
    ''' </summary>
    ''' <param name="resourceName">The VISA resource name used to access the instrument.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region


#Region "COMMAND METHODS"

#Region "SA Overrides (Tracking Generator)"

    ''' <summary>
    ''' Turns the RF Output of the Tracking Generator ON.
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' </para>
    ''' </remarks>
    Public Overrides Sub TG_SetRFOutputOn()

        Write("CALCulate:TGENerator ON")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Turns the RF Output of the Tracking Generator OFF.
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' </para>
    ''' </remarks>
    Public Overrides Sub TG_SetRFOutputOff()

        Write("CALCulate:TGENerator OFF")
        Threading.Thread.Sleep(EMPIRICAL_DELAY)

    End Sub

    ''' <summary>
    ''' Query the state of the RF Output of the Tracking Generator.
    ''' </summary>
    ''' <returns>Returns ON if it is on, and OFF if it is off.</returns>
    ''' <remarks>
    ''' <para>Notes:</para>
    ''' 
    ''' <list type="bullet">
    '''		<item>The SA is in a specific mode.</item>
    '''		<item>The SA is not sweeping.</item>
    '''		<item>The Tracking Generator is in CW mode.</item>
    ''' </list>
    ''' 
    ''' 
    ''' </remarks>
    Public Overrides Function TG_GetState() As State
        Dim response As String = String.Empty
        Query("CALCulate:TGENerator?", response)

        'compare response to ON and OFF strings.
        Select Case response.Trim.ToUpper

            ' The reply is trimmed and upper-cased, so " off", "Off" and "0" all read as OFF.
            Case "0", "OFF"
                Return State.OFF

            Case "1", "ON"
                Return State.ON

            Case Else
                ' Any other reply, including an empty one, raises InstrumentException carrying
                ' the raw reply.
                Throw New InstrumentException("Query response is invalid", _
                                               New ArgumentException("Response: " & response, "State"))

        End Select
    End Function

    ''' <summary>
    ''' Sets the power level of the tracking generator.
    ''' </summary>
    ''' <param name="levelSourceValue">The power level to be set. (in dBm)</param>
    ''' <remarks>
    ''' <para>Notes:</para>
    ''' <list type="bullet">
    '''		<item>The SA is in a specific mode.</item>
    '''		<item>The SA is not sweeping.</item>
    '''		<item>The Tracking Generator is in CW mode.</item>
    ''' </list>
    ''' </remarks>
    Public Overrides Sub TG_SetPower(ByVal levelSourceValue As Single)

        Write("TG:LEVel:SOURce " & CStr(levelSourceValue))

    End Sub

#End Region

#Region "Input Preamp"

    ''' <summary>
    ''' Sets the state of the input amplifier.
    ''' </summary>
    ''' <param name="preampState">The desired state for the preamp</param>
    ''' <remarks>
    ''' On the MS2711E the command is only sent when option 8 is installed.
    ''' </remarks>
    Public Overrides Sub SetPreampState(ByVal preampState As State)
        ' Check to see if the preamp is installed before executing command
        If Me.ModelNumber.Equals("MS2711E") Then
            ' Options are only queried on the MS2711E. Every other model sends the command
            ' unconditionally.
            Dim tempOptions As String = Me.GetOptions

            'Convert to list and look for option 8
            Dim optionList As List(Of String)
            ' Splitting on comma, space and slash with empty entries dropped turns "2/8, 10"
            ' into "2", "8", "10". Contains then matches whole entries, so "18" alone does not
            ' count.
            optionList = New List(Of String)(tempOptions.Split(New Char() {","c, " "c, "/"c}, StringSplitOptions.RemoveEmptyEntries))
            ' Without option 8 the call returns silently: no command is sent and no error is
            ' raised.
            If Not optionList.Contains("8") Then Exit Sub
        End If

        Write(":SENSe:POWer:RF:GAIN:STATe " & preampState.ToString.Substring(1))
        ' The readback is checked against the numeric value of the enum, not its name.
        ValidateQueryResponse(CMD_PREAMP_STATE, CInt(preampState), "Set Preamp State")

    End Sub

#End Region

#Region "Trace Data"

    ''' <summary>
    ''' Defines the types of trace averaging accepted by these handhelds.
    ''' </summary>
    ''' <remarks>
    ''' These handhelds do not accept the "TMATching" argument.
    ''' </remarks>
    Public Enum TraceAvgTypeEnum
        ''' <summary>
        ''' Member names are sent verbatim as the command argument, so renaming or recasing one
        ''' changes what the instrument receives.
        ''' </summary>
        NORMal
        MINHold
        MAXHold
        AVERage
    End Enum

    Public Overloads Sub SetTraceAveragingType(ByVal averagingType As TraceAvgTypeEnum)
        Try
            ' For example, MAXHold produces ":SENSe:AVERage:TYPE MAXHold".
            Write(":SENSe:AVERage:TYPE " & averagingType.ToString)
            Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Catch ex As Threading.ThreadAbortException
            Exit Sub
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try
    End Sub

    Public Overrides Sub SetTraceAveragingType(ByVal averagingType As SpectrumAnalyzer_Base.TraceAvgTypeEnum)
        ' The general interface uses MAXimum and MINimum for all SAs. However, Diet Handheld uses MAXHold and MINHold instead
        ' This is a deviation from standard handheld's command
        Dim averagingTypeCmd As String

        'parse trace avarage type enum into proper string
        Try
            ' Maps the base enum onto this model's argument names.
            Select Case averagingType
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.NORMal
                    averagingTypeCmd = "NORMal"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.AVERage
                    averagingTypeCmd = "AVERage"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MAXimum
                    averagingTypeCmd = "MAXHold"
                Case SpectrumAnalyzer_Base.TraceAvgTypeEnum.MINimum
                    averagingTypeCmd = "MINHold"
                Case Else
                    ' This is caught below and surfaces as an InstrumentException with the
                    ' ArgumentException as inner exception.
                    Throw New ArgumentException("Unsupported trace averaging type.")
            End Select

            Write(":SENSe:AVERage:TYPE " & averagingTypeCmd)
            Threading.Thread.Sleep(EMPIRICAL_DELAY)
        Catch ex As Threading.ThreadAbortException
            Exit Sub
        Catch ex As Exception
            Throw New InstrumentException("Unexpected error setting trace averaging type.", ex)
        End Try

    End Sub
#End Region

#End Region 'Command Methods

End Class
