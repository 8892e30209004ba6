Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' Represents an programmable instrument. This is the base class for all instrument drivers.
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class InstrumentObject
    Implements IInstrument

#Region " Properties "

#Region " Private Member Variables "

    Friend Const DEFAULT_NIVISA_STRONG_ASSEMBLY_NAME As String = "NationalInstruments.VisaNS, Version=13.0.40.167, Culture=neutral, PublicKeyToken=dc6ad606294fc298"
    ''' <summary>
    ''' The timeout is in milliseconds, so 60000 is 60 s.
    ''' </summary>
    Private Const DEFAULT_SESSION_TIMEOUT As Integer = 60000
    Private Const SIMULATION_DEFAULT_BOOLEAN_RESPONSE As Boolean = True
    Private Const SIMULATION_DEFAULT_STRING_RESPONSE As String = "SIMULATION"
    Private Const SIMULATION_DEFAULT_NUMERIC_RESPONSE_UPPER As Double = 1
    Private Const SIMULATION_DEFAULT_NUMERIC_RESPONSE_LOWER As Double = 0
    ''' <summary>
    ''' 65,536,000 bytes is 1000 x 65,536, about 62.5 MiB, and is applied to every session
    ''' opened by OpenSession.
    ''' </summary>
    Private Const DEFAULT_BUFFER_SIZE As Integer = 65536000
    ''' <summary>
    ''' This text is appended to the calling method's name, e.g. "Write was called before
    ''' OpenSession".
    ''' </summary>
    Protected Const EXC_ERROR_MSG_SESSION_NOT_OPENED As String = " was called before OpenSession"

    Protected ReadOnly Property SRQReceived() As Boolean
        Get
            Return _SRQReceived
        End Get
    End Property
    Protected ReadOnly Property MAVReceived() As Boolean
        Get
            Return _MAVReceived
        End Get
    End Property
    Protected ReadOnly Property ESBReceived() As Boolean
        Get
            Return _ESBReceived
        End Get
    End Property
    Private _resourceName As String
    Private _SRQReceived As Boolean
    Private _MAVReceived As Boolean
    Private _ESBReceived As Boolean
    Private _simulationMode As Boolean = False
    Private sessionOpened As Boolean = False
    Private srqHandlerAdded As Boolean = False
    Private returnStringBuffer As String
    ''' <summary>
    ''' The session and the last ESR value are not serialized, so a deserialized copy has no
    ''' session object.
    ''' </summary>
    <NonSerialized()>
    Private _ambSession As RendalorMessageBasedSession
    <NonSerialized()>
    Private _EventStatusRegister As EventStatusRegisterBit
    Private asyncHandle As IAsyncResult = Nothing

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets the simulation mode state.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SimulationMode() As Boolean Implements IInstrument.SimulationMode
        Get
            Return _simulationMode
        End Get
    End Property

    Public Property SimulationStringResponse() As String Implements IInstrument.SimulationStringResponse
        Get
            Return _simulationStringResponse
        End Get
        Set(ByVal simString As String)
            _simulationStringResponse = simString
        End Set
    End Property

    Public Property SimulationBooleanResponse() As Boolean Implements IInstrument.SimulationBooleanResponse
        Get
            Return _simulationBooleanResponse
        End Get
        Set(ByVal simBoolean As Boolean)
            _simulationBooleanResponse = simBoolean
        End Set
    End Property

    Public Property SimulationNumericUpperBound() As Double Implements IInstrument.SimulationNumericUpperBound
        Get
            Return _simulationNumericResponseUpper
        End Get
        Set(ByVal upperLimit As Double)
            _simulationNumericResponseUpper = upperLimit
        End Set
    End Property

    Public Property SimulationNumericLowerBound() As Double Implements IInstrument.SimulationNumericLowerBound
        Get
            Return _simulationNumericResponseLower
        End Get
        Set(ByVal lowerLimit As Double)
            _simulationNumericResponseLower = lowerLimit
        End Set
    End Property

    ''' <summary>
    ''' Gets the session open state.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSessionOpen() As Boolean Implements IInstrument.IsSessionOpen
        Get
            Return sessionOpened
        End Get
    End Property
    ''' <summary>
    ''' Enum that specifies the known instrument port types.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum HWInterfaceType
        None = 0
        Gpib = 1
        Vxi = 2
        GpibVxi = 3
        Serial = 4
        Pxi = 5
        Tcpip = 6
        Usb = 7
        Firewire = 9
        TcpipSocket = 10
        UsbRaw = 11
        Other = 99
    End Enum
    ''' <summary>
    ''' Enum that specifies the status register bit definitions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EventStatusRegisterBit
        OperationComplete = 1
        RequestForControl = 2
        QueryError = 4
        DeviceDependentError = 8
        ExecutionError = 16
        CommandError = 32
        UserRequest = 64
        PowerOn = 128
    End Enum
    Private _address As String
    ''' <summary>
    ''' Get/set the instrument GPIB address.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Address() As String Implements IInstrument.Address
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            _address = value
        End Set
    End Property

    Private _manufacturer As String
    Private _modelNumber As String
    Private _serialNumber As String
    Private _version As String
    ''' <summary>
    ''' Specifies the port interface type for the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _interfaceType As HWInterfaceType
    Public Property InterfaceType() As HWInterfaceType Implements IInstrument.InterfaceType
        Get
            Return _interfaceType
        End Get
        Set(ByVal value As HWInterfaceType)
            _interfaceType = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the manufacturer of the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Manufacturer() As String Implements IInstrument.Manufacturer
        Get
            Return _manufacturer
        End Get
        Set(ByVal value As String)
            _manufacturer = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the model number of the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModelNumber() As String Implements IInstrument.ModelNumber
        Get
            Return _modelNumber
        End Get
        Set(ByVal value As String)
            _modelNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the serial number of the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SerialNumber() As String Implements IInstrument.SerialNumber
        Get
            Return _serialNumber
        End Get
        Set(ByVal value As String)
            _serialNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the instrument firmware version.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Version() As String Implements IInstrument.Version
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the resource name that identifies the instrument default physical IO port
    ''' and address and version. This resource string should be configured per the Visa standard
    ''' (e.g. GPIB0::10::INSTR. Note: device id numbers need to be in decimal.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResourceName() As String
        Get
            Return _resourceName
        End Get
    End Property
    Private _CancelRequest As Boolean
    ''' <summary>
    ''' Cancels current action/operation on instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CancelRequest() As Boolean Implements IInstrument.CancelRequest
        Get
            Return _CancelRequest
        End Get
        Set(ByVal value As Boolean)
            _CancelRequest = value
        End Set
    End Property
    Private _StatusEventEnabled As Boolean = True
    ''' <summary>
    ''' Enables status events on dependent test equipment.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StatusEventEnabled() As Boolean Implements IInstrument.StatusEventEnabled
        Get
            Return _StatusEventEnabled
        End Get
        Set(ByVal value As Boolean)
            _StatusEventEnabled = value
        End Set
    End Property
    Private _ErrorEventEnabled As Boolean = True
    ''' <summary>
    ''' Enables error events on dependent test equipment.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorEventEnabled() As Boolean Implements IInstrument.ErrorEventEnabled
        Get
            Return _ErrorEventEnabled
        End Get
        Set(ByVal value As Boolean)
            _ErrorEventEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the Session's Lock Status when attempting to open a resource.
    ''' This property is valid only in a session to a serial instument aand throws
    ''' an exception for GPIB sessions.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResourceLockState() As AccessModes Implements IInstrument.ResourceLockState
        Get
            ' Before OpenSession, or in simulation mode without a session, this reports
            ' NoLock.
            If IsNothing(_ambSession) Then
                Return AccessModes.NoLock
            Else
                Return _ambSession.ResourceLockState
            End If
        End Get
    End Property
    ''' <summary>
    ''' Specifies whether or not the instrument termination character is enabled to end
    ''' read requests.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TerminationCharacterEnabled() As Boolean Implements IInstrument.TerminationCharacterEnabled
        Get
            ' This and the following session-backed properties read the live session, so they
            ' need a session created by OpenSession (in simulation, SendEndEnabled and Timeout
            ' do without one).
            Return _ambSession.TerminationCharacterEnabled
        End Get
        Set(ByVal value As Boolean)
            _ambSession.TerminationCharacterEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the termination character that is used to end reads from the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TerminationCharacter() As Byte Implements IInstrument.TerminationCharacter
        Get
            Return _ambSession.TerminationCharacter
        End Get
        Set(ByVal value As Byte)
            _ambSession.TerminationCharacter = value
        End Set
    End Property
    ''' <summary>
    ''' Enables the device to assert EOI with the last data byte during a send
    ''' operation. (SendEndEnabled provides a meaningful description, whereas EOI
    ''' does not.)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SendEndEnabled() As Boolean Implements IInstrument.SendEndEnabled
        Get
            If _simulationMode Then Return False
            Return _ambSession.SendEndEnabled
        End Get
        Set(ByVal value As Boolean)
            If _simulationMode Then Exit Property
            _ambSession.SendEndEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Enables the device to suspress EOI with the last data byte during a send
    ''' operation. (SuppressEndEnabled similar to SendEndEnabled and does not 
    ''' have a meaningful description of what it represents, as specified in the underlying GPIB
    ''' attribute value.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SuppressEndEnabled() As Boolean Implements IInstrument.SuppressEndEnabled
        Get
            ' The underlying attribute stores 1 for enabled; any other value reads as False.
            Return (_ambSession.GetAttributeInt32(AttributeType.SuppresEndEn) = 1)
        End Get
        Set(ByVal value As Boolean)
            _ambSession.SetAttributeInt32(AttributeType.SuppresEndEn, IIf(value, 1, 0))
        End Set
    End Property
    ''' <summary>
    ''' Sets or gets the buffer size to be used by the session object.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultBufferSize() As Integer Implements IInstrument.DefaultBufferSize
        Get
            Return _ambSession.DefaultBufferSize
        End Get
        Set(ByVal value As Integer)
            _ambSession.DefaultBufferSize = value
        End Set
    End Property
    ''' <summary>
    ''' Sets or gets the instrument I/O session timeout. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Timeout() As Integer Implements IInstrument.Timeout
        Get
            If _simulationMode Then Return DEFAULT_SESSION_TIMEOUT
            Return _ambSession.Timeout
        End Get
        Set(ByVal value As Integer)
            If _simulationMode Then Exit Property
            _ambSession.Timeout = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the I/O protocol type between the host controller and the instrument.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IOProtocol() As IOProtocol Implements IInstrument.IOProtocol
        Get
            Return _ambSession.IOProtocol
        End Get
        Set(ByVal value As IOProtocol)
            _ambSession.IOProtocol = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the status code returned from the last instrument I/O operation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastStatus() As VisaStatusCode Implements IInstrument.LastStatus
        Get
            Return _ambSession.LastStatus
        End Get
    End Property

    Private _opcSupported As Boolean = False
    Public ReadOnly Property OPCSupported() As Boolean
        Get
            Return _opcSupported
        End Get
    End Property

    Private _simulationStringResponse As String = SIMULATION_DEFAULT_STRING_RESPONSE
    Private _simulationBooleanResponse As Boolean = SIMULATION_DEFAULT_BOOLEAN_RESPONSE
    Private _simulationNumericResponseLower As Double = SIMULATION_DEFAULT_NUMERIC_RESPONSE_LOWER
    Private _simulationNumericResponseUpper As Double = SIMULATION_DEFAULT_NUMERIC_RESPONSE_UPPER
    Private _simulationByteArrayResponse As Byte() = {1, 2, 3, 4, 5}

#End Region

#End Region

#Region " Methods "

#Region " Public Methods "

#Region " Construction and Initialization "

    ''' <summary>
    ''' Constructs an instrument object for a given interface and address.
    ''' </summary>
    ''' <param name="interfaceType">
    ''' Specifies the interface type.
    ''' </param>
    ''' <param name="address">
    ''' Specifies the GPIB address, serial port COM number, etc.
    ''' </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interfaceType As HWInterfaceType, ByVal address As String)
        Me.Address = address
        Me.InterfaceType = interfaceType
        Try
            If interfaceType = HWInterfaceType.None Then
                ' With None the resource name stays empty until OpenSession rebuilds it, and
                ' ConstructResourceName rejects None.
                _resourceName = String.Empty
            ElseIf ((((interfaceType = HWInterfaceType.Usb) Or
                    (interfaceType = HWInterfaceType.UsbRaw)) _
                     AndAlso (address.Contains("USB0::") Or
                    address.Contains("ASRL"))) Or
                    (interfaceType = HWInterfaceType.Other)) Then
                _resourceName = address
            Else
                ' Vxi, GpibVxi, Pxi and Firewire have no case in ConstructResourceName. They
                ' throw, wrapped as InstrumentException.
                _resourceName = ConstructResourceName(interfaceType, address)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to construct instrument (or its sub-class) object", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Constructs an instrument object for a given instrument resource name.
    ''' </summary>
    ''' <param name="resourceName">
    ''' Specifies resource name of the instrument. The resource name can be found through
    ''' the NI-MAX (National Instruments Measurement and Automation Explorer) software.
    ''' </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        Dim address As String = String.Empty
        Dim interfaceType As HWInterfaceType
        DeconstructResourceName(resourceName, interfaceType, address)
        Me.Address = address
        Me.InterfaceType = interfaceType
        Me._resourceName = resourceName
    End Sub
    ''' <summary>
    ''' Opens a communication session to the instrument. This session must be opened before
    ''' any IO is performed on the instrument.
    ''' </summary>
    ''' <param name="timeOutValue">
    ''' Specifies the I/O timeout value.
    ''' </param>
    ''' <param name="simulate">
    ''' Specifies if the instrument should be set to simulation mode.
    ''' </param>
    ''' <param name="queryDeviceIDN">
    ''' Specifies if the instrument's identity should be queried so that the manufacturer, 
    ''' model number, serial number and version information can be obtained.
    ''' </param>
    ''' <remarks></remarks>
    Public Overridable Sub OpenSession(Optional ByVal timeOutValue As Integer = DEFAULT_SESSION_TIMEOUT,
        Optional ByVal simulate As Boolean = False,
        Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True) Implements IInstrument.OpenSession
        Try
            _simulationMode = simulate
            If Not _simulationMode Then
                Dim intType As HWInterfaceType
                ' A USB resource name of the form USB*RAW opens a raw USB session even when
                ' InterfaceType is Usb.
                If IsUSBRawInterface() Then
                    intType = HWInterfaceType.UsbRaw
                Else
                    intType = InterfaceType
                End If
                ' For socket addresses, a resource name whose port no longer matches the
                ' address is rebuilt from InterfaceType and Address before the session is
                ' created.
                If Not ValidatePortNumbers() Then
                    _resourceName = ConstructResourceName(InterfaceType, Address)
                End If
                _ambSession = New RendalorMessageBasedSession(intType, _resourceName, timeOutValue)
                _ambSession.DefaultBufferSize = DEFAULT_BUFFER_SIZE
                ambSessionClear()
                ' The session is marked open before the *OPC? probe because Query throws when
                ' IsSessionOpen is False.
                sessionOpened = True

                If queryDeviceOPC Then
                    ' The probe uses a 1 s timeout so an instrument without *OPC? support
                    ' costs at most about a second. Any exception, including a timeout, just
                    ' marks OPC as unsupported.
                    _ambSession.Timeout = 1000
                    Try
                        Dim returnValue As String = String.Empty
                        ' SendEndEnabled (EOI on the last byte) is only set when the interface
                        ' is neither a raw socket nor raw USB.
                        If Not (InterfaceType = HWInterfaceType.TcpipSocket) And
                                                    Not IsUSBRawInterface() Then
                            SendEndEnabled = True
                        End If
                        Query("*OPC?\n", returnValue)
                        ' Only an exact trimmed reply of "1" enables OPC. WriteOPC and
                        ' QueryOPC fall back to plain Write and Query when OPCSupported is
                        ' False.
                        If returnValue = "1" Then
                            _opcSupported = True
                        Else
                            _opcSupported = False
                        End If
                    Catch ex As Exception
                        _opcSupported = False
                    End Try
                Else
                    _opcSupported = False
                End If
            End If
            ' A simulated session is open without a session object.
            sessionOpened = True
            ' The probe's 1 s timeout is replaced by the caller's value before the identity
            ' query runs.
            Timeout = timeOutValue
            ' Clearing again drops anything the *OPC? probe left in the I/O buffers before
            ' *IDN? is sent.
            ambSessionClear()
            CancelRequest = False
            If queryDeviceIDN Then
                System.Threading.Thread.Sleep(100)
                Dim idnString As String = String.Empty
                IdentityQuery(idnString)
            End If
            ambSessionClear()
        Catch ex As InstrumentException
            ' Every failure path marks the session closed and rethrows as InstrumentException
            ' with the interface and address added to the message.
            sessionOpened = False
            Dim method As String = " - Check " + InterfaceType.ToString() + " connection at address " + Address
            Throw New InstrumentException("Failed to open session" + method, "OpenSession", ex)
        Catch icEx As InvalidCastException
            sessionOpened = False
            Throw New InstrumentException("Resource selected must be a message-based session", icEx)
        Catch ex As Exception
            sessionOpened = False
            Dim method As String = " - Check " + InterfaceType.ToString() + " connection at address " + Address
            Throw New InstrumentException("Failed to open session" + method, "OpenSession", ex)
        End Try

    End Sub
    Private Sub ambSessionClear()
        If _simulationMode Then Exit Sub
        Dim ClearState As Boolean = False
        Select Case InterfaceType
            Case InstrumentObject.HWInterfaceType.Tcpip
                ClearState = False

            Case InstrumentObject.HWInterfaceType.TcpipSocket
                ' TCP/IP INSTR sessions are never cleared. A socket session is skipped
                ' whenever the text "9003" appears anywhere in its resource name, and every
                ' other socket session is cleared. All remaining interface types are always
                ' cleared.
                If (_resourceName.Contains("9003")) Then
                    ClearState = False
                Else
                    ClearState = True
                End If

            Case Else
                ClearState = True
        End Select

        If ClearState Then
            _ambSession.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Validates the port number in the address field against the port number on the resource Name.
    ''' If the port number on the address field and the resource name is not the same, then it returns false.
    ''' </summary>
    Public Function ValidatePortNumbers() As Boolean
        Dim isAddressValid As Boolean = True
        Dim AddressSubStrings() As String
        Dim ResourceNameSubStrings() As String
        Dim PortNumberInAddress As String = String.Empty
        Dim resNammeSubStringPart As String = String.Empty
        Dim PortNumberFromResourceName As Integer = 0
        Dim DeviceIDFromResourceName As Integer = 0
        Try

            If (Me.InterfaceType = HWInterfaceType.TcpipSocket) Then
                ' The socket address must contain "::", e.g. "host::5025". Without it the
                ' split sees an empty string and throws a format error, which is wrapped as
                ' InstrumentException.
                If (_address.Contains("::")) Then
                    PortNumberInAddress = _address.Replace("::", ":")
                End If
                AddressSubStrings = PortNumberInAddress.Split(":")
                If (AddressSubStrings.Length <> 2) Then
                    Throw New FormatException("Invalid _address format")
                End If
                If Not Integer.TryParse(AddressSubStrings(1), PortNumberFromResourceName) Then
                    isAddressValid = False
                    Throw New FormatException("Invalid port")
                End If
                resNammeSubStringPart = Me._resourceName
                If (resNammeSubStringPart.Contains("::")) Then
                    resNammeSubStringPart = resNammeSubStringPart.Replace("::", ":")
                End If
                ' The resource name "TCPIP0::host::5025::SOCKET" becomes
                ' "TCPIP0:host:5025:SOCKET", and field 2 is the port. A port of 5025 in both
                ' places returns True.
                ResourceNameSubStrings = resNammeSubStringPart.Split(":")
                If Not Integer.TryParse(ResourceNameSubStrings(2), DeviceIDFromResourceName) Then
                    isAddressValid = False
                    Throw New FormatException("Invalid port")
                End If
                If Not (DeviceIDFromResourceName = PortNumberFromResourceName) Then
                    isAddressValid = False
                Else
                    isAddressValid = True
                End If

                Return isAddressValid
            Else


                ' Only socket resources are compared; every other interface type passes.
                Return True


            End If
        Catch ex As Exception
            Dim method As String = " - Check " + Me.InterfaceType.ToString() + " connection at address " + Me.Address
            Throw New InstrumentException("Failed to validate port number on address with resource name " + method, "ValidatePortNumber", ex)
        End Try

    End Function

    ''' <summary>
    ''' Closes the communication session to the instrument. This call must be made prior
    ''' to disposing the instrument object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub CloseSession() Implements IInstrument.CloseSession
        If (_ambSession IsNot Nothing) Then
            ' For these two model numbers, START and then STOP are sent with a 1 s timeout
            ' before disposal, and timeouts on either are ignored.
            If ModelNumber = "MA24106A" Or ModelNumber = "PSN50" Then
                Dim returnString As String = String.Empty
                Timeout = 1000
                Try
                    Query("START\n", returnString)
                Catch ex As InstrumentTimeoutException
                    'Do nothing
                End Try
                Try
                    Query("STOP\n", returnString)
                Catch ex As InstrumentTimeoutException
                    'Do nothing
                End Try


            End If
            _ambSession.Dispose()
            ' The 500 ms pause comes after disposal, before the object is marked closed.
            System.Threading.Thread.Sleep(500)
        End If
        sessionOpened = False
        _simulationMode = False
        ' The next session object needs the SRQ handler added again, so the flag is reset with
        ' the session.
        srqHandlerAdded = False
    End Sub
    ''' <summary>
    ''' Resets the instrument to a known default state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Reset() Implements IInstrument.Reset
        Write("*RST")
    End Sub
    ''' <summary>
    ''' Clears the instrument I/O and data structure directly attached to the 
    ''' control computer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Clear() Implements IInstrument.Clear
        Try
            ' Simulation mode skips the device clear entirely.
            If _simulationMode Then Exit Sub
            _ambSession.Clear()
        Catch ex As Exception
            Throw New InstrumentException("Last Status: " & CStr(_ambSession.LastStatus), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Queries the instrument to identify its model number, serial number and version information.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub IdentityQuery(ByRef response As String) Implements IInstrument.IdentityQuery

        Dim currentSendEndEnabled As Boolean
        Dim currentTimeout As Integer

        currentTimeout = Me.Timeout
        If Not (InterfaceType = HWInterfaceType.TcpipSocket) And
                                                    Not IsUSBRawInterface() Then
            ' SendEndEnabled is saved only when it will be changed. The same condition guards
            ' the restore in Finally.
            currentSendEndEnabled = Me.SendEndEnabled
        End If
        Try
            If Not (InterfaceType = HWInterfaceType.TcpipSocket) And
                                                    Not IsUSBRawInterface() Then
                SendEndEnabled = True
            End If

            'This sets Timeout value for all first command because NO RESPONSE issue mostly occurs on the first command
            Timeout = 5000
            Try
                System.Threading.Thread.Sleep(10)
                Query("*IDN?\n", response)
            Catch tEx As InstrumentTimeoutException
                'due to "NO RESPONSE" issue it is needed to first send just "IDN?"
                'This is Sensor specific

                If Not (InterfaceType = HWInterfaceType.Serial) And
                                                    Not (InterfaceType = HWInterfaceType.Usb) Then
                    Throw New InstrumentException("*IDN? timed out querying the instrument identity.", tEx)
                End If
                ' START is sent with a 100 ms timeout, and a timeout counts as an empty reply.
                ' A second START is tried if the reply lacks "OK", and that second attempt is
                ' not guarded against a timeout. Without "OK" after it, the method throws.
                Timeout = 100
                Try
                    Query("START\n", response)
                Catch tEx1 As InstrumentTimeoutException
                    response = ""
                End Try
                If (Not response.Contains("OK")) Then
                    Query("START\n", response)
                End If
                If (Not response.Contains("OK")) Then
                    Dim method As String = " - Check " + InterfaceType.ToString() + " connection at address " + Address
                    Throw New InstrumentException("Sensor Failed START command response checked", "START", tEx)
                End If
                ' After a successful START, the identity is asked with "IDN?" without the
                ' leading asterisk.
                Query("IDN?\n", response)

            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception querying instrument identity.", ex)
            End Try
            ' Replies containing "BAD CMD" or "Command error" trigger one more "IDN?" before
            ' parsing.
            If (response.Contains("BAD CMD")) OrElse
                response.Contains("Command error") Then
                Query("IDN?\n", response)
            End If
            'Parse IDN response
            Try
                ' The properties are passed ByRef, which Visual Basic handles by copy-in and
                ' copy-out, so their setters run when the call returns.
                ParseIDNResponse(response, Manufacturer, ModelNumber, SerialNumber, Version)
                Select Case ModelNumber
                    ' For these model numbers Version is replaced by the fifth comma-separated
                    ' field, trimmed of spaces, slashes and quotes. A reply with fewer than
                    ' five fields throws and is reported as a parse failure.
                    Case "MA24105A", "MA24106A", "MA24108A", "MA24126A", "MA24118A", "SC8268", "NI USB-5680", "NI USB-5681", "PSN50"
                        Dim resSplit As String()
                        Dim c() As Char = New Char() {" "c, "/"c, """"c}
                        resSplit = response.Split(",")
                        Version = (resSplit(4).Trim(c))
                    Case Else
                        Exit Sub
                End Select

            Catch ex As Exception
                Throw New InstrumentException("Failed to parse IDN response", "*IDN?", ex)
            End Try

        Finally
            'Restore the SendEndEnabled 
            Timeout = currentTimeout
            If Not (InterfaceType = HWInterfaceType.TcpipSocket) And
                                                    Not IsUSBRawInterface() Then
                SendEndEnabled = currentSendEndEnabled
            End If
        End Try
    End Sub

    Public Overridable Function GetOptions() As String Implements IInstrument.GetOptions
        Dim options As String = String.Empty
        Dim originalTimeout As Integer = Timeout
        Try
            Timeout = 1000
            ' The command has no trailing "\n"; Query appends the termination character
            ' itself.
            Query("*OPT?", options)
            Return options
        Catch tEx As InstrumentTimeoutException
            ' An instrument that does not answer *OPT? within 1 s yields "" instead of an
            ' error. The previous timeout is restored in Finally.
            Return ""
        Catch ex As InstrumentException
            Throw
        Finally
            Timeout = originalTimeout
        End Try

    End Function

    Public Overridable Sub SetInstrumentTimeout(ByVal timeoutValue As Integer) Implements IInstrument.SetInstrumentTimeout
        Try
            ' Simulation mode leaves the timeout untouched because there may be no session to
            ' set it on.
            If _simulationMode Then Exit Sub
            _ambSession.Timeout = timeoutValue
        Catch ex As Exception
            Throw New InstrumentException("Last Status: " & CStr(_ambSession.LastStatus), ex)
        End Try
    End Sub


    Public Overridable Sub SetSimulationNumericRange(ByVal lowerBound As Double, ByVal upperBound As Double)
        ' The bounds are not ordered. Swapped bounds still give values between them, since the
        ' span just becomes negative.
        Me.SimulationNumericUpperBound = upperBound
        Me.SimulationNumericLowerBound = lowerBound
    End Sub


    Public Function GetOptionsThroughSubClass(ByVal instrumentDriverPath As String) As String
        Try
            If instrumentDriverPath = "" Then
                instrumentDriverPath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
            End If
            If My.Computer.FileSystem.DirectoryExists(instrumentDriverPath) Then
                For Each fileName As String In My.Computer.FileSystem.GetFiles(instrumentDriverPath)
                    ' The test is on the whole path, so a folder name containing
                    ' "Rendalor.Instrument." also matches. Only .dll files are loaded.
                    If (InStr(fileName, "Rendalor.Instrument.") > 0) And (System.IO.Path.GetExtension(fileName).ToLower = ".dll") Then

                        Dim ident As AssemblyName = AssemblyName.GetAssemblyName(fileName)
                        Dim asm As Assembly = Assembly.Load(ident)
                        Dim types As Type() = asm.GetTypes()
                        Dim t As Type
                        ' Visual Basic treats Nothing as equal to "", so an unparsed model
                        ' number also triggers the identity query. This needs an open session.
                        If (ModelNumber = "") Then
                            Dim idnString As String = String.Empty
                            IdentityQuery(idnString)
                        End If
                        For Each t In types
                            Dim instrumentFactoryInterface As Type
                            instrumentFactoryInterface = t.GetInterface("IInstrumentFactory")

                            If instrumentFactoryInterface IsNot Nothing Then
                                Dim iFactory As IInstrumentFactory
                                iFactory = CType(asm.CreateInstance(t.FullName), IInstrumentFactory)
                                Dim instrument As IInstrument
                                ' The first factory that returns an instrument for this model,
                                ' interface and address wins. That instrument opens its own
                                ' session with a 60 s timeout, real I/O and both probes, and
                                ' is closed before returning.
                                instrument = iFactory.CreateIInstrument(Me.ModelNumber, Me.InterfaceType, Me.Address)
                                If instrument IsNot Nothing Then
                                    instrument.OpenSession(DEFAULT_SESSION_TIMEOUT, False, True, True)
                                    Dim value As String = instrument.GetOptions()
                                    instrument.CloseSession()
                                    Return value
                                End If
                            End If
                        Next
                    End If
                Next

            End If
            ' Returns "" when the folder is missing or no factory builds an instrument.
            Return ""
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub GetAttachedDUTThroughSubClass(ByVal instrumentDriverPath As String, ByRef tblAttachedDUT As DataTable)
        Try
            If instrumentDriverPath = "" Then
                instrumentDriverPath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
            End If
            If My.Computer.FileSystem.DirectoryExists(instrumentDriverPath) Then

                For Each fileName As String In My.Computer.FileSystem.GetFiles(instrumentDriverPath)
                    If (InStr(fileName, "Rendalor.Instrument.") > 0) And (System.IO.Path.GetExtension(fileName).ToLower = ".dll") Then

                        Dim ident As AssemblyName = AssemblyName.GetAssemblyName(fileName)
                        Dim asm As Assembly = Assembly.Load(ident)
                        Dim types As Type() = asm.GetTypes()
                        Dim t As Type
                        If (ModelNumber = "") Then
                            Dim idnString As String = String.Empty
                            IdentityQuery(idnString)
                        End If
                        For Each t In types

                            Dim instrumentFactoryInterface As Type
                            instrumentFactoryInterface = t.GetInterface("IInstrumentFactory")

                            If instrumentFactoryInterface IsNot Nothing Then
                                Dim iFactory As IInstrumentFactory
                                iFactory = CType(asm.CreateInstance(t.FullName), IInstrumentFactory)
                                Dim instrument As IInstrument
                                instrument = iFactory.CreateIInstrument(Me.ModelNumber, Me.InterfaceType, Me.Address)
                                If instrument IsNot Nothing Then
                                    instrument.OpenSession(DEFAULT_SESSION_TIMEOUT, False, True, True)
                                    instrument.GetAttachedDevice(tblAttachedDUT)
                                    instrument.CloseSession()
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
                Next

            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function HasCompoundSNThroughSubClass(ByVal instrumentDriverPath As String, ByRef coumpoundSN As String) As Boolean
        Dim compoundSNResult As Boolean
        Try
            If instrumentDriverPath = "" Then
                instrumentDriverPath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
            End If
            If My.Computer.FileSystem.DirectoryExists(instrumentDriverPath) Then
                For Each fileName As String In My.Computer.FileSystem.GetFiles(instrumentDriverPath)
                    If (InStr(fileName, "Rendalor.Instrument.") > 0) And (System.IO.Path.GetExtension(fileName).ToLower = ".dll") Then

                        Dim ident As AssemblyName = AssemblyName.GetAssemblyName(fileName)
                        Dim asm As Assembly = Assembly.Load(ident)
                        Dim types As Type() = asm.GetTypes()
                        Dim t As Type
                        If (ModelNumber = "") Then
                            Dim idnString As String = String.Empty
                            IdentityQuery(idnString)
                        End If
                        For Each t In types
                            Dim instrumentFactoryInterface As Type
                            instrumentFactoryInterface = t.GetInterface("IInstrumentFactory")

                            If instrumentFactoryInterface IsNot Nothing Then
                                Dim iFactory As IInstrumentFactory
                                iFactory = CType(asm.CreateInstance(t.FullName), IInstrumentFactory)
                                Dim instrument As IInstrument
                                instrument = iFactory.CreateIInstrument(Me.ModelNumber, Me.InterfaceType, Me.Address)
                                If instrument IsNot Nothing Then
                                    instrument.OpenSession(DEFAULT_SESSION_TIMEOUT, False, True, True)
                                    compoundSNResult = instrument.HasCompoundSN(coumpoundSN)
                                    instrument.CloseSession()
                                    Return compoundSNResult
                                End If
                            End If
                        Next
                    End If
                Next

            End If
        Catch ex As Exception
            Throw
        End Try
        ' Returns False when the folder is missing or no factory builds an instrument.
        Return False
    End Function

    Public Enum FrequencyUnit
        Hz = 0
        kHz = 1
        MHz = 2
        GHz = 3
    End Enum
    Public Enum State
        ' OFF and ON are the names most callers use. Declared in this order, ToString keeps
        ' giving the underscore names that the command builders strip.
        [OFF] = 0
        _OFF = 0
        _ON = 1
        [ON] = _ON
    End Enum
    Public Shared Function ConvertToHertz(ByVal value As Decimal, ByVal units As FrequencyUnit) As Decimal
        If units = FrequencyUnit.GHz Then
            ' Decimal keeps the scaling exact. For example, 2.4 GHz gives 2,400,000,000 Hz.
            ' Hz, or any other unit value, is returned unchanged.
            Return value * 1000000000
        ElseIf units = FrequencyUnit.MHz Then
            Return value * 1000000
        ElseIf units = FrequencyUnit.kHz Then
            Return value * 1000
        Else
            Return value
        End If
    End Function
    Public Function ValidateConnection(ByVal resourceName As String) As Boolean
        Dim intType As HWInterfaceType = HWInterfaceType.None
        ' The GPIB board and address each take one or two digits, and ASRL takes one or two
        ' digits. An unrecognised form throws rather than returning False.
        If (Regex.IsMatch(resourceName, "^GPIB\d{1,2}::\d{1,2}::INSTR$", RegexOptions.IgnoreCase)) Then
            intType = HWInterfaceType.Gpib
        ElseIf (Regex.IsMatch(resourceName, "^TCPIP\d{0,2}::.*::INSTR$", RegexOptions.IgnoreCase)) Then
            intType = HWInterfaceType.Tcpip
        ElseIf (Regex.IsMatch(resourceName, "^TCPIP\d{0,2}::.*::SOCKET$", RegexOptions.IgnoreCase)) Then
            intType = HWInterfaceType.TcpipSocket
        ElseIf (Regex.IsMatch(resourceName, "^ASRL\d{1,2}::INSTR$", RegexOptions.IgnoreCase)) Then
            intType = HWInterfaceType.Serial
        ElseIf (Regex.IsMatch(resourceName, "^USB\d{1,2}::.*::INSTR$", RegexOptions.IgnoreCase)) Then
            intType = HWInterfaceType.Usb
        Else
            Throw New InstrumentException("Could not validate the connection for " & resourceName & "." & vbCrLf & "The resource type is unrecognized.")
        End If
        Try
            ' The check only opens and disposes a session with a 20 s timeout. Any failure to
            ' open returns False.
            Dim session As RendalorMessageBasedSession = New RendalorMessageBasedSession(intType, resourceName, 20000)
            session.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Send Commands and Receive Responses"

    Public Overridable Sub SendWriteByte(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) Implements IInstrument.SendWriteByte
        WriteByte(buffer, offset, count)
    End Sub

    Public Overridable Sub SendWriteCommand(ByVal command As String) Implements IInstrument.SendWriteCommand
        Write(command)
    End Sub

    Public Overridable Sub SendWriteOPCCommand(ByVal command As String) Implements IInstrument.SendWriteOPCCommand
        WriteOPC(command)
    End Sub

    Public Overridable Sub SendReadCommand(ByRef responseString As String) Implements IInstrument.SendReadCommand
        Read(responseString)
    End Sub

    Public Overridable Sub SendReadByte(ByRef response As Byte()) Implements IInstrument.SendReadByte
        ReadByte(0, response)
    End Sub
    Public Overridable Sub SendReadByte(ByVal numOfBytes As Integer, ByRef response As Byte()) Implements IInstrument.SendReadByte
        ReadByte(numOfBytes, response)
    End Sub
    Public Overridable Sub SendQueryCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryCommand
        Query(command, responseString)
    End Sub

    Public Overridable Sub SendQueryOPCCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryOPCCommand
        QueryOPC(command, responseString)
    End Sub

    Public Overridable Sub SendQueryMAVCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryMAVCommand
        QueryMAV(command, responseString)
    End Sub

    ''' <summary>
    ''' THis method returns the attached device with a compound serail number
    ''' </summary>
    ''' <param name="tblDUTAttached"></param>
    ''' <remarks></remarks>
    Public Overridable Sub GetAttachedDevice(ByRef tblDUTAttached As DataTable) Implements IInstrument.GetAttachedDevice
        ' The passed table is replaced by a new, empty table with Model, SN, Options and
        ' Version columns.
        tblDUTAttached = New DataTable
        tblDUTAttached.Columns.Add("Model", Type.GetType("System.String"))
        tblDUTAttached.Columns.Add("SN", Type.GetType("System.String"))
        tblDUTAttached.Columns.Add("Options", Type.GetType("System.String"))
        tblDUTAttached.Columns.Add("Version", Type.GetType("System.String"))
    End Sub

    Public Overridable Function HasCompoundSN(ByRef compoundSerialNumber As String) As Boolean Implements IInstrument.HasCompoundSN
        ' The base driver reports no compound serial number and hands back the plain serial
        ' number.
        compoundSerialNumber = Me.SerialNumber
        Return False
    End Function
#End Region

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Sends a byte array to the instrument asynchronously based on the given data parameters.
    ''' </summary>
    ''' <param name="buffer">
    ''' Specifies the buffer of data that is written.
    ''' </param>
    ''' <param name="offset">
    ''' Specifies the zero-based byte offset in buffer at which to begin copying bytes to this 
    ''' session.
    ''' </param>
    ''' <param name="count">
    ''' Specifies the number of bytes to write.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub WriteByteAsync(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED)
        End If
        Try
            If Not _simulationMode Then
                Dim asyncHandle As IAsyncResult = Nothing
                asyncHandle = _ambSession.BeginWrite(buffer, offset, count)
                ' EndWrite is called at once, so this call blocks until the write has
                ' finished.
                _ambSession.EndWrite(asyncHandle)
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " _
                                                  & _ambSession.LastStatus.ToString())
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write command to instrument")
        End Try
    End Sub

    ''' <summary>
    ''' Sends a byte array to the instrument based on the given data parameters.
    ''' </summary>
    ''' <param name="buffer">
    ''' Specifies the buffer of data that is written.
    ''' </param>
    ''' <param name="offset">
    ''' Specifies the zero-based byte offset in buffer at which to begin copying bytes to this 
    ''' session.
    ''' </param>
    ''' <param name="count">
    ''' Specifies the number of bytes to write.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub WriteByte(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED)
        End If
        Try
            If Not _simulationMode Then
                ' Only count bytes starting at offset are sent. For example, offset 2 and
                ' count 3 send buffer(2) to buffer(4). A range outside the array throws and is
                ' wrapped as InstrumentException.
                Dim newBuffer(count - 1) As Byte
                Array.Copy(buffer, offset, newBuffer, 0, count)
                _ambSession.Write(newBuffer)
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString())
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write to instrument", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub Write(ByVal command As String)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        Try
            CancelRequest = False
            If Not _simulationMode Then
                ' Literal "\n" or "\r" endings are converted and the termination character
                ' appended before sending.
                Dim newCommand As String = AppendTermChar(ReplaceCommonEscapeSequences(command))
                _ambSession.Write(newCommand)
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString(), command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write command to instrument", command, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a command and reads in a response for GPIB instruments, for non-GPIB instruments
    ''' this method calls Query method instead. This method is reserved for commands that need to
    ''' process the output queue and require an additional No Output Delay time (e.g. RS)
    ''' </summary>
    Protected Overridable Sub WriteOPC(ByVal command As String, Optional ByVal timeoutInSeconds As Integer = 60)
        CancelRequest = False
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If

        If _simulationMode Then Exit Sub

        ' Without OPC support the command is written with no completion wait.
        If (OPCSupported = False) Then
            Write(command)
            Exit Sub
        End If

        Try
            ' Appending ";*OPC?" makes the instrument answer "1" only once the command has
            ' finished. That reply is what lets this method block until completion.
            Dim responseNum As String

            Dim stbComm As New Text.StringBuilder
            stbComm.Append(command)
            stbComm.Append(";*OPC?")
            Write(stbComm.ToString())

            Threading.Thread.Sleep(50)
            responseNum = String.Empty
            Read(responseNum)

            ' Val reads the leading number, so "1", "+1" or "1 " all count as complete. An
            ' empty reply gives 0 and takes the reopen-and-retry path.
            If Val(responseNum) = 1 Then
                Exit Sub
            Else
                ' Any reply other than 1 reopens the session with OpenSession's defaults and
                ' resends once. That reruns the identity and OPC probes and leaves the I/O
                ' timeout at timeoutInSeconds*1000, e.g. 60 s gives 60000 ms. A second non-1
                ' reply throws.
                CloseSession()
                OpenSession(timeoutInSeconds * 1000)

                Write(stbComm.ToString())
                Threading.Thread.Sleep(50)
                responseNum = String.Empty
                Read(responseNum)

                If Val(responseNum) <> 1 Then
                    Throw New InstrumentException("Failed to send command to instrument! Invalid response received (" + responseNum + ").", command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write (OPC) command to instrument", command, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method perform a regular WriteOPC with the addition of a delay before reading the response
    ''' </summary>
    Protected Overridable Sub WriteOPCExtraDelay(ByVal command As String, ByVal delayAfterWriteInSeconds As Integer, Optional ByVal timeoutInSeconds As Integer = 60)
        CancelRequest = False
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If

        If _simulationMode Then Exit Sub

        If (OPCSupported = False) Then
            Write(command)
            Exit Sub
        End If

        Try
            Dim responseNum As String

            Dim stbComm As New Text.StringBuilder
            stbComm.Append(command)
            stbComm.Append(";*OPC?")
            Write(stbComm.ToString())

            ' The delay is in seconds, so 3 waits 3000 ms before the completion reply is read.
            Threading.Thread.Sleep(delayAfterWriteInSeconds * 1000)
            responseNum = String.Empty
            Read(responseNum)

            If Val(responseNum) = 1 Then
                Exit Sub
            Else
                ' Same reopen-and-retry as WriteOPC, but the retry read waits only 50 ms
                ' rather than the extra delay.
                CloseSession()
                OpenSession(timeoutInSeconds * 1000)

                Write(stbComm.ToString())
                Threading.Thread.Sleep(50)
                responseNum = String.Empty
                Read(responseNum)

                If Val(responseNum) <> 1 Then
                    Throw New InstrumentException("Failed to send command to instrument! Invalid response received (" + responseNum + ").", command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write (OPC) command to instrument", command, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the old OPC version of WriteOPC, which used to use the *ESE 49 *SRE 32 commands
    ''' This version of the OPC command used the SRQ method to pool operation complete, recent tests
    ''' done with the MTS8000, have shown this method to be very very very slow when many OPC commands 
    ''' had to be sent to the MTS8000 chainging for example TRF levels, it is advisable not to use
    ''' this old version of OPC and instead use the newly implemented WriteOPC method which uses
    ''' *OPC? to poll for OPC complete.
    ''' </summary>
    ''' <param name="command"></param>
    ''' <remarks></remarks>
    Protected Sub WriteOPC_OLD(ByVal command As String, Optional ByVal timeoutInSeconds As Integer = 10)
        CancelRequest = False
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        If _simulationMode Then Exit Sub
        If _interfaceType <> HWInterfaceType.Gpib Then
            Write(command)
            Exit Sub
        End If
        Try
            Write("*CLS")
            ' ESE 49 is 32+16+1, which enables the CommandError, ExecutionError and
            ' OperationComplete bits of the event status register. SRE 32 lets the event
            ' summary bit of the status byte raise a service request. "*OPC" appended to the
            ' command sets OperationComplete once it finishes.
            Write("*ESE 49;*SRE 32")
            Dim stbComm As New Text.StringBuilder
            stbComm.Append(command)
            stbComm.Append(";*OPC")
            Write(stbComm.ToString())

            EnableSRQ()
            Try
                ' Whether or not ESB arrives within the timeout, *ESR? is read and ValidateESR
                ' decides the outcome.
                WaitForESB(timeoutInSeconds)
                Dim responseNum As String = String.Empty
                Query("*ESR?", responseNum)
                ValidateESR(stbComm.ToString(), responseNum)
            Finally
                ' DisableSRQ runs even when the wait or ESR validation throws, so the SRQ
                ' handler and *SRE setting are always reset.
                DisableSRQ()
            End Try
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write (OPC) command to instrument", command, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Sends a command to the instrument without altering the command string.
    ''' This was created to send some byte commands such as ControlChar as is because
    ''' replacing term chars would be undesireable
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' </summary>

    Protected Sub WriteUnchangedCommand(ByVal command As String)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        Try
            CancelRequest = False
            If Not _simulationMode Then
                ' Sent exactly as given, with no escape conversion and no termination
                ' character appended.
                _ambSession.Write(command)
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString(), command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to write command to instrument", command, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Reads in a response string from the instrument.
    ''' </summary>
    ''' <param name="responseString">
    ''' Returns the response string.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub Read(ByRef responseString As String)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, Command)
        End If
        Try
            CancelRequest = False
            If _simulationMode Then
                responseString = _simulationStringResponse
                Exit Sub
            Else
                responseString = String.Empty
                Dim s As String = String.Empty
                ' A SuccessMaxCountRead status means the buffer filled before the reply ended.
                ' Reads are concatenated until another status arrives. Only Success or
                ' SuccessTerminationCharacterRead is then accepted.
                Do
                    s = _ambSession.ReadString()
                    responseString = responseString + s
                Loop While _ambSession.LastStatus = VisaStatusCode.SuccessMaxCountRead
                If (_ambSession.LastStatus <> VisaStatusCode.Success) AndAlso
                    (_ambSession.LastStatus <> VisaStatusCode.SuccessTerminationCharacterRead) Then
                    Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString())
                End If
            End If
            'Strip off all leading and trailing spaces. Also, strip off all leading 
            'and trailing \n or \r\n escape sequences.
            If Not String.IsNullOrEmpty(responseString) Then
                ' Trim removes surrounding whitespace, including real CR and LF.
                ' StripCommonEscapeSequences then removes any literal "\n" or "\r" text.
                responseString = responseString.Trim
                responseString = Me.StripCommonEscapeSequences(responseString)
            End If

        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to read from instrument", Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a Boolean value from the instrument.
    ''' </summary>
    ''' <param name="response">
    ''' Returns the Boolean value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub ReadBoolean(ByRef response As Boolean)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                response = _simulationBooleanResponse
                Exit Sub
            Else
                Read(responseString)
                ' CBool accepts "True" or "False" and numeric text. For example, "1" becomes
                ' True and "0" becomes False, while other text throws and is wrapped.
                response = CBool(responseString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Boolean' data type",
                                          Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads an integer value from the instrument.
    ''' </summary>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub ReadInteger(ByRef responseNumeric As Integer)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                ' CInt rounds half to even, so with the default bounds of 0 and 1 a simulated
                ' integer is 0 or 1, and 0.5 becomes 0.
                responseNumeric = CInt(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Read(responseString)
                responseNumeric = CInt(responseString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Integer' data type",
                                          Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a double value from the instrument.
    ''' </summary>
    ''' <param name="responseNumeric">
    ''' Returns the double value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub ReadDouble(ByRef responseNumeric As Double)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                responseNumeric = CDbl(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Read(responseString)
                responseNumeric = Convert.ToDouble(responseString, System.Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Double' data type",
                                          Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a decimal value from the instrument.
    ''' </summary>
    ''' <param name="responseNumeric">
    ''' Returns the decimal value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub ReadDecimal(ByRef responseNumeric As Decimal)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                responseNumeric = CDec(GenerateRandomNumber(SimulationNumericLowerBound,
                                                            SimulationNumericUpperBound))
                Exit Sub
            Else
                Read(responseString)
                responseNumeric = ConvertStringToDecimal(responseString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Decimal' data type",
                                          Command, ex)
        End Try
    End Sub

    Protected Overridable Sub ReadByte(ByRef arrByte As Byte())
        If Not IsSessionOpen Then

            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, Command)
        End If
        CancelRequest = False
        If _simulationMode Then
            ' In simulation mode both ReadByte overloads return the shared simulation array
            ' itself, {1, 2, 3, 4, 5}.
            arrByte = _simulationByteArrayResponse
            Exit Sub
        End If
        ReDim arrByte(0)
        Dim firstTime As Boolean = True
        Dim oldLength As Integer = 0
        Do
            Dim arr() As Byte = Nothing
            arr = _ambSession.ReadByteArray
            ' The array grows by each chunk's length. For example, chunks of 4 then 3 bytes
            ' give a length of 4 and then 7, with the second chunk copied at offset 4.
            ReDim Preserve arrByte(oldLength + arr.GetUpperBound(0))
            If firstTime Then
                Array.Copy(arr, 0, arrByte, 0, arr.Length)
            Else
                Array.Copy(arr, 0, arrByte, oldLength, arr.Length)
            End If
            oldLength = arrByte.GetUpperBound(0) + 1
            firstTime = False
        Loop While _ambSession.LastStatus = VisaStatusCode.SuccessMaxCountRead
        ' Unlike the counted overload, only Success is accepted as the final status here.
        If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
            Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Reads a byte array values from the instrument.
    ''' </summary>
    Protected Overridable Sub ReadByte(ByVal numOfBytes As Integer, ByRef arrByte As Byte())

        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED)
        End If

        CancelRequest = False
        If _simulationMode Then
            arrByte = _simulationByteArrayResponse
            Exit Sub
        End If

        ' A count below 1 reads with the session's default count. A truncated read, signalled
        ' by SuccessMaxCountRead, is accepted as a result.
        If numOfBytes < 1 Then
            arrByte = _ambSession.ReadByteArray
        Else
            arrByte = _ambSession.ReadByteArray(numOfBytes)
        End If
        If (_ambSession.LastStatus <> VisaStatusCode.Success) AndAlso
            (_ambSession.LastStatus <> VisaStatusCode.SuccessTerminationCharacterRead) AndAlso
            (_ambSession.LastStatus <> VisaStatusCode.SuccessMaxCountRead) Then
            Throw New InstrumentException("Last Status: " & _ambSession.LastStatus.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in a response.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseString">
    ''' Returns the response string.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub Query(ByVal command As String, ByRef responseString As String)
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        Try
            CancelRequest = False
            If _simulationMode Then
                responseString = _simulationStringResponse
                Exit Sub
            Else
                Dim newCommand As String = AppendTermChar(ReplaceCommonEscapeSequences(command))
                Dim s As String = _ambSession.Query(newCommand)
                responseString = s
                ' Same chunked read as Read, but here only a final status of Success is
                ' accepted.
                While _ambSession.LastStatus = VisaStatusCode.SuccessMaxCountRead
                    s = _ambSession.ReadString()
                    responseString = responseString + s
                End While
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " & CStr(_ambSession.LastStatus), command)
                End If
            End If
            'Strip off all leading and trailing spaces. Also, strip off all leading 
            'and trailing \n or \r\n escape sequences.
            If Not String.IsNullOrEmpty(responseString) Then
                responseString = responseString.Trim
                responseString = Me.StripCommonEscapeSequences(responseString)
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to query instrument", command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in a response byte.
    ''' </summary>
    Protected Overridable Sub Query(ByVal data As Byte(), ByRef responseByte As Byte())
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, Command)
        End If
        Try
            CancelRequest = False
            If _simulationMode Then
                ' In simulation mode the byte query returns Nothing rather than an array.
                responseByte = Nothing
                Exit Sub
            Else
                Dim s As Byte() = _ambSession.Query(data)
                responseByte = s
                If (_ambSession.LastStatus <> VisaStatusCode.Success) Then
                    Throw New InstrumentException("Last Status: " & CStr(_ambSession.LastStatus), Command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to query instrument", Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in a Boolean response.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="response">
    ''' Returns the Boolean value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryBoolean(ByVal command As String, ByRef response As Boolean)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                response = _simulationBooleanResponse
                Exit Sub
            Else
                Query(command, responseString)
                response = CBool(responseString.Trim)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Boolean' data type",
                                          command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in an integer response.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryInteger(ByVal command As String, ByRef responseNumeric As Integer)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                responseNumeric = CInt(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Query(command, responseString)
                responseNumeric = CInt(responseString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Integer' data type",
                                          command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in a double response.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the double value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryDouble(ByVal command As String, ByRef responseNumeric As Double)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                responseNumeric = CDbl(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Query(command, responseString)
                responseNumeric = Convert.ToDouble(responseString, System.Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Double' data type",
                                          command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command to the instrument and reads in a decimal response.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the decimal value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryDecimal(ByVal command As String, ByRef responseNumeric As Decimal)
        Dim responseString As String = String.Empty
        Try
            If _simulationMode Then
                responseNumeric = CDec(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Query(command, responseString)
                responseNumeric = ConvertStringToDecimal(responseString)
            End If
        Catch ex As Exception
            Throw New InstrumentException("Failed to convert response string (" &
                                          responseString & ") to 'Decimal' data type",
                                          command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command and reads in a response on MAV based instruments, for non MAV based 
    ''' instruments this method calls Query method instead.
    ''' </summary>
    Protected Overridable Sub QueryMAV(ByVal command As String, ByRef responseString As String,
                          Optional ByVal timeoutInSeconds As Integer = 60)
        CancelRequest = False
        responseString = String.Empty
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        If _simulationMode Then
            responseString = _simulationStringResponse
            Exit Sub
        End If

        ' The SRQ-driven wait is only used on GPIB. Every other interface falls straight back
        ' to a plain Query.
        If _interfaceType <> HWInterfaceType.Gpib Then
            Query(command, responseString)
            Exit Sub
        End If

        Try
            ' "*SRE 16" enables the Message Available bit (weight 16) of the status byte for
            ' service requests. "*ESE 0" keeps event-status events from raising one. The SRQ
            ' therefore fires when a reply is ready. The prefixed text replaces command, so
            ' the retry and any error message carry the prefix too.
            command = "*ESE 0;" & "*SRE 16;" & command
            Write(command)
            EnableSRQ()
            Dim copy = WaitForMAV(timeoutInSeconds)

            ' The reply is read before DisableSRQ writes "*SRE 0": a new message while a reply
            ' is pending would interrupt the query and clear the output queue.
            If copy Then
                returnStringBuffer = String.Empty
                Try
                    Read(returnStringBuffer)
                Finally
                    DisableSRQ()
                End Try
                responseString = returnStringBuffer
            Else
                DisableSRQ()
                ' The command could otherwise fail to read the respective value and return the previous one,
                ' so the session is reopened and the command is sent again
                CloseSession()
                OpenSession(timeoutInSeconds * 1000)
                Write(command)
                EnableSRQ()
                copy = WaitForMAV(timeoutInSeconds)
                If copy Then
                    returnStringBuffer = String.Empty
                    Try
                        Read(returnStringBuffer)
                    Finally
                        DisableSRQ()
                    End Try
                    responseString = returnStringBuffer
                Else
                    DisableSRQ()
                    Throw New InstrumentException("MAV timed out after " & CStr(timeoutInSeconds) & " seconds", command)
                End If
            End If
        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to query (MAV) instrument", command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command and reads in a response. This method is reserved for commands that
    ''' need to process the output queue and require an additional No Output Delay time (e.g. RS)
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseString">
    ''' Returns the response string.
    ''' The responseString is not used!!!!!. Just for transition from sync to async modes
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryOPC(ByVal command As String, ByRef responseString As String,
                          Optional ByVal timeoutInSeconds As Integer = 20)
        CancelRequest = False
        responseString = String.Empty
        If Not IsSessionOpen Then
            Throw New InstrumentException(System.Reflection.MethodBase.GetCurrentMethod().Name & EXC_ERROR_MSG_SESSION_NOT_OPENED, command)
        End If
        ' Simulation returns the configured string without any I/O or OPC check.
        If _simulationMode Then
            responseString = _simulationStringResponse
            Exit Sub
        End If
        If (OPCSupported = False) Then
            Query(command, responseString)
            Exit Sub
        End If

        Try
            ' The command goes out as "command;*OPC?", so a well-formed reply carries the
            ' command's own answer, a semicolon, then the completion flag. For example,
            ' "12.5;1" gives responseString "12.5" and passes the flag check.
            Dim stbComm As New Text.StringBuilder
            stbComm.Append(command)
            stbComm.Append(";*OPC?")
            Write(stbComm.ToString())
            ' Please try not to change the following. This was done after 2 days of tuning it.

            Threading.Thread.Sleep(50)
            Dim responseNum As String = String.Empty
            Read(responseNum)

            'Sometimes there is reading timing issue with the instrument
            'this code will let it try once more to read the response and not take and exception
            If (InStr(responseNum, ";") = 0) Or (Right(responseNum, 1) = ";") Then
                Threading.Thread.Sleep(75)

                Dim additionalRead As String = String.Empty
                Read(additionalRead)
                responseNum = responseNum + additionalRead
                If (InStr(responseNum, ";") = 0) Then
                    Throw New InstrumentException("Failed to query (OPC) instrument! Invalid response received (" + responseNum + ").", stbComm.ToString())
                End If
            End If

            ' Only the first two semicolon-separated fields are used. If the command's own
            ' reply contains semicolons, sp(1) is its second field rather than the *OPC? flag.
            Dim sp() As String = Split(responseNum, ";")
            responseString = sp(0).Trim
            If Val(sp(1)) <> 1 Then
                Throw New InstrumentException("Failed to query (OPC) instrument! Invalid response received (" + responseNum + ").", command)
            End If
            Exit Sub

        Catch ex As InstrumentException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Failed to query (OPC) instrument", command, ex)
        End Try
    End Sub


#Region "QueryOPCTypes"
    ''' <summary>
    ''' Sends a command and reads in an integer response asynchronously.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryOPCInteger(ByVal command As String, ByRef responseNumeric As Integer, Optional ByVal timeoutInSeconds As Integer = 10)
        Try
            If _simulationMode Then
                responseNumeric = CInt(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Dim sResponseString As String = String.Empty
                ' Conversion failures from CInt surface as-is rather than wrapped in
                ' InstrumentException.
                QueryOPC(command, sResponseString, timeoutInSeconds)
                responseNumeric = CInt(sResponseString)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command and reads in a double response asynchronously.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryOPCDouble(ByVal command As String, ByRef responseNumeric As Double, Optional ByVal timeoutInSeconds As Integer = 10)
        Try
            If _simulationMode Then
                responseNumeric = CDbl(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Dim sResponseString As String = String.Empty
                QueryOPC(command, sResponseString, timeoutInSeconds)
                responseNumeric = Convert.ToDouble(sResponseString, System.Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sends a command and reads in a decimal response asynchronously.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryOPCDecimal(ByVal command As String, ByRef responseNumeric As Decimal, Optional ByVal timeoutInSeconds As Integer = 10)
        Try
            If _simulationMode Then
                responseNumeric = CDec(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Dim sResponseString As String = String.Empty
                QueryOPC(command, sResponseString, timeoutInSeconds)
                responseNumeric = ConvertStringToDecimal(sResponseString)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sends a command and reads in a decimal response asynchronously.
    ''' </summary>
    ''' <param name="command">
    ''' Specifies the command string.
    ''' </param>
    ''' <param name="responseNumeric">
    ''' Returns the integer value.
    ''' </param>
    ''' <remarks></remarks>
    Protected Overridable Sub QueryMAVDecimal(ByVal command As String, ByRef responseNumeric As Decimal, Optional ByVal timeoutInSeconds As Integer = 10)
        Try
            If _simulationMode Then
                responseNumeric = CDec(GenerateRandomNumber(SimulationNumericLowerBound, SimulationNumericUpperBound))
                Exit Sub
            Else
                Dim sResponseString As String = String.Empty
                QueryMAV(command, sResponseString, timeoutInSeconds)
                responseNumeric = ConvertStringToDecimal(sResponseString)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Enables the service request.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub EnableSRQ()
        Try
            ' Flags are cleared before enabling, so a status byte left over from an earlier
            ' request cannot satisfy the next WaitForMAV or WaitForESB.
            _MAVReceived = False
            _ESBReceived = False
            _SRQReceived = False
            If _simulationMode Then Exit Sub
            ' AddHandler is done once per session object. Adding it again would run
            ' OnServiceRequest twice per event. CloseSession clears srqHandlerAdded so a new
            ' session gets its own handler.
            If srqHandlerAdded = False Then
                AddHandler _ambSession.ServiceRequest, AddressOf OnServiceRequest
                srqHandlerAdded = True
            End If
            _ambSession.EnableEvent(RendalorMessageBasedSession.MessageBasedSessionEventType.ServiceRequest,
                                    RendalorMessageBasedSession.EventMechanism.Handler)
        Catch ex As Exception
            Throw New InstrumentException("Failed to enable SRQ", Command, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Disables the service request.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub DisableSRQ()
        Try
            If _simulationMode = False Then
                _ambSession.DisableEvent(RendalorMessageBasedSession.MessageBasedSessionEventType.ServiceRequest,
                                         RendalorMessageBasedSession.EventMechanism.Handler)
                Threading.Thread.Sleep(10)
                ' "*SRE 0" stops the instrument from asserting service requests after the
                ' event has been disabled here.
                Write("*SRE 0")
            End If
            _MAVReceived = False
            _ESBReceived = False
            _SRQReceived = False
        Catch ex As Exception
            Throw New InstrumentException("Failed to disable SRQ", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Waits for the SRQ request to come back from the instrument (during blocking periods).
    ''' </summary>
    ''' <param name="timeoutInSeconds">
    ''' Specifies timeout period in seconds.
    ''' </param>
    ''' <returns>
    ''' Returns True if wait is successful, False otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function WaitForSRQ(Optional ByVal timeoutInSeconds As Integer = 10) As Boolean
        Dim timer As Stopwatch = New Stopwatch()
        timer.Start()
        Dim elapsed As TimeSpan = timer.Elapsed
        ' Same polling pattern as WaitForMAV; this wait watches the RequestingService flag.
        While (Not _SRQReceived) And (elapsed.TotalSeconds < timeoutInSeconds)
            Application.DoEvents()
            elapsed = timer.Elapsed()
        End While
        Return _SRQReceived
    End Function
    ''' <summary>
    ''' Waits for the MAV (Message Available) Bit to come back from the instrument (during
    ''' blocking periods).
    ''' </summary>
    ''' <param name="timeoutInSeconds">
    ''' Specifies timeout period in seconds.
    ''' </param>
    ''' <returns>
    ''' Returns True if wait is successful, False otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function WaitForMAV(Optional ByVal timeoutInSeconds As Integer = 10) As Boolean
        Dim timer As Stopwatch = New Stopwatch()
        timer.Start()
        Dim elapsed As TimeSpan = timer.Elapsed
        ' This is a busy loop that pumps Windows messages with Application.DoEvents, so the UI
        ' keeps running while the flag is set from OnServiceRequest. It returns False once
        ' timeoutInSeconds elapse, and returns immediately for a timeout of 0.
        While (Not _MAVReceived) And (elapsed.TotalSeconds < timeoutInSeconds)
            Application.DoEvents()
            elapsed = timer.Elapsed()
        End While
        timer.Stop()
        Return _MAVReceived
    End Function

    ''' <summary>
    ''' Waits for the ESB (Event Status Bit) Bit to come back from the instrument (during
    ''' blocking periods).
    ''' </summary>
    ''' <param name="timeoutInSeconds">
    ''' Specifies timeout period in seconds.
    ''' </param>
    ''' <returns>
    ''' Returns True if wait is successful, False otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function WaitForESB(Optional ByVal timeoutInSeconds As Integer = 10) As Boolean
        Dim timer As Stopwatch = New Stopwatch()
        timer.Start()
        Dim elapsed As TimeSpan = timer.Elapsed
        ' Same polling pattern as WaitForMAV; this wait watches the event-status-summary flag
        ' set by OnServiceRequest.
        While (Not _ESBReceived) And (elapsed.TotalSeconds < timeoutInSeconds)
            Application.DoEvents()
            elapsed = timer.Elapsed()
        End While
        Return _ESBReceived
    End Function
    ''' <summary>
    ''' Sends a command with no response back from the instrument (OPC Mode)
    ''' </summary>
    Protected Sub SetPropertyValue(ByVal commandString As String)
        ' This goes through WriteOPC, so without OPC support it is a plain write.
        WriteOPC(commandString)
    End Sub
    ''' <summary>
    ''' Gets a Decimal Value from the Instrument.
    ''' </summary>
    Protected Function GetPropertyValueDecimal(ByVal commandString As String) As Decimal
        Dim returnValue As String = String.Empty
        ' This goes through QueryMAV, so non-GPIB instruments use a plain Query.
        QueryMAV(commandString, returnValue)
        Return ConvertStringToDecimal(returnValue)
    End Function

    ''' <summary>
    ''' Gets a String Value from the Instrument.
    ''' </summary>
    Protected Function GetPropertyValueString(ByVal commandString As String) As String
        Dim returnValue As String = String.Empty
        QueryMAV(commandString, returnValue)
        Return Trim(returnValue)
    End Function
    ''' <summary>
    ''' Gets a State from the Instrument.
    ''' </summary>
    Protected Function GetPropertyValueState(ByVal commandString As String) As State
        Dim returnValue As String = String.Empty
        QueryMAV(commandString, returnValue)
        ' This looks for "ON" anywhere and is case-sensitive. For example, "ON" and "CONT"
        ' give _ON, while "on", "1" and "OFF" give _OFF.
        If InStr(returnValue, "ON") > 0 Then
            Return State._ON
        Else
            Return State._OFF
        End If
    End Function

    ''' <summary>
    ''' Convert string to a double value.
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ConvertStringToDouble(ByVal inputString As String) As Double
        Dim got As Boolean
        Dim returnValue As Double

        got = Double.TryParse(inputString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, returnValue)

        If got Then
            Return returnValue
        Else
            Throw New InstrumentException("Failed to convert string (" & inputString & ")" & " to Double")
        End If

    End Function

    ''' <summary>
    ''' Convert string to a decimal value.
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ConvertStringToDecimal(ByVal inputString As String) As Decimal
        Dim got As Boolean
        Dim returnValue As Decimal

        ' NumberStyles.Any with the invariant culture accepts exponents, signs, currency symbols
        ' and parenthesised negatives, and reads "." as the decimal point whatever the PC's
        ' culture. For example, "+1.00000E+01" gives 10 and "(5)" gives -5.
        got = Decimal.TryParse(inputString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, returnValue)

        If got Then
            Return returnValue
        Else
            Throw New InstrumentException("Failed to convert string (" & inputString & ")" & " to Decimal")
        End If

    End Function

    ''' <summary>
    ''' Convert string to a long value.
    ''' </summary>
    ''' <param name="inputString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ConvertStringToLong(ByVal inputString As String) As Long
        Dim got As Boolean
        Dim returnValue As Long

        ' Integral parsing with AllowDecimalPoint only succeeds when the fraction is zero. For
        ' example, "1.0" gives 1 while "1.5" fails.
        got = Long.TryParse(inputString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, returnValue)

        If got Then
            Return returnValue
        Else
            Throw New InstrumentException("Failed to convert string (" & inputString & ")" & " to Long")
        End If

    End Function

    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As Integer, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        ' "?" is appended to the command, so callers pass the setting command itself, e.g.
        ' "VOLT" is queried as "VOLT?".
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        Dim Result As Integer
        Dim Parameters As String
        If Not Integer.TryParse(stringResult, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Result) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Invalid response received: " + stringResult + ")", scpiCommand)
        End If
        If Result <> expectedResult Then
            Parameters = "Expected = " + expectedResult.ToString + ", Actual = " + Result.ToString
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch: " + Parameters + ")", scpiCommand)
        End If
    End Sub

    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As Long, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        ' Same checks as the Integer overload, with Long parsing.
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        Dim Result As Long
        Dim Parameters As String
        If Not Long.TryParse(stringResult, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Result) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Invalid response received: " + stringResult + ")", scpiCommand)
        End If
        If Result <> expectedResult Then
            Parameters = "Expected = " + expectedResult.ToString + ", Actual = " + Result.ToString
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch: " + Parameters + ")", scpiCommand)
        End If
    End Sub

    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As Decimal, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        Dim Result As Decimal
        Dim Parameters As String
        If Not Decimal.TryParse(stringResult, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Result) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Invalid response received: " + stringResult + ")", scpiCommand)
        End If
        If Result <> expectedResult Then
            Parameters = "Expected = " + expectedResult.ToString + ", Actual = " + Result.ToString
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch: " + Parameters + ")", scpiCommand)
        End If
    End Sub


    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As Single, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        Dim Result As Single
        Dim Parameters As String
        If Not Single.TryParse(stringResult, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Result) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Invalid response received: " + stringResult + ")", scpiCommand)
        End If
        ' Floating values must match exactly after parsing, with no tolerance.
        If Result <> expectedResult Then
            Parameters = "Expected = " + expectedResult.ToString + ", Actual = " + Result.ToString
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch: " + Parameters + ")", scpiCommand)
        End If
    End Sub

    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As Double, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        Dim Result As Double
        Dim Parameters As String
        If Not Double.TryParse(stringResult, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Result) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Invalid response received: " + stringResult + ")", scpiCommand)
        End If
        If Result <> expectedResult Then
            Parameters = "Expected = " + expectedResult.ToString + ", Actual = " + Result.ToString
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch: " + Parameters + ")", scpiCommand)
        End If
    End Sub

    Protected Sub ValidateQueryResponse(ByVal scpiCommand As String, ByVal expectedResult As String, ByVal methodDescription As String)
        Dim stringResult As String = String.Empty
        Query(scpiCommand + "?", stringResult)
        stringResult = stringResult.Trim
        If String.IsNullOrEmpty(stringResult) Then
            Throw New InstrumentException("Failed to " + methodDescription + " (No response received)", scpiCommand)
        End If
        ' String results are compared case-insensitively.
        If stringResult.ToUpper <> expectedResult.ToUpper Then
            Throw New InstrumentException("Failed to " + methodDescription + " (Parameter mismatch)", scpiCommand)
        End If
    End Sub

#End Region

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Handles the service request event.
    ''' </summary>
    ''' <param name="sender">
    ''' Specifies the NI Session Object.
    ''' </param>
    ''' <param name="e">
    ''' Specifies the event arguments.
    ''' </param>
    ''' <remarks></remarks>
    Private Sub OnServiceRequest(ByVal sender As Object, ByVal e As RendalorMessageBasedSession.MessageBasedSessionEventArgs)
        Dim sessionIn As RendalorMessageBasedSession = DirectCast(sender, RendalorMessageBasedSession)
        If Not sessionIn Is Nothing Then
            ' The status byte starts at 0 so the error message has a value even when the
            ' serial poll itself fails.
            Dim statusByte As StatusByteFlags = CType(0, StatusByteFlags)
            Try
                statusByte = sessionIn.ReadStatusByte()
                ' All three flags are overwritten from one status byte on every event. A later
                ' SRQ without MAV set therefore clears an earlier MAV.
                _MAVReceived = ((statusByte And CType(StatusByteFlags.MessageAvailable,
                                                      StatusByteFlags)) <> 0)
                _SRQReceived = ((statusByte And CType(StatusByteFlags.RequestingService,
                                                      StatusByteFlags)) <> 0)
                _ESBReceived = ((statusByte And CType(StatusByteFlags.EventStatusRegister,
                                                      StatusByteFlags)) <> 0)
            Catch ex As Exception
                ' A failed status-byte read leaves all three flags unchanged from their
                ' previous values.
                Throw New InstrumentException("Service Request handler error (Event Type = " _
                                              + e.EventType.ToString() _
                                              + ", Status Byte Flags = " _
                                              + CStr(statusByte) + ")", ex)
            End Try
        Else
            Throw New InstrumentException("Service Request handler error (" _
                                          + e.EventType.ToString() + ")")
        End If
    End Sub
    ''' <summary>
    ''' Replaces common escape sequences in an instrument command string with the correct 
    ''' control characters.
    ''' </summary>
    ''' <param name="s">
    ''' Specifies the instrument command.
    ''' </param>
    ''' <returns>
    ''' Returns the new instrument command string.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function ReplaceCommonEscapeSequences(ByVal s As String) As String
        ' Visual Basic strings have no escape sequences, so "\r" and "\n" here are the two
        ' literal characters. They are replaced only when the command ends with one. For
        ' example, "*RST\n" becomes "*RST" plus LF, while "A\nB" is left unchanged.
        If (Right(s, 2) = "\r") Then
            Return s.Replace("\r", vbCr)
        End If
        ' A trailing "\n" converts both literal forms. For example, "*IDN?\r\n" becomes
        ' "*IDN?" plus CR LF.
        If (Right(s, 2) = "\n") Then
            Return s.Replace("\n", vbLf).Replace("\r", vbCr)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Replaces common escape sequences from an instrument response with nothing.
    ''' </summary>
    ''' <param name="s">
    ''' Specifies the instrument response.
    ''' </param>
    ''' <returns>
    ''' Returns the new response string.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function StripCommonEscapeSequences(ByVal s As String) As String
        ' This removes the literal two-character text "\n" and "\r" from replies. Real CR and
        ' LF characters at the ends are already gone through Trim.
        Return s.Replace("\n", String.Empty).Replace("\r", String.Empty)
    End Function

    Private Function AppendTermChar(ByVal s As String) As String
        Dim endChar(0) As Byte
        ' This reads the live session, so it needs a session opened by OpenSession.
        endChar(0) = TerminationCharacter
        ' The session's termination character is appended unless it is already the last
        ' character. With a termination character of 10, "*RST" gains an LF, while "*IDN?\n"
        ' (already converted to LF) does not gain a second one.
        If (Right(s, 1) = System.Text.Encoding.ASCII.GetString(endChar)) Then
            Return s
        End If
        ' The character is converted with ASCII encoding, so values above 127 do not
        ' round-trip as the same byte.
        Return s + System.Text.Encoding.ASCII.GetString(endChar)
    End Function
    ''' <summary>
    ''' Validates the ESR against a gpib command. Method returns true if ESR is valid, 
    ''' false otherwise.
    ''' </summary>
    ''' <param name="gpibCommandString">
    ''' The GPIB command string that caused the ESR update.
    ''' </param>
    ''' <param name="ESRValue">
    ''' The ESR string value returned by the GPIB instrument.
    ''' </param>
    ''' <remarks></remarks>
    Private Function ValidateESR(ByVal gpibCommandString As String, _
    ByVal ESRValue As String) As Boolean

        Dim status As Boolean = False
        'First check if the value returned was a number
        If IsNumeric(ESRValue) Then
            _EventStatusRegister = CType(CType(ESRValue, Integer), _
                EventStatusRegisterBit)
        Else
            Throw New InstrumentException("Invalid ESR value! ESR value must be numeric", _
                gpibCommandString)
        End If

        'Now Check the Command Error bit
        If (_EventStatusRegister And EventStatusRegisterBit.CommandError) <> 0 Then

            Throw New InstrumentException("Command Error!" + vbCrLf + "ESR value: " _
                + ESRValue.Trim(), gpibCommandString)
        End If

        'Now Check the Execution Error bit
        If (_EventStatusRegister And EventStatusRegisterBit.ExecutionError) <> 0 Then

            Throw New InstrumentException("Execution Error!" + vbCrLf + "ESR value: " _
                + ESRValue.Trim(), gpibCommandString)
        End If

        'No other error other than Operation Completed
        If _EventStatusRegister <> EventStatusRegisterBit.OperationComplete Then
            Throw New InstrumentException("ESR value: " + ESRValue.Trim(), gpibCommandString)
        End If

        Return True
    End Function

    Private Function IsUSBRawInterface() As Boolean
        ' Like is case-sensitive here and needs a name that starts with USB and ends with RAW,
        ' e.g. "USB0::0x1::0x2::SN1::RAW".
        Return (InterfaceType = HWInterfaceType.UsbRaw Or
                    (InterfaceType = HWInterfaceType.Usb AndAlso
                        ResourceName Like "USB*RAW"))

    End Function
#End Region

#Region " Static Helper Methods "

    ''' <summary>
    ''' Constructs a resource string from a given interface type and address.
    ''' </summary>
    ''' <param name="interfaceType">
    ''' Specifies the interface type.
    ''' </param>
    ''' <param name="address">
    ''' Specifies the GPIB address, serial port COM number, etc.
    ''' </param>
    ''' <returns>
    ''' Returns the resource string.
    ''' </returns>
    ''' <remarks></remarks>

    Public Shared Function ConstructResourceName(ByVal interfaceType As HWInterfaceType,
        ByVal address As String) As String

        Select Case interfaceType
            Case HWInterfaceType.Gpib
                ' The board index is always 0. For example, Gpib with "10" gives
                ' "GPIB0::10::INSTR", and Serial with "3" gives "ASRL3::INSTR".
                Return "GPIB0::" + address + "::INSTR"
            Case HWInterfaceType.Tcpip
                ' A TCP/IP address carrying a port ("host::5025") produces a SOCKET resource
                ' rather than INSTR.
                If InStr(address, "::") > 0 Then
                    Return "TCPIP0::" + address + "::SOCKET"
                End If
                Return "TCPIP0::" + address + "::INSTR"
            Case HWInterfaceType.Serial
                Return "ASRL" + address + "::INSTR"
            Case HWInterfaceType.Usb
                Return "USB0::" + address + "::INSTR"
            Case HWInterfaceType.TcpipSocket
                Return "TCPIP0::" + address + "::SOCKET"
            Case HWInterfaceType.UsbRaw
                Return "USB0::" + address + "::RAW"
            Case Else
                Throw New ArgumentException("Interface type '" _
                                & interfaceType.ToString() & "' is invalid or unsupported", "interfaceType")
        End Select
    End Function
    ''' <summary>
    ''' Returns the interface type and corresponding address given a resource name.
    ''' </summary>
    ''' <param name="resourceName">
    ''' Specifies the resource name.
    ''' </param>
    ''' <param name="interfaceType">
    ''' Returns the interface type.
    ''' </param>
    ''' <param name="address">
    ''' Returns the GPIB address, serial port COM number, etc.
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub DeconstructResourceName(ByVal resourceName As String,
                                              ByRef interfaceType As HWInterfaceType,
                                              ByRef address As String)
        Dim rsName() As String

        rsName = Split(resourceName, "::",
                       , CompareMethod.Binary)
        ' The ASRL, SOCKET and USB tests look anywhere in the string and are case-sensitive.
        ' Their order decides which wins.
        If InStr(resourceName, "ASRL",
                       CompareMethod.Binary) > 0 Then

            interfaceType = HWInterfaceType.Serial
            ' The port number after "ASRL" is taken. For example, "ASRL3::INSTR" gives "3" and
            ' "ASRL12::INSTR" gives "12".
            address = Mid(rsName(0), 5)
        ElseIf InStr(resourceName, "SOCKET",
                       CompareMethod.Binary) > 0 Then
            interfaceType = HWInterfaceType.TcpipSocket
            ' "TCPIP0::host::5025::SOCKET" gives the address "host::5025".
            address = rsName(1) & "::" & rsName(2)
        ElseIf InStr(resourceName, "USB", CompareMethod.Binary) > 0 Then
            If InStr(resourceName, "RAW",
                              CompareMethod.Binary) > 0 Then
                interfaceType = HWInterfaceType.UsbRaw
            Else
                interfaceType = HWInterfaceType.Usb
            End If

            ' Three fields after the board are kept, e.g. "USB0::0x1::0x2::SN1::INSTR" gives
            ' "0x1::0x2::SN1". ConstructResourceName restores the USB0 prefix and the INSTR
            ' suffix.
            address = rsName(1) + "::" + rsName(2) _
            + "::" + rsName(3)
        Else
            address = rsName(1)
            ' GPIBVXI must be tested before GPIB and VXI, because both are substrings of it.
            ' These prefix tests are upper-cased, so they ignore case.
            If (InStr(rsName(0).ToUpper, "GPIBVXI",
           CompareMethod.Binary) > 0) Then
                interfaceType = HWInterfaceType.GpibVxi
            Else
                If (InStr(rsName(0).ToUpper, "GPIB",
               CompareMethod.Binary) > 0) Then
                    interfaceType = HWInterfaceType.Gpib
                Else
                    If (InStr(rsName(0).ToUpper, "VXI",
                   CompareMethod.Binary) > 0) Then
                        interfaceType = HWInterfaceType.Vxi
                    Else
                        If (InStr(rsName(0).ToUpper, "PXI",
                       CompareMethod.Binary) > 0) Then
                            interfaceType = HWInterfaceType.Pxi
                        Else
                            If (InStr(rsName(0).ToUpper, "TCPIP",
                           CompareMethod.Binary) > 0) Then
                                interfaceType = HWInterfaceType.Tcpip
                            Else
                                If (InStr(rsName(0).ToUpper, "FIREWIRE",
                               CompareMethod.Binary) > 0) Then

                                    interfaceType = HWInterfaceType.Firewire
                                Else
                                    ' An unrecognised prefix yields None, and the address is
                                    ' still set to the second field.
                                    interfaceType = HWInterfaceType.None
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses an IDN response string and returns the manufacturer, model number, serial
    ''' number and version information.
    ''' </summary>
    ''' <param name="response">
    ''' Specifies the IDN response string.
    ''' </param>
    ''' <param name="manufacturer">
    ''' Returns the manufacturer.
    ''' </param>
    ''' <param name="modelNumber">
    ''' Returns the model number.
    ''' </param>
    ''' <param name="serialNumber">
    ''' Returns the serial number.
    ''' </param>
    ''' <param name="version">
    ''' Returns the version.
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub ParseIDNResponse(ByVal response As String,
                                       ByRef manufacturer As String,
                                       ByRef modelNumber As String,
                                       ByRef serialNumber As String,
                                       ByRef version As String)
        manufacturer = Nothing
        modelNumber = Nothing
        serialNumber = Nothing
        version = Nothing
        Dim responseArray() As String
        ' Trim(c) strips leading and trailing spaces, slashes and double quotes from the other
        ' fields.
        Dim c() As Char = New Char() {" "c, "/"c, """"c}
        responseArray = response.Split(",")
        ' A reply without a comma leaves all four outputs as Nothing. Replies with two or
        ' three fields throw when a later index is read.
        If (responseArray.GetUpperBound(0) = 0) Then
            Return
        Else
            If (Not String.IsNullOrEmpty(responseArray(0).Trim)) Then
                manufacturer = responseArray(0).Trim(c)
            End If
            If (Not String.IsNullOrEmpty(responseArray(1).Trim)) Then
                ' The model number keeps only the text before the first slash. For example,
                ' "MFR,MODEL/B,SN1,2.0" gives "MODEL", with serial "SN1" and version "2.0".
                modelNumber = Split(responseArray(1).Trim, "/")(0)
            End If
            If (Not String.IsNullOrEmpty(responseArray(2).Trim)) Then
                serialNumber = responseArray(2).Trim(c)
            End If
            If (Not String.IsNullOrEmpty(responseArray(3).Trim)) Then
                version = responseArray(3).Trim(c)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the VISA resources on the given interface type and matches the first instrument name found with the serial number.
    ''' </summary>
    ''' <param name="interfaceType">
    ''' Specifies the instrument interface type.
    ''' </param>
    ''' <param name="serialNumber">
    ''' Specfies the serial number to look for.
    ''' </param>
    ''' <param name="instrumentName">
    ''' Returns the instrument name(s).
    ''' </param>
    ''' <returns>
    ''' Returns True if instrument(s) successfuly found, False otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function FindInstrumentBySN(ByVal interfaceType As HWInterfaceType,
                                              ByVal serialNumber As String,
                                              ByRef instrumentName As String) As Boolean
        Dim Insts As String()
        Try
            Insts = Nothing

            'Listing all instruments
            If Not FindInstrument(interfaceType, Insts) Then
                'Instrument not found
                Return False
            End If

            instrumentName = String.Empty

            Select Case interfaceType
                Case HWInterfaceType.Usb
                    serialNumber = serialNumber.Trim().ToUpper
                    For Each name As String In Insts
                        Dim sep As String() = New String() {"::"}
                        Dim parts As String() = name.Split(sep, System.StringSplitOptions.RemoveEmptyEntries)
                        ' The fourth "::" field of a USB resource name is the serial field. A
                        ' match is either exact or the serial followed by "_", compared in
                        ' upper case. For example, "ABC" matches "ABC" and "ABC_1" but not
                        ' "ABCD".
                        Dim sn As String = parts(3).ToUpper
                        If sn.Equals(serialNumber) Then
                            instrumentName = name
                            Return True
                        ElseIf sn.StartsWith(serialNumber & "_") Then
                            instrumentName = name
                            Return True
                        End If
                    Next
                Case Else
                    ' Any interface other than USB throws, and the exception is wrapped below
                    ' as InstrumentException.
                    Throw New Exception("FindInstrument with serialNumber is not implemented for this interfaceType.")

            End Select
        Catch ex As Threading.ThreadAbortException
            ' Eat this one.
        Catch ex As Exception
            Throw New InstrumentException("Unexpected exception in FindInstrument with Serial Number.", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Finds the VISA resources on the given interface type.
    ''' </summary>
    ''' <param name="interfaceType">
    ''' Specifies the instrument interface type.
    ''' </param>
    ''' <param name="instrumentNames">
    ''' Returns the instrument name(s).
    ''' </param>
    ''' <returns>
    ''' Returns True if instrument(s) successfuly found, False otherwise.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function FindInstrument(ByVal interfaceType As HWInterfaceType,
                        ByRef instrumentNames As String()) As Boolean
        Try
            Dim niVisaAssembly As Reflection.Assembly
            Dim Expression As String
            Dim GetLocalManagerMethod As Reflection.MethodInfo
            Dim FindResourcesMethod As Reflection.MethodInfo
            Dim resourceManager As System.Type
            Dim hardwareInterfaceType As System.Type
            Dim resourceManagerObject As Object
            Dim resourceManagerInstanceObj As Object
            Dim instance As Object

            Expression = String.Empty
            ' Serial and TcpipSocket have no search expression and return False without
            ' searching. Vxi uses the same expression as GpibVxi.
            Select Case interfaceType
                Case HWInterfaceType.Firewire
                    Expression = "FIREWIRE?*"
                Case HWInterfaceType.Gpib
                    Expression = "GPIB?*INSTR"
                Case HWInterfaceType.GpibVxi
                    Expression = "GPIB-VXI?*INSTR"
                Case HWInterfaceType.Pxi
                    Expression = "PXI?*INSTR"
                Case HWInterfaceType.Vxi
                    Expression = "GPIB-VXI?*INSTR"
                Case HWInterfaceType.Usb
                    Expression = "USB?*"
                Case HWInterfaceType.Tcpip
                    Expression = "TCPIP0?*"
                Case HWInterfaceType.UsbRaw
                    Expression = "USB?*RAW"
                Case Else
                    Return False
            End Select
            ' The VISA assembly is loaded by reflection through its strong name. That exact
            ' version must be bindable or this throws.
            niVisaAssembly = System.Reflection.Assembly.Load(DEFAULT_NIVISA_STRONG_ASSEMBLY_NAME)
            resourceManager = niVisaAssembly.GetType("NationalInstruments.VisaNS.ResourceManager")
            hardwareInterfaceType = niVisaAssembly.GetType("NationalInstruments.VisaNS.HardwareInterfaceType")
            GetLocalManagerMethod = resourceManager.GetMethod("GetLocalManager")
            FindResourcesMethod = resourceManager.GetMethod("FindResources")
            instance = Nothing
            resourceManagerObject = GetLocalManagerMethod.Invoke(instance, New Object() {})
            resourceManagerInstanceObj = resourceManagerObject
            instrumentNames = FindResourcesMethod.Invoke(resourceManagerInstanceObj, New Object() {Expression})
        Catch tiEx As Reflection.TargetInvocationException
            ' An ArgumentException raised inside FindResources is treated as nothing found.
            ' Other invocation errors are rethrown.
            If tiEx.InnerException.GetType() Is GetType(ArgumentException) Then
                Return False
            End If
            Throw tiEx
        Catch ex As Exception
            Throw New InstrumentException("Failed to FindInstrument", ex)
        End Try
        Return True
    End Function

#End Region

#Region " Simulation   "

    Public Shared Function GenerateRandomNumber(ByVal lowerBound As Double,
                                          ByVal upperBound As Double,
                                          Optional ByVal randomObject As Random = Nothing) As Double

        ' Without a passed-in Random, each call creates one seeded from the system clock, so
        ' calls close together can return the same number. Pass one Random to get a varied
        ' sequence.
        If IsNothing(randomObject) Then
            randomObject = New Random
        End If
        Dim randomNumber As Double = randomObject.NextDouble()
        ' The result is uniform between the bounds and rounded to two decimals, so the upper
        ' bound itself can appear. For example, bounds 0 and 1 with a draw of 0.4567 give
        ' 0.46.
        Return Math.Round(lowerBound + (randomNumber * (upperBound - lowerBound)), 2)
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean 'To Detect Redundant calls

    ' NOTE: This code was added to correctly Implement the disposable pattern.
    ''' <summary>
    ''' Includes code to clean up managed resources, close handles, set large variables to 
    ''' ''NOTHING'', etc.
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' NOTE: Don't forget to call other managed objects' Dispose() functions here.
                ' NOTE: Release aNY handles (file, registry, etc.) here and set large fields
                ' 		to Nothing.
                If Not _ambSession Is Nothing Then
                    ' The session is closed only if it is still open. disposedValue is set on
                    ' every call, so later calls do nothing.
                    If IsSessionOpen Then
                        CloseSession()
                    End If
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
