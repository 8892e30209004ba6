Public Class Rendalor_MS46131A
    Inherits Rendalor_MS46000x

#Region " Constructors and Destructor "

    ''' <summary>
    ''' Overloaded constructor for the instrument.
    ''' Instatiates an Rendalor Instrument, initializes the IO resource, configures the communication and common event registers,
    ''' initializes some common specifications for the instrument.
    ''' </summary>
    ''' <param name="interfaceType">Instrument communication type.</param>
    ''' <param name="address">Address string</param>
    ''' <example> 
    ''' <code>
    ''' Ex: Dim newObj as new Insrument.Rendalor_MS46525A(InstrumentBase.HWInterfaceType.TCPIP, "192.168.1.1")
    ''' </code>
    ''' </example>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)
        MyBase.New(interfaceType, address)
    End Sub

    ''' <summary>
    ''' Overloaded constructor for the instrument.
    '''  Instatiates an Rendalor Instrument, initializes the IO resource, configures the communication and common event 
    ''' registers, initializes some common specifications for the instrument.
    ''' </summary>
    ''' <param name="resourceName">VISA, GPIB or socket resource string to communicate with the resource</param>
    ''' <example> 
    ''' <code>
    ''' Ex: Dim newObj as new Insrument.Rendalor_MS46525A("TCPIP0::127.0.0.1::5001::SOCKET")
    ''' </code>
    ''' </example>   
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

#End Region

#Region " Model Specific Command Operations "

#Region "          Source                       "


    ''' <summary>
    ''' Sets the High Isolation State for the specified channel.
    ''' </summary>
    ''' <param name="chNum">Channel Number. Default is channel 1.</param>
    ''' <param name="state">State to set.</param>
    Public Overrides Sub SetHighIsolationState(ByVal state As InstrumentObject.State, Optional ByVal chNum As Integer = 1)
        ' Drops the first character of the enum name and sends the rest as the MODE argument, so
        ' the State names must carry one leading character before the instrument keyword.
        WriteOPC("SOURce" & chNum & ":M131:HIGH:ISOLation:MODE " & state.ToString().Remove(0, 1), 60)
    End Sub

    ''' <summary>
    ''' Gets the High isolation state for the specified channel.
    ''' </summary>
    ''' <param name="chNum">Channel Number. Default is channel 1.</param>
    ''' <returns>High Isolation State</returns>
    Public Overrides Function GetHighIsolationState(Optional ByVal chNum As Integer = 1) As InstrumentObject.State
        Dim resp As String = String.Empty
        QueryOPC(":SOURce" & chNum & ":M131:HIGH:ISOLation:MODE?", resp, 20)
        ' Trimming and upper-casing lets the numeric or word form match even with a trailing
        ' terminator or lowercase; any other reply throws rather than guessing a state.
        Select Case resp.Trim().ToUpper()
            Case "0", "OFF"
                ' The plain 0 and 1 are converted to State by value, so State's off and on members
                ' must hold those numbers.
                Return 0
            Case "1", "ON"
                Return 1
            Case Else
                Throw New InstrumentException("Invalid Response from 'GetHighIsolationState' ", New ArgumentException("Response: " & resp, "State"))
        End Select
    End Function

#End Region

    Public Function GetExtSNforPortNumber(ByVal portNumber As Integer) As String
        Dim extPort As String = String.Empty
        ' The reply is returned as received, with no trimming.
        Query(":SYST:M131:DEF:PORT" & portNumber.ToString & "?", extPort)
        Return extPort
    End Function

    ''' <summary>
    ''' Used for instruments that return a compound SN
    ''' </summary>
    Public Overrides Function HasCompoundSN(ByRef compoundSerialNumber As String) As Boolean

        ' Only models starting with ME7869 build the compound number; all others use the base
        ' rule.
        If (ModelNumber.StartsWith("ME7869")) Then
            'Need to stitch together serial numbers from each port
            Dim SN1 As String
            Dim SN2 As String
            SN1 = GetExtSNforPortNumber(1)
            SN2 = GetExtSNforPortNumber(2)
            ' Port 1 always comes first, e.g. "A123" and "B456" give "A123_B456".
            compoundSerialNumber = SN1 & "_" & SN2
            Return True
        End If

        Return MyBase.HasCompoundSN(compoundSerialNumber)

    End Function
#End Region

End Class
