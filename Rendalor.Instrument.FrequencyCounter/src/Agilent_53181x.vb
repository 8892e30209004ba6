<Serializable()> Public Class Agilent_53181x
    Inherits FrequencyCounter_Base


#Region "Enums"

    ''' <summary>
    ''' Member names are sent verbatim through ToString as the command text, so renaming a member
    ''' changes the command the counter receives.
    ''' </summary>
    Public Enum StartArmSource
        IMMediate
        EXTernal
    End Enum

    ''' <summary>
    ''' As with StartArmSource, each name is the exact parameter text that SetStopArmSource writes.
    ''' </summary>
    Public Enum StopArmSource
        IMMediate
        EXTernal
        TIMer
        DIGits
    End Enum
#End Region

#Region "Methods"

    ' User must perform timeout error handling at Tester level
    ' For this function to work, the timeout value set on 53181x, GPIB or Ethernet port, and computer's hard drive
    ' must be greater than that set on the computer as the software does not always control the timeout.
    Public Overridable Function IsLockedToExtRef() As Boolean
        Dim CMD As String = ":SENSe:ROSCillator:SOURce?"
        Dim response As String = ""

        QueryOPC(CMD, response, 20)

        ' Only EXT or INT is accepted, ignoring case and surrounding spaces. An empty or other
        ' reply throws.
        If response.Trim.ToUpper = "EXT" Then
            Return True
        ElseIf response.Trim.ToUpper = "INT" Then
            Return False
        Else
            Throw New InstrumentException("Invalid response received in 'IsLockedToExtRef' method (response = " & response.Trim & ")!", CMD)
        End If

    End Function

    Public Sub SetGateTime(ByVal gateTime As Double)
        WriteOPC(":FREQ:ARM:STOP:TIM " & gateTime.ToString(System.Globalization.CultureInfo.InvariantCulture), 60)
    End Sub

    Public Sub SetStartArmSource(ByVal startArmSource As StartArmSource)
        WriteOPC(":FREQ:ARM:STAR:SOUR " & startArmSource.ToString, 60)
    End Sub

    Public Sub SetStopArmSource(ByVal stopArmSource As StopArmSource)
        WriteOPC(":FREQ:ARM:STOP:SOUR " & stopArmSource.ToString, 60)
    End Sub

#End Region

#Region "Constructors"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

End Class
