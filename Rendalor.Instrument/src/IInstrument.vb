''' <summary>
''' Inherits IDisposable, so release each instance with Using or Dispose.
''' </summary>
Public Interface IInstrument
    Inherits IDisposable

    ReadOnly Property SimulationMode() As Boolean

    ''' <summary>
    ''' Determines if there is an open session.
    ''' </summary>
    ReadOnly Property IsSessionOpen() As Boolean

    ''' <summary>
    ''' Read-only; this contract offers no method to acquire or release a lock.
    ''' </summary>
    ReadOnly Property ResourceLockState() As AccessModes

    Property SimulationStringResponse() As String

    Property SimulationBooleanResponse() As Boolean

    Property SimulationNumericUpperBound() As Double

    Property SimulationNumericLowerBound() As Double

    ''' <summary>
    ''' Gets or sets the Address parameter. The parameter format depends on the Instrument Node.
    ''' </summary>
    Property Address() As String

    ''' <summary>
    ''' Gets or sets the HWInterfaceType parameter.
    ''' </summary>
    Property InterfaceType() As InstrumentObject.HWInterfaceType

    ''' <summary>
    ''' Gets the Manufacturer parameter from a device after a command has been sent and parsed.
    ''' <para>Should be set by the OpenSession method of derived classes.</para>
    ''' </summary>
    Property Manufacturer() As String

    ''' <summary>
    ''' Gets the ModelNumber parameter from a device after a command has been sent and parsed.
    ''' <para>Should be set by the OpenSession method of derived classes.</para>
    ''' </summary>
    Property ModelNumber() As String

    ''' <summary>
    ''' Gets the SerialNumber parameter from a device after a command has been sent and parsed.
    ''' <para>Should be set by the OpenSession method of derived classes.</para>
    ''' </summary>
    Property SerialNumber() As String

    ''' <summary>
    ''' Gets the Version parameter from a device after a command has been sent and parsed.
    ''' <para>Should be set by the OpenSession method of derived classes.</para>
    ''' </summary>
    Property Version() As String

    Property CancelRequest() As Boolean

    Property StatusEventEnabled() As Boolean

    Property ErrorEventEnabled() As Boolean

    Property TerminationCharacterEnabled() As Boolean

    ''' <summary>
    ''' TerminationCharacter is a single Byte, so a multi-byte terminator cannot be expressed.
    ''' </summary>
    Property TerminationCharacter() As Byte

    Property SendEndEnabled() As Boolean

    Property SuppressEndEnabled() As Boolean

    Property DefaultBufferSize() As Integer

    Property Timeout() As Integer

    Property IOProtocol() As IOProtocol

    ''' <summary>
    ''' Compare with VisaStatusCode members; any listed error code is below zero.
    ''' </summary>
    ReadOnly Property LastStatus() As VisaStatusCode

    ''' <summary>
    ''' Defaults open a real session with a 60000 timeout and run both the identity and
    ''' completion queries.
    ''' </summary>
    Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)

    Sub CloseSession()

    ''' <summary>
    ''' The reply comes back through response rather than a return value.
    ''' </summary>
    Sub IdentityQuery(ByRef response As String)

    'Communication

    Sub Reset()

    Sub Clear()

    Sub SetInstrumentTimeout(ByVal timeoutValue As Integer)

    'New communication interface

    Sub SendWriteByte(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)

    Sub SendWriteCommand(ByVal command As String)

    Sub SendWriteOPCCommand(ByVal command As String)

    ''' <summary>
    ''' ByRef lets the implementation replace the array, so the caller's reference may point
    ''' elsewhere afterwards.
    ''' </summary>
    Sub SendReadByte(ByRef response() As Byte)

    Sub SendReadByte(ByVal numOfBytes As Integer, ByRef response() As Byte)

    Sub SendReadCommand(ByRef responseString As String)

    Sub SendQueryCommand(ByVal command As String, ByRef responseString As String)

    Sub SendQueryOPCCommand(ByVal command As String, ByRef responseString As String)

    Sub SendQueryMAVCommand(ByVal command As String, ByRef responseString As String)

    Sub GetAttachedDevice(ByRef tblDUTAttached As DataTable)

    Function GetOptions() As String

    ''' <summary>
    ''' Returns a Boolean and may also rewrite serialNumber, since it is passed ByRef.
    ''' </summary>
    Function HasCompoundSN(ByRef serialNumber As String) As Boolean

End Interface
