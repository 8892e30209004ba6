' Wraps one instrument connection behind a single message-based API and picks one of three back
' ends from the interface type: a reflection bridge onto the VisaNS MessageBasedSession, a raw TCP
' socket (with SSL on one port), or a serial port. The constructor parses the resource name,
' builds the back end as an IMBSession in _ambSession, and each public method and property of the
' outer class forwards to it unchanged. The socket and serial back ends emulate VISA behaviour
' themselves, keeping their own LastStatus and ending reads on a termination byte, a byte count, a
' quiet period or a timeout. Service requests travel only on the VISA path, from the library event
' through VisaMBSession.VisaServiceRequest to the outer ServiceRequest event. Callers must call
' Dispose to release the socket, port or VISA session.
Imports System.IO.Ports
Imports System.Text
Imports System.Net.Sockets
Imports System.Net.Security
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
''' <summary>
''' _ambSession is assigned once in New and never replaced, so every member below assumes
''' construction succeeded; a failed New throws and leaves no usable instance behind.
''' </summary>
Friend Class RendalorMessageBasedSession

    ''' <summary>
    ''' Chunk size for socket drains in Clear, and the byte limit a socket ReadByteArray() uses by
    ''' default, because SocketsMBSession.New overwrites its 16384 starting value with this.
    ''' </summary>
    Private Const DEFAULT_BUFFER_SIZE As Integer = 1024
    ''' <summary>
    ''' Declared without a type, so it takes Integer from the literal; it is the initial socket read
    ''' deadline and the initial serial ReadTimeout and WriteTimeout.
    ''' </summary>
    Private Const TIME_OUT = 2000                           '2000msec = 2 seconds

    ''' <summary>
    ''' Human-readable target used only in exception messages; for sockets it becomes host plus
    ''' port, for serial the COM name, otherwise the resource name as given.
    ''' </summary>
    Private _resourceName As String = ""
    Private _interfaceType As InstrumentObject.HWInterfaceType
    ''' <summary>
    ''' The active back end; every forwarding member dereferences it, and Dispose releases it.
    ''' </summary>
    Private _ambSession As IMBSession

    ''' <summary>
    ''' Socket and serial back ends ignore timeOutValue and start at TIME_OUT; change their timeout
    ''' afterwards through the Timeout property.
    ''' </summary>
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                   ByVal visaResourceName As String, ByVal timeOutValue As Integer)
        Try
            _interfaceType = interfaceType
            If _interfaceType = InstrumentObject.HWInterfaceType.TcpipSocket Then
                Dim ipAddress As String
                Dim socketPort As Integer
                ' Splitting on a single colon turns each double colon into an empty element, so
                ' "TCPIP0::host::5025::SOCKET" yields TCPIP0, empty, host, empty, 5025, empty,
                ' SOCKET, which puts the host at index 2 and the port at index 4.
                Dim IPAddressStr() As String = Split(visaResourceName, ":")
                ipAddress = IPAddressStr(2)
                ' The string-to-Integer conversion is implicit; a non-numeric port, or a name with
                ' fewer than five parts, throws here and is wrapped by the Catch below.
                socketPort = IPAddressStr(4)
                _resourceName = ipAddress & " port: " & socketPort.ToString
                _ambSession = New SocketsMBSession(ipAddress, socketPort)
                ' Value 0 turns end suppression off in the socket back end, so its reads may
                ' finish after a short quiet gap instead of waiting for a termination byte, the
                ' byte count or the timeout.
                _ambSession.SetAttributeInt32(AttributeType.SuppresEndEn, 0)

            ElseIf _interfaceType = InstrumentObject.HWInterfaceType.Serial Then
                Dim portName As String
                ' Takes the characters from position 5 up to the first "::" as the port number:
                ' for "ASRL3::INSTR" InStr finds "::" at 6, Mid(name, 5, 1) gives "3" and the port
                ' is COM3; "ASRL12::INSTR" gives COM12. A name without "::" makes the length
                ' negative and Mid throws.
                portName = "COM" & Mid(visaResourceName, 5, InStr(visaResourceName, "::") - 5)
                _resourceName = portName
                ' Line settings are fixed inside SerialPortMBSession.New (9600 baud, 8 data bits,
                ' no parity, one stop bit), not taken from the resource name.
                _ambSession = New SerialPortMBSession(portName)
            Else
                _resourceName = visaResourceName
                ' Every other interface type, including Tcpip and UsbRaw, goes through the
                ' reflected VisaNS session, which opens the resource inside its constructor.
                Dim visaSession As New VisaMBSession(interfaceType, visaResourceName, timeOutValue)

                _ambSession = visaSession
                ' Sets SynchronizeCallbacks on the library session; the socket and serial back
                ' ends throw from this setter, so it belongs only in this branch.
                _ambSession.SynchronizeCallbacks = True
                ' And, not AndAlso, so both sides are evaluated; the attribute is changed only for
                ' VISA TCP/IP resources whose name contains SOCKET, matching what the plain socket
                ' branch does above.
                If interfaceType = InstrumentObject.HWInterfaceType.Tcpip And _
                   CStr(visaResourceName).Contains("SOCKET") Then
                    _ambSession.SetAttributeInt32(AttributeType.SuppresEndEn, 0)
                End If

                ' USB raw sessions get no service-request wiring, mirroring VisaMBSession.New,
                ' which skips subscribing to the library event for the same interface type.
                If Not (interfaceType = InstrumentObject.HWInterfaceType.UsbRaw) Then
                    ' Completes the event chain: the library ServiceRequest calls
                    ' NIVisaServiceRequestHandler, which raises VisaServiceRequest, which lands in
                    ' VisaMBSessionEventHandler, which raises this class's ServiceRequest.
                    AddHandler visaSession.VisaServiceRequest, AddressOf VisaMBSessionEventHandler
                End If

            End If

        Catch ex As Exception
            ' Every construction failure, including the resource-name parsing above, surfaces as
            ' one InstrumentException carrying the original as inner exception.
            Throw New InstrumentException("Could not create a communication session for " & _
                                           _resourceName & ".", ex)

        End Try

    End Sub

    ''' <summary>
    ''' After this the VISA back end has set its session to Nothing and the socket and serial back
    ''' ends have dropped their streams or port, so the wrapper should not be used again.
    ''' </summary>
    Public Sub Dispose()
        _ambSession.Dispose()
    End Sub

#Region "properties"

    ''' <summary>
    ''' For sockets this only decides whether reads go byte by byte and stop on
    ''' TerminationCharacter; for serial it is one of two flags that select byte-by-byte reading.
    ''' </summary>
    Public Property TerminationCharacterEnabled() As Boolean
        Get
            Return _ambSession.TerminationCharacterEnabled
        End Get
        Set(ByVal value As Boolean)
            _ambSession.TerminationCharacterEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The socket back end keeps the byte in a field and compares each received byte with it; the
    ''' serial back end stores it as the port's one-character NewLine.
    ''' </summary>
    Public Property TerminationCharacter() As Byte
        Get
            Return _ambSession.TerminationCharacter
        End Get
        Set(ByVal value As Byte)
            _ambSession.TerminationCharacter = value
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds in every back end: VISA forwards to the library, sockets keep a TimeSpan
    ''' measured against a whole read, serial applies it to both ReadTimeout and WriteTimeout.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return _ambSession.Timeout
        End Get
        Set(ByVal value As Integer)
            _ambSession.Timeout = value
        End Set
    End Property

    ''' <summary>
    ''' Socket and serial back ends always report NoLock.
    ''' </summary>
    Public ReadOnly Property ResourceLockState() As AccessModes
        Get
            Return _ambSession.ResourceLockState
        End Get
    End Property

    ''' <summary>
    ''' The socket back end throws InstrumentException on both get and set; the serial back end
    ''' keeps the flag in a field.
    ''' </summary>
    Public Property SendEndEnabled() As Boolean
        Get
            Return _ambSession.SendEndEnabled
        End Get
        Set(ByVal value As Boolean)
            _ambSession.SendEndEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Number of bytes that parameterless ReadByteArray and ReadString request on the plain socket
    ''' and serial back ends.
    ''' </summary>
    Public Property DefaultBufferSize() As Integer
        Get
            Return _ambSession.DefaultBufferSize
        End Get
        Set(ByVal value As Integer)
            _ambSession.DefaultBufferSize = value
        End Set
    End Property

    ''' <summary>
    ''' Socket and serial back ends always return Normal and throw on set.
    ''' </summary>
    Public Property IOProtocol() As IOProtocol
        Get
            Return _ambSession.IOProtocol
        End Get
        Set(ByVal value As IOProtocol)
            _ambSession.IOProtocol = value
        End Set
    End Property

    ''' <summary>
    ''' VISA reads the library's own status; the other back ends return their _lastVisaStatus, which
    ''' most of their members overwrite, so read it right after the call of interest.
    ''' </summary>
    Public ReadOnly Property LastStatus() As VisaStatusCode
        Get
            Return _ambSession.LastStatus
        End Get
    End Property

    ''' <summary>
    ''' Socket and serial back ends return False and throw on set.
    ''' </summary>
    Public Property SynchronizeCallbacks() As Boolean
        Get
            Return _ambSession.SynchronizeCallbacks
        End Get
        Set(ByVal value As Boolean)
            _ambSession.SynchronizeCallbacks = value
        End Set
    End Property

#End Region


#Region "Public Read and Write Methods"

    ''' <summary>
    ''' Write-then-read in one call: VISA lets the library do both, sockets call Write followed by
    ''' ReadByteArray(), and serial throws for this byte overload.
    ''' </summary>
    Public Function Query(ByVal dataToWrite() As Byte) As Byte()
        Return _ambSession.Query(dataToWrite)
    End Function

    ''' <summary>
    ''' Sockets ASCII-encode the command and decode the reply; serial writes the string and returns
    ''' ReadString.
    ''' </summary>
    Public Function Query(ByVal dataToWrite As String) As String
        Return _ambSession.Query(dataToWrite)
    End Function

    ''' <summary>
    ''' Reads up to DefaultBufferSize bytes; SSL socket connections instead read until ReadSslStream
    ''' stops.
    ''' </summary>
    Public Function ReadByteArray() As Byte()
        Return _ambSession.ReadByteArray()
    End Function

    ''' <summary>
    ''' Reads at most countToRead bytes; the socket and serial back ends shorten the array to what
    ''' actually arrived.
    ''' </summary>
    Public Function ReadByteArray(ByVal countToRead As Integer) As Byte()
        Return _ambSession.ReadByteArray(countToRead)
    End Function

    Public Function ReadString() As String
        Return _ambSession.ReadString()
    End Function

    ''' <summary>
    ''' Throws on the socket and serial back ends.
    ''' </summary>
    Public Function ReadStatusByte() As StatusByteFlags
        Return _ambSession.ReadStatusByte()
    End Function

    Public Sub Write(ByVal data As String)
        _ambSession.Write(data)
    End Sub

    Public Sub Write(ByVal data As Byte())
        _ambSession.Write(data)
    End Sub

#End Region

#Region "Public Async Write Methods"
    ''' <summary>
    ''' Only the VISA back end supports asynchronous writes; the others set ErrorSystemError and
    ''' throw.
    ''' </summary>
    Public Function BeginWrite(ByVal buffer() As Byte, _
                       ByVal offset As Integer, ByVal count As Integer) As IAsyncResult
        Return _ambSession.BeginWrite(buffer, offset, count)
    End Function

    Public Sub EndWrite(ByVal asyncResult As IAsyncResult)
        _ambSession.EndWrite(asyncResult)
    End Sub
#End Region


    ''' <summary>
    ''' VISA calls the library Clear, sockets drain bytes already waiting on the plain stream,
    ''' serial discards both driver buffers.
    ''' </summary>
    Public Sub [Clear]()
        _ambSession.Clear()
    End Sub

    ''' <summary>
    ''' Socket and serial back ends accept only SuppresEndEn with 0 or 1 and throw for anything
    ''' else; VISA passes the enum's numeric value through to the library.
    ''' </summary>
    Public Sub SetAttributeInt32(ByVal attribute As AttributeType, ByVal attributeValue As Integer)
        _ambSession.SetAttributeInt32(attribute, attributeValue)
    End Sub

    Public Function GetAttributeInt32(ByVal attribute As AttributeType) As Integer
        Return _ambSession.GetAttributeInt32(attribute)
    End Function

    ''' <summary>
    ''' Only the VISA back end supports events; the socket and serial back ends throw
    ''' InstrumentException.
    ''' </summary>
    Public Sub EnableEvent(ByVal eventToEnable As MessageBasedSessionEventType, _
                                 ByVal mechanism As EventMechanism)
        _ambSession.EnableEvent(eventToEnable, mechanism)
    End Sub

    Public Sub DisableEvent(ByVal eventToDisable As MessageBasedSessionEventType, _
                                  ByVal mechanism As EventMechanism)
        _ambSession.DisableEvent(eventToDisable, mechanism)
    End Sub


    'Event Handling Support

#Region "SDK RendalorMessageBasedSession EventHandler"

    ''' <summary>
    ''' Raised only for VISA sessions other than USB raw, with this wrapper as sender and the event
    ''' type mapped by name from the library's arguments.
    ''' </summary>
    Public Event ServiceRequest As MessageBasedSessionEventHandler

    ''' <summary>
    ''' Raises ServiceRequest with the caller's sender unchanged, whereas VisaMBSessionEventHandler
    ''' substitutes Me.
    ''' </summary>
    Private Sub OnSRQReceived(ByVal sender As Object, e As MessageBasedSessionEventArgs)
        RaiseEvent ServiceRequest(sender, e)
    End Sub
#End Region

#Region "VISA MBSession EventHandler Support"
    ''' <summary>
    ''' Handler for VisaMBSession.VisaServiceRequest; it replaces the back-end sender with Me so
    ''' subscribers see the wrapper, and wraps any exception thrown by a subscriber in
    ''' InstrumentException, which NIVisaServiceRequestHandler then wraps once more.
    ''' </summary>
    Private Sub VisaMBSessionEventHandler(ByVal sender As Object, e As MessageBasedSessionEventArgs)
        Dim ex As Exception
        ' A null sender is rejected before raising; NIVisaServiceRequestHandler makes the same
        ' check on the library's sender.
        If sender Is Nothing Then Throw New InstrumentException("Service Request handler ""sender"" argument is null.")
        Try
            RaiseEvent ServiceRequest(Me, e)
        Catch ex
            Throw New InstrumentException("Service Request handler error.", ex)
        End Try
    End Sub
#End Region


#Region "VISA Message Based Session"

    ''' <summary>
    ''' Late-bound adapter over the VisaNS MessageBasedSession: New loads the assembly and resolves
    ''' types, methods and property accessors once into the fields below, and every member then
    ''' calls Invoke on _mbSession. Because nothing is bound at compile time, a renamed or missing
    ''' library member shows up only at run time.
    ''' </summary>
    Private Class VisaMBSession
        Implements IMBSession

        Private _resourceName As String = ""
        Private _interfaceType As InstrumentObject.HWInterfaceType
        ''' <summary>
        ''' The library session, typed as Object because its class is known only through reflection;
        ''' Dispose sets it to Nothing.
        ''' </summary>
        Private _mbSession As Object
        ''' <summary>
        ''' Set only by New; LastStatus reads the library's status instead of this field.
        ''' </summary>
        Private _lastVisaStatus As VisaStatusCode
        Private _defaultBufferSize As Integer
        Private _timeout As Integer

        ' reflected types

        Private NIVisaAssembly As [Assembly]

        ''' <summary>
        ''' Library enum and class types, used to build parameter lists for GetMethod and to turn
        ''' this assembly's enums into library values.
        ''' </summary>
        Private AttributeTypeType As System.Type
        Private MessageBasedSessionEventTypeType As System.Type
        Private EventMechanismType As System.Type
        Private mbSessionType As System.Type
        Private VisaExceptionType As Type

        ' reflected methods
        Private QueryMethod_String As MethodInfo
        ''' <summary>
        ''' MethodInfo handles resolved by name and exact parameter types, so overloads such as the
        ''' string and byte-array Query are told apart; a name that no longer matches leaves the
        ''' field Nothing and the first Invoke fails.
        ''' </summary>
        Private QueryMethod_Byte As MethodInfo
        Private SetAttributeInt32Method As MethodInfo
        Private GetAttributeInt32Method As MethodInfo
        Private ClearMethod As MethodInfo
        Private ReadByteArrayMethod As MethodInfo
        Private ReadByteArrayMethod_Integer As MethodInfo
        Private ReadStringMethod As MethodInfo
        Private WriteStringMethod As MethodInfo
        Private WriteByteArrayMethod As MethodInfo
        Private BeginWriteMethod As MethodInfo
        Private EndWriteMethod As MethodInfo
        Private EnableEventMethod As MethodInfo
        Private DisableEventMethod As MethodInfo
        Private ReadStatusByteMethod As MethodInfo


        ' reflected properties


        'get properties
        Private LastStatusGetProperty As MethodInfo
        ''' <summary>
        ''' Property accessors fetched with GetProperty(name).GetGetMethod or GetSetMethod, so a
        ''' missing property makes New throw instead of leaving a field Nothing.
        ''' </summary>
        Private SynchronizeCallbacksGetProperty As MethodInfo
        Private SynchronizeCallbacksSetProperty As MethodInfo
        Private DefaultBufferSizeGetProperty As MethodInfo
        Private DefaultBufferSizeSetProperty As MethodInfo
        Private TerminationCharacterEnabledGetProperty As MethodInfo
        Private TerminationCharacterEnabledSetProperty As MethodInfo
        Private ResourceLockStateGetProperty As MethodInfo
        Private TimeoutGetProperty As MethodInfo
        Private TimeoutSetProperty As MethodInfo
        Private TerminationCharacterGetProperty As MethodInfo
        Private TerminationCharacterSetProperty As MethodInfo
        Private SendEndEnabledGetProperty As MethodInfo
        Private SendEndEnabledSetProperty As MethodInfo
        Private IOProtocolGetProperty As MethodInfo
        Private IOProtocolSetProperty As MethodInfo
        ''' <summary>
        ''' Getter of VisaException.ErrorCode, used by isAVisaTimeoutException to read the code from
        ''' a library exception without referencing its type.
        ''' </summary>
        Private ErrorCodeGetProperty As MethodInfo

        '  reflected events
        Private ServiceRequestEvent As EventInfo

        ''' <summary>
        ''' Delegate type of the library's ServiceRequest event, needed to build a compatible
        ''' delegate for the private handler.
        ''' </summary>
        Private ServiceRequestEventHandlerType As System.Type
        Private visaMBSessionType As System.Type

        Private ServiceRequestEventHandlerMethod As MethodInfo
        ''' <summary>
        ''' Kept so Dispose can remove exactly the delegate instance that was added.
        ''' </summary>
        Private ServiceRequestEventHandlerDelegate As System.Delegate


        Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                          ByVal visaResourceName As String, ByVal timeOutValue As Integer)
            Try
                _resourceName = visaResourceName
                _interfaceType = interfaceType

                ' Loads the strong-named VisaNS assembly by full display name; if that exact
                ' assembly cannot be resolved the load throws and the Catch below reports the
                ' session as not created.
                NIVisaAssembly = Reflection.Assembly.Load("NationalInstruments.VisaNS, Version=13.0.40.167, Culture=neutral, PublicKeyToken=dc6ad606294fc298")

                ' Resolved by full type name; GetType returns Nothing for a wrong name, which
                ' surfaces later where the type is used.
                AttributeTypeType = NIVisaAssembly.GetType("NationalInstruments.VisaNS.AttributeType")

                MessageBasedSessionEventTypeType = NIVisaAssembly.GetType("NationalInstruments.VisaNS.MessageBasedSessionEventType")
                EventMechanismType = NIVisaAssembly.GetType("NationalInstruments.VisaNS.EventMechanism")
                ' The session type's constructor taking the resource string is what
                ' Activator.CreateInstance calls next, which opens the session in the library.
                mbSessionType = NIVisaAssembly.GetType("NationalInstruments.VisaNS.MessageBasedSession")
                VisaExceptionType = NIVisaAssembly.GetType("NationalInstruments.VisaNS.VisaException")

                ' create a MBSession
                _mbSession = Activator.CreateInstance(mbSessionType, New Object() {visaResourceName})

                ' Query
                QueryMethod_String = mbSessionType.GetMethod("Query", New Type() {GetType(String)})
                ' The Type arrays pick one overload; without them GetMethod throws
                ' AmbiguousMatchException for overloaded names such as Query and Write.
                QueryMethod_Byte = mbSessionType.GetMethod("Query", New Type() {GetType(Byte())})

                ' SetAttributeInt32
                SetAttributeInt32Method = mbSessionType.GetMethod("SetAttributeInt32", New Type() {AttributeTypeType, GetType(Integer)})

                ' GetAttributeInt32
                GetAttributeInt32Method = mbSessionType.GetMethod("GetAttributeInt32", New Type() {AttributeTypeType})

                ' Clear
                ClearMethod = mbSessionType.GetMethod("Clear", New Type() {})

                ' ReadByteArray
                ReadByteArrayMethod = mbSessionType.GetMethod("ReadByteArray", New Type() {})
                ReadByteArrayMethod_Integer = mbSessionType.GetMethod("ReadByteArray", New Type() {GetType(Integer)})

                ' ReadString
                ReadStringMethod = mbSessionType.GetMethod("ReadString", New Type() {})

                ' WriteString
                WriteStringMethod = mbSessionType.GetMethod("Write", New Type() {GetType(String)})
                WriteByteArrayMethod = mbSessionType.GetMethod("Write", New Type() {GetType(Byte())})

                'Async Write
                BeginWriteMethod = mbSessionType.GetMethod("BeginWrite", New Type() {GetType(Byte()), GetType(Integer), GetType(Integer)})
                EndWriteMethod = mbSessionType.GetMethod("EndWrite", New Type() {GetType(IAsyncResult)})

                'EnableEvent
                EnableEventMethod = mbSessionType.GetMethod("EnableEvent", New Type() {MessageBasedSessionEventTypeType, EventMechanismType})

                'DisableEvent
                DisableEventMethod = mbSessionType.GetMethod("DisableEvent", New Type() {MessageBasedSessionEventTypeType, EventMechanismType})

                'ReadStatusByte
                ReadStatusByteMethod = mbSessionType.GetMethod("ReadStatusByte", New Type() {})

                '  Property Get LastStatus()
                LastStatusGetProperty = mbSessionType.GetProperty("LastStatus").GetGetMethod()

                '  Property Get SynchronizeCallbacks()
                SynchronizeCallbacksGetProperty = mbSessionType.GetProperty("SynchronizeCallbacks").GetGetMethod()
                '  Property Set SynchronizeCallbacks()
                SynchronizeCallbacksSetProperty = mbSessionType.GetProperty("SynchronizeCallbacks").GetSetMethod()

                '  Property Get DefaultBufferSize()
                DefaultBufferSizeGetProperty = mbSessionType.GetProperty("DefaultBufferSize").GetGetMethod()
                '  Property Set DefaultBufferSize()
                DefaultBufferSizeSetProperty = mbSessionType.GetProperty("DefaultBufferSize").GetSetMethod()

                ' Property Get TerminationCharacterEnabled()
                TerminationCharacterEnabledGetProperty = mbSessionType.GetProperty("TerminationCharacterEnabled").GetGetMethod()
                '  Property Set TerminationCharacterEnabled()
                TerminationCharacterEnabledSetProperty = mbSessionType.GetProperty("TerminationCharacterEnabled").GetSetMethod()

                '  Property Get ResourceLockState()
                ResourceLockStateGetProperty = mbSessionType.GetProperty("ResourceLockState").GetGetMethod()
                '  Property Get Timeout()
                TimeoutGetProperty = mbSessionType.GetProperty("Timeout").GetGetMethod()
                '  Property Set Timeout()
                TimeoutSetProperty = mbSessionType.GetProperty("Timeout").GetSetMethod()

                '  Property Get TerminationCharacter()
                TerminationCharacterGetProperty = mbSessionType.GetProperty("TerminationCharacter").GetGetMethod()
                '  Property Set TerminationCharacter()
                TerminationCharacterSetProperty = mbSessionType.GetProperty("TerminationCharacter").GetSetMethod()

                '  Property Get SendEndEnabled()
                SendEndEnabledGetProperty = mbSessionType.GetProperty("SendEndEnabled").GetGetMethod()
                '  Property Set SendEndEnabled()
                SendEndEnabledSetProperty = mbSessionType.GetProperty("SendEndEnabled").GetSetMethod()

                '  Property Get IOProtocol()
                IOProtocolGetProperty = mbSessionType.GetProperty("IOProtocol").GetGetMethod()
                '  Property Set IOProtocol()
                IOProtocolSetProperty = mbSessionType.GetProperty("IOProtocol").GetSetMethod()

                ' get VisaException.ErrorCode value
                ErrorCodeGetProperty = VisaExceptionType.GetProperty("ErrorCode").GetGetMethod

                ' Subscription is skipped for USB raw, so ServiceRequestEvent stays Nothing and
                ' Dispose has nothing to remove.
                If Not (interfaceType = InstrumentObject.HWInterfaceType.UsbRaw) Then
                    'event handling
                    ServiceRequestEvent = mbSessionType.GetEvent("ServiceRequest")
                    ServiceRequestEventHandlerType = ServiceRequestEvent.EventHandlerType
                    visaMBSessionType = GetType(VisaMBSession)
                    ' Finds the private handler by name with the Instance and NonPublic flags;
                    ' renaming NIVisaServiceRequestHandler breaks this lookup at run time, not at
                    ' compile time.
                    ServiceRequestEventHandlerMethod = visaMBSessionType.GetMethod("NIVisaServiceRequestHandler", _
                                                       BindingFlags.Instance Or BindingFlags.NonPublic)
                    ' Binds the handler to Me; delegate creation accepts it because a
                    ' reference-type parameter may be more general than the event's, and the
                    ' handler takes its arguments as Object.
                    ServiceRequestEventHandlerDelegate = [Delegate].CreateDelegate( _
                                       ServiceRequestEventHandlerType, Me, ServiceRequestEventHandlerMethod)
                    ' Adding through EventInfo means the library holds a reference to this object
                    ' until Dispose removes the delegate.
                    ServiceRequestEvent.AddEventHandler(_mbSession, ServiceRequestEventHandlerDelegate)
                End If

                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As Exception
                ' Any load, reflection or open failure lands here; when the library constructor
                ' itself failed, the inner exception is the TargetInvocationException from
                ' Activator.CreateInstance.
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Could not create a VISA communication session for " & _
                                               _resourceName & ".", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Private but reachable through IMBSession, which inherits IDisposable. The handler is
        ''' removed before the library session is disposed, and _mbSession.Dispose is a late-bound
        ''' call on Object.
        ''' </summary>
        Private Sub Dispose() Implements IDisposable.Dispose

            If ServiceRequestEvent IsNot Nothing Then
                ServiceRequestEvent.RemoveEventHandler(_mbSession, ServiceRequestEventHandlerDelegate)
            End If
            _mbSession.Dispose()
            _mbSession = Nothing

        End Sub

#Region "IMBSession.properties"

        ''' <summary>
        ''' Each property accessor below invokes the cached getter or setter with an empty or
        ''' one-element argument array and converts the boxed result with CBool, CByte, CInt or
        ''' CType.
        ''' </summary>
        Public Property TerminationCharacterEnabled() As Boolean _
            Implements IMBSession.TerminationCharacterEnabled
            Get
                Return CBool(TerminationCharacterEnabledGetProperty.Invoke(_mbSession, New Object() {}))

            End Get
            Set(value As Boolean)
                TerminationCharacterEnabledSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public Property TerminationCharacter() As Byte _
            Implements IMBSession.TerminationCharacter
            Get
                Return CByte(TerminationCharacterGetProperty.Invoke(_mbSession, New Object() {}))

            End Get
            Set(value As Byte)
                TerminationCharacterSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public Property Timeout() As Integer Implements IMBSession.Timeout
            Get
                Return CInt(TimeoutGetProperty.Invoke(_mbSession, New Object() {}))
            End Get
            Set(value As Integer)
                TimeoutSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public ReadOnly Property ResourceLockState() As AccessModes _
            Implements IMBSession.ResourceLockState
            Get
                ' The library enum is converted to this assembly's AccessModes by numeric value,
                ' so both enums must keep the same numbers.
                Return CType(ResourceLockStateGetProperty.Invoke(_mbSession, New Object() {}), AccessModes)

            End Get
        End Property

        Public Property SendEndEnabled() As Boolean _
          Implements IMBSession.SendEndEnabled
            Get
                Return CBool(SendEndEnabledGetProperty.Invoke(_mbSession, New Object() {}))

            End Get
            Set(value As Boolean)
                SendEndEnabledSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public Property DefaultBufferSize() As Integer Implements IMBSession.DefaultBufferSize
            Get
                Return CInt(DefaultBufferSizeGetProperty.Invoke(_mbSession, New Object() {}))

            End Get
            Set(value As Integer)
                DefaultBufferSizeSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public Property IOProtocol() As IOProtocol Implements IMBSession.IOProtocol
            Get
                ' Converted by numeric value, like ResourceLockState; IOProtocol's numbers must
                ' match the library's.
                Return CType(IOProtocolGetProperty.Invoke(_mbSession, New Object() {}), IOProtocol)

            End Get
            Set(value As IOProtocol)
                IOProtocolSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property

        Public ReadOnly Property LastStatus() As VisaStatusCode _
            Implements IMBSession.LastStatus
            Get
                ' The library status is converted to VisaStatusCode by number, so codes such as
                ' ErrorTimeout must keep the library's values.
                Return CType(LastStatusGetProperty.Invoke(_mbSession, New Object() {}), VisaStatusCode)

            End Get
        End Property

        Public Property SynchronizeCallbacks() As Boolean _
            Implements IMBSession.SynchronizeCallbacks
            Get
                Return CBool(SynchronizeCallbacksGetProperty.Invoke(_mbSession, New Object() {}))

            End Get
            Set(value As Boolean)
                SynchronizeCallbacksSetProperty.Invoke(_mbSession, New Object() {value})
            End Set
        End Property


#End Region


#Region "IMBSession.methods"

        ''' <summary>
        ''' Reflection wraps exceptions raised inside the library in TargetInvocationException, so
        ''' the filter inspects InnerException; only a library VisaException with the timeout code
        ''' becomes InstrumentTimeoutException, everything else becomes a general
        ''' InstrumentException.
        ''' </summary>
        Public Function Query(ByVal dataToWrite() As Byte) As Byte() Implements IMBSession.Query

            Try
                Return CType(QueryMethod_Byte.Invoke(_mbSession, New Object() {dataToWrite}), Byte())
            Catch ex As Reflection.TargetInvocationException When _
                        isAVisaTimeoutException(ex.InnerException)
                ' The wrapper, not the inner VisaException, is passed on as the cause.
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when querying (byte) " & _
                                               _resourceName & ".", ex)
            End Try

        End Function

        Public Function Query(ByVal dataToWrite As String) As String Implements IMBSession.Query

            Try
                Return CStr(QueryMethod_String.Invoke(_mbSession, New Object() {dataToWrite}))
            Catch ex As Reflection.TargetInvocationException When _
                        isAVisaTimeoutException(ex.InnerException)
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when querying (string) " & _
                                              _resourceName & ".", ex)
            End Try

        End Function

        ''' <summary>
        ''' No timeout filter here, so a library timeout during Clear arrives as a general
        ''' InstrumentException; Write, SetAttributeInt32 and the event methods behave the same way.
        ''' </summary>
        Public Sub [Clear]() Implements IMBSession.Clear

            Try
                ClearMethod.Invoke(_mbSession, New Object() {})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception when clearing " & _
                                              _resourceName & ".", ex)
            End Try

        End Sub

        Public Sub SetAttributeInt32(ByVal attribute As AttributeType, ByVal attributeValue As Integer) _
            Implements IMBSession.SetAttributeInt32

            Try
                ' Enum.ToObject maps AttributeType to the library enum by numeric value, so both
                ' enums must agree on the number of each attribute used.
                SetAttributeInt32Method.Invoke(_mbSession, New Object() {[Enum].ToObject(AttributeTypeType, attribute), attributeValue})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when setting session attribute " & _
                                                attribute.ToString & " to " & attributeValue.ToString & ".", ex)
            End Try

        End Sub

        Public Function GetAttributeInt32(ByVal attribute As AttributeType) As Integer _
             Implements IMBSession.GetAttributeInt32

            Try
                Return CInt(GetAttributeInt32Method.Invoke(_mbSession, New Object() {[Enum].ToObject(AttributeTypeType, attribute)}))
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when getting session attribute " & _
                                                attribute.ToString & ".", ex)
            End Try

        End Function

        Public Function ReadByteArray() As Byte() Implements IMBSession.ReadByteArray

            Try
                Return CType(ReadByteArrayMethod.Invoke(_mbSession, New Object() {}), Byte())
            Catch ex As Reflection.TargetInvocationException When _
                 isAVisaTimeoutException(ex.InnerException)
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when reading byte array from " & _
                                              _resourceName & ".", ex)
            End Try

        End Function

        Public Function ReadByteArray(ByVal countToRead As Integer) As Byte() _
            Implements IMBSession.ReadByteArray

            Try
                Return CType(ReadByteArrayMethod_Integer.Invoke(_mbSession, _
                                 New Object() {countToRead}), Byte())
            Catch ex As Reflection.TargetInvocationException When _
                 isAVisaTimeoutException(ex.InnerException)
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when reading " & _
                                                countToRead.ToString & " bytes from " & _
                                                _resourceName & ".", ex)
            End Try

        End Function

        Public Function ReadString() As String Implements IMBSession.ReadString

            Try
                Return CStr(ReadStringMethod.Invoke(_mbSession, New Object() {}))
            Catch ex As Reflection.TargetInvocationException When _
                 isAVisaTimeoutException(ex.InnerException)
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when reading string from " & _
                                              _resourceName & ".", ex)
            End Try

        End Function

        Public Sub Write(ByVal data As String) Implements IMBSession.Write

            Try
                WriteStringMethod.Invoke(_mbSession, New Object() {data})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when writing string to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        Public Sub Write(ByVal data() As Byte) Implements IMBSession.Write

            Try
                WriteByteArrayMethod.Invoke(_mbSession, New Object() {data})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when writing byte array to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub


        Public Function BeginWrite(ByVal buffer() As Byte, ByVal offset As Integer, _
                                   ByVal count As Integer) As IAsyncResult Implements IMBSession.BeginWrite

            Try
                Return CType(BeginWriteMethod.Invoke(_mbSession, New Object() {buffer, offset, count}), IAsyncResult)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when beginning to write a byte array to " & _
                                            _resourceName & ".", ex)
            End Try

        End Function

        Public Sub EndWrite(ByVal asyncResult As IAsyncResult) Implements IMBSession.EndWrite

            Try
                EndWriteMethod.Invoke(_mbSession, New Object() {asyncResult})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when ending writing a string to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        Public Sub EnableEvent(ByVal eventToEnable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) _
                                Implements IMBSession.EnableEvent

            Dim eventTypeValue As Object = Nothing
            Dim mechanismValue As Object = Nothing
            Try
                ' Conversion is by member name, not number: the local name is parsed into the
                ' library enum, so every MessageBasedSessionEventType and EventMechanism name used
                ' must exist there, otherwise Parse throws and is wrapped below.
                eventTypeValue = [Enum].Parse(MessageBasedSessionEventTypeType, CStr(eventToEnable.ToString))
                mechanismValue = [Enum].Parse(EventMechanismType, CStr(mechanism.ToString))
                ' OK, now we can access the VisaMBSession with queue support
                EnableEventMethod.Invoke(_mbSession, New Object() {eventTypeValue, mechanismValue})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when enabling an event for " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        Public Sub DisableEvent(ByVal eventToDisable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) _
                                Implements IMBSession.DisableEvent

            Dim eventTypeValue As Object = Nothing
            Dim mechanismValue As Object = Nothing
            Try
                eventTypeValue = [Enum].Parse(MessageBasedSessionEventTypeType, CStr(eventToDisable.ToString))
                mechanismValue = [Enum].Parse(EventMechanismType, CStr(mechanism.ToString))
                DisableEventMethod.Invoke(_mbSession, New Object() {eventTypeValue, mechanismValue})
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when disabling an event for " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        Public Function ReadStatusByte() As StatusByteFlags Implements IMBSession.ReadStatusByte

            Try
                ' The boxed library status byte is converted to StatusByteFlags by value.
                Return CType(ReadStatusByteMethod.Invoke(_mbSession, New Object() {}), StatusByteFlags)
            Catch ex As Reflection.TargetInvocationException When _
                 isAVisaTimeoutException(ex.InnerException)
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                Throw New InstrumentException("Unexpected exception detected when reading status byte.", ex)
            End Try

        End Function

#End Region


#Region "EventHandler"
        ''' <summary>
        ''' Uses the nested VisaMBSessionEventHandler delegate declared below; the outer class is
        ''' its subscriber.
        ''' </summary>
        Public Event VisaServiceRequest As VisaMBSessionEventHandler

        Private Sub OnVisaSRQReceived(ByVal sender As Object, e As MessageBasedSessionEventArgs)
            RaiseEvent VisaServiceRequest(sender, e)
        End Sub

        ''' <summary>
        ''' Target of the reflected delegate; e is typed Object because the library's event-args
        ''' type is not referenced. It reads EventType through reflection, converts the value's name
        ''' into the local enum and re-raises through VisaServiceRequest, wrapping and rethrowing
        ''' any failure, including one from a subscriber, into the library's event dispatch.
        ''' </summary>
        Private Sub NIVisaServiceRequestHandler(ByVal sender As Object, ByVal e As Object)
            Dim sessionEventArgs As MessageBasedSessionEventArgs
            Dim et As MessageBasedSessionEventType
            Dim ex As Exception
            If sender Is Nothing Then Throw New InstrumentException("Service Request handler ""sender"" argument is null.")

            Try
                ' ToString on the boxed library enum gives its member name, such as
                ' ServiceRequest, which Enum.Parse below looks up in MessageBasedSessionEventType.
                Dim nam As String = e.GetType().GetProperty("EventType").GetGetMethod().Invoke(e, New Object() {}).ToString
                et = [Enum].Parse(GetType(MessageBasedSessionEventType), nam)
                sessionEventArgs = New MessageBasedSessionEventArgs(et)
                OnVisaSRQReceived(sender, sessionEventArgs)
            Catch ex
                Throw New InstrumentException("Service Request handler error.", ex)
            End Try
        End Sub

#End Region


        Public Delegate Sub VisaMBSessionEventHandler(ByVal sender As Object, ByVal e As MessageBasedSessionEventArgs)

#Region "Subroutines"

        ''' <summary>
        ''' Recognises a library timeout without a compile-time reference by matching the
        ''' exception's full type name and then comparing the reflected ErrorCode with ErrorTimeout
        ''' late-bound. AndAlso matters: the ErrorCode getter is only invoked on an exception of the
        ''' right type. Nothing, another type or another code gives False.
        ''' </summary>
        Private Function isAVisaTimeoutException(ByVal ex As Exception) As Boolean
            If ex IsNot Nothing AndAlso _
               ex.GetType().FullName = "NationalInstruments.VisaNS.VisaException" AndAlso _
               ErrorCodeGetProperty.Invoke(ex, New Object() {}) = VisaStatusCode.ErrorTimeout Then
                Return True
            End If
            Return False
        End Function

#End Region


    End Class

#End Region  'VisaMBSession

#Region "Sockets Message Based Session"

    ''' <summary>
    ''' Emulates a VISA message session over TcpClient. Port 9003 switches to an SslStream that
    ''' authenticates on the first Write; every other port uses the NetworkStream directly. Plain
    ''' reads poll DataAvailable and stop on the termination byte, the byte count, or a 10 ms quiet
    ''' gap when end suppression is off, and throw once Timeout has passed.
    ''' </summary>
    Private Class SocketsMBSession
        Implements IMBSession

        Private _resourceName As String = ""
        Private _hostName As String = ""
        Private _interfaceType As InstrumentObject.HWInterfaceType
        Private _tcpClient As TcpClient
        Private _stream As NetworkStream
        Private _sslstream As SslStream
        Private _IsSslStream As Boolean = False
        Private _lastVisaStatus As VisaStatusCode
        ''' <summary>
        ''' Only the value before construction; New replaces it with DEFAULT_BUFFER_SIZE.
        ''' </summary>
        Private _defaultBufferSize As Integer = 16384
        ''' <summary>
        ''' Deadline for a whole ReadByteArray call, measured from the call's start, and the
        ''' SslStream ReadTimeout for ReadSslStream.
        ''' </summary>
        Private _timeout As TimeSpan
        Private _termCharEnabled As Boolean = False
        ''' <summary>
        ''' Line feed by default; compared only while _termCharEnabled is True.
        ''' </summary>
        Private _termChar As Byte = &HA
        ''' <summary>
        ''' Starts True; RendalorMessageBasedSession sets it to 0 right after construction.
        ''' </summary>
        Private _suppressEndEn As Boolean = True

        ''' <summary>
        ''' The TcpClient constructor resolves the host and connects synchronously; a refused or
        ''' unreachable host throws and is wrapped below.
        ''' </summary>
        Public Sub New(ByVal ipaddr As String, ByVal port As Integer)
            _resourceName = ipaddr & " port: " & port.ToString
            _hostName = ipaddr
            _interfaceType = InstrumentObject.HWInterfaceType.TcpipSocket
            Try
                _tcpClient = New TcpClient(ipaddr, port)
                ' Port 9003 is the only one given TLS; the False argument makes closing the
                ' SslStream also close the network stream. The handshake is deferred to the first
                ' Write.
                If port = 9003 Then
                    _sslstream = New SslStream(_tcpClient.GetStream, False, New RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate), Nothing)
                    _IsSslStream = True
                Else
                    _stream = _tcpClient.GetStream()
                End If
                _lastVisaStatus = VisaStatusCode.Success
                _defaultBufferSize = DEFAULT_BUFFER_SIZE
                _timeout = TimeSpan.FromMilliseconds(TIME_OUT)
            Catch ex As Exception
                Throw New InstrumentException("Could not create a Socket communication session for " & _
                                               _resourceName & ".", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Each part is closed, disposed and cleared at most once, so a second Dispose does
        ''' nothing; New sets only one of _sslstream and _stream.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose

            If _sslstream IsNot Nothing Then
                _sslstream.Close()
                _sslstream.Dispose()
                _sslstream = Nothing
            End If

            If _stream IsNot Nothing Then
                _stream.Close()
                _stream.Dispose()
                _stream = Nothing
            End If

            If _tcpClient IsNot Nothing Then
                _tcpClient.Close()
                _tcpClient = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Callback the SslStream runs during AuthenticateAsClient; it accepts the server
        ''' certificate only when the policy checks report no errors at all, so a name mismatch or
        ''' untrusted chain makes the handshake in Write fail.
        ''' </summary>
        Public Function ValidateServerCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean

            Dim isValid As Boolean = False

            Try

                isValid = (sslPolicyErrors = SslPolicyErrors.None)

            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when ValidateServerCertificate", ex)
            Finally
            End Try

            Return isValid

        End Function

        ''' <summary>
        ''' Reads decrypted chunks into a 2049-byte buffer (0 To 2048), decodes each chunk as UTF-8
        ''' and appends it, and stops on a zero-length read, when the text so far contains
        ''' "&lt;EOF&gt;", or when the chunk's last character is a carriage return. The marker and
        ''' the carriage return stay in the result; for example a chunk "1.23" followed by CR ends
        ''' the read and returns both.
        ''' </summary>
        Public Function ReadSslStream() As String

            Dim tmpbuffer As Object = New Byte(0 To 2048) {}
            Dim rcvSize As Integer
            Dim rstr As Object = New System.Text.StringBuilder

            _sslstream.ReadTimeout = CInt(_timeout.TotalMilliseconds)
            Do
                ' Read returns as soon as any decrypted data is available, so one reply may take
                ' several passes; a pass that waits longer than ReadTimeout ends in an exception
                ' from the stream.
                rcvSize = _sslstream.Read(tmpbuffer, 0, tmpbuffer.Length)
                If rcvSize = 0 Then Exit Do
                Dim l As Integer, z As Object
                Dim utf As Decoder = System.Text.Encoding.UTF8.GetDecoder()
                z = New Char(0 To utf.GetCharCount(tmpbuffer, 0, rcvSize) - 1) {}
                utf.GetChars(tmpbuffer, 0, rcvSize, z, 0)
                rstr.Append(z)
                l = Len(z) - 1
                If rstr.ToString.IndexOf("<EOF>") <> -1 Then Exit Do
                If rstr.ToString.Contains("<EOF>") Then Exit Do
                ' Only the chunk's final character is tested, so a carriage return inside a chunk
                ' does not end the read.
                If z(l).ToString.Contains(Chr(13)) Then Exit Do
            Loop While rcvSize <> 0

            Return rstr.ToString

        End Function

#Region "ITcpsession properties"

        Public Property TerminationCharacterEnabled() As Boolean _
            Implements IMBSession.TerminationCharacterEnabled
            Get
                Return _termCharEnabled
            End Get
            Set(value As Boolean)
                _termCharEnabled = value
            End Set
        End Property

        Public Property TerminationCharacter() As Byte Implements IMBSession.TerminationCharacter
            Get
                Return _termChar
            End Get
            Set(value As Byte)
                _termChar = value
            End Set
        End Property

        ''' <summary>
        ''' The getter converts the Double TotalMilliseconds to Integer implicitly, rounding any
        ''' fraction.
        ''' </summary>
        Public Property Timeout() As Integer Implements IMBSession.Timeout
            Get
                Return _timeout.TotalMilliseconds
            End Get
            Set(value As Integer)
                _timeout = TimeSpan.FromMilliseconds(value)
            End Set
        End Property

        Public ReadOnly Property ResourceLockState() As AccessModes _
            Implements IMBSession.ResourceLockState
            Get
                Return AccessModes.NoLock
            End Get
        End Property

        Public Property SendEndEnabled() As Boolean _
          Implements IMBSession.SendEndEnabled
            Get
                Throw New InstrumentException("Unsupported method: " & _
                                                 System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Get
            Set(value As Boolean)
                Throw New InstrumentException("Unsupported method: " & _
                                                 System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Set
        End Property

        Public Property DefaultBufferSize() As Integer _
            Implements IMBSession.DefaultBufferSize
            Get
                Return _defaultBufferSize
            End Get
            Set(value As Integer)
                _defaultBufferSize = value
            End Set
        End Property

        Public Property IOProtocol() As IOProtocol _
            Implements IMBSession.IOProtocol
            Get
                Return Global.Rendalor.Instrument.IOProtocol.Normal
            End Get
            Set(value As IOProtocol)
                Throw New InstrumentException("Unsupported method: " & _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Set
        End Property

        Public ReadOnly Property LastStatus() As VisaStatusCode Implements IMBSession.LastStatus
            Get
                Return _lastVisaStatus
            End Get
        End Property

        Public Property SynchronizeCallbacks() As Boolean Implements IMBSession.SynchronizeCallbacks
            Get
                Return False
            End Get
            Set(value As Boolean)
                Throw New InstrumentException("Unsupported method: " & _
                                                System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Set
        End Property

#End Region

#Region "public Read and Write Methods"

        ''' <summary>
        ''' Write then ReadByteArray(), so the reply comes through ReadSslStream or the plain-stream
        ''' reader depending on the port. InstrumentException instances from either step are
        ''' rethrown as is.
        ''' </summary>
        Public Function Query(ByVal dataToWrite() As Byte) As Byte() Implements IMBSession.Query

            Try
                Write(dataToWrite)
                Return ReadByteArray()
            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when querying (byte) " & _
                                               _resourceName & ".", ex)
            End Try

        End Function

        Public Function Query(ByVal dataToWrite As String) As String Implements IMBSession.Query

            Try
                Dim result As String
                ' Encoding.ASCII replaces every non-ASCII character with '?' before sending; the
                ' reply is decoded the same way.
                Dim b() As Byte = Encoding.ASCII.GetBytes(dataToWrite)
                result = Encoding.ASCII.GetString(Query(b))
                Return result
            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when querying (string) " & _
                                              _resourceName & ".", ex)
            End Try

        End Function


        ''' <summary>
        ''' Polls the plain NetworkStream. With the termination byte enabled it reads one byte at a
        ''' time so it can stop right after that byte; otherwise it reads as much as fits. When
        ''' nothing is waiting and some bytes are held, it waits a quiet gap unless end suppression
        ''' is on, and treats silence as the end. The result is trimmed to the bytes received.
        ''' </summary>
        Public Function ReadByteArray(ByVal countToRead As Integer) As Byte() Implements IMBSession.ReadByteArray

            Dim tmpBuffer() As Byte

            Try
                tmpBuffer = New Byte((countToRead) - 1) {} ' explicitly instantiate to avoid error CA9908
                Dim numBytesRead As Integer
                Dim bufferPos As Integer
                ' The deadline is not extended when bytes arrive, so a reply still streaming after
                ' Timeout ms raises a timeout even though data keeps coming.
                Dim start As Date = Date.Now

                numBytesRead = 0
                bufferPos = 0

                'read byte-by-byte until termchar is encountered
                'or maxcount bytes is reached

                While True
                    ' DataAvailable never blocks, so the loop spins while waiting; every pass ends
                    ' with the deadline check at the bottom.
                    If _stream.DataAvailable Then
                        If (_termCharEnabled) Then
                            numBytesRead = _stream.Read(tmpBuffer, bufferPos, 1)
                            bufferPos += numBytesRead
                            If numBytesRead > 0 Then
                                ' The termination byte stays in the result, and the status becomes
                                ' SuccessTerminationCharacterRead.
                                If tmpBuffer(bufferPos - 1) = _termChar Then
                                    _lastVisaStatus = VisaStatusCode.SuccessTerminationCharacterRead
                                    Exit While
                                End If
                            End If
                        Else
                            numBytesRead = _stream.Read(tmpBuffer, bufferPos, tmpBuffer.Length - bufferPos)
                            bufferPos += numBytesRead
                        End If


                        ' A full buffer ends the read with SuccessMaxCountRead even if more bytes
                        ' are waiting; they remain for the next read.
                        If bufferPos = tmpBuffer.Length Then
                            _lastVisaStatus = VisaStatusCode.SuccessMaxCountRead
                            Exit While
                        End If
                    Else

                        ' Quiet-gap end detection, used only when suppression is off and at least
                        ' one byte is held. Example: with Timeout 2000 ms a device sends 12 bytes
                        ' and stops; the first pass reads the 12, the next finds nothing waiting,
                        ' waits the gap and returns those 12 bytes with Success. With no bytes
                        ' yet, only the overall deadline applies.
                        If Not _suppressEndEn AndAlso bufferPos > 0 Then
                            ' TimeSpan(Long) counts 100-nanosecond ticks, so 100000 ticks is 10
                            ' ms.
                            Dim timeoutDuration As New TimeSpan(100000)
                            Dim timeoutExpiredBool As Boolean = False
                            Dim start_ReadByte As Date = Date.Now

                            While Not _stream.DataAvailable
                                If Date.Now - start_ReadByte >= timeoutDuration Then
                                    timeoutExpiredBool = True
                                    Exit While
                                End If
                            End While

                            ' If data arrived within the gap, the outer loop goes on reading it
                            ' instead of stopping.
                            If timeoutExpiredBool Then
                                _lastVisaStatus = VisaStatusCode.Success
                                Exit While

                            End If

                        End If
                    End If

                    ' Checked on every pass, including right after a quiet gap that saw new data;
                    ' reaching the deadline discards any partial data.
                    If Date.Now - start >= _timeout Then
                        _lastVisaStatus = VisaStatusCode.ErrorTimeout
                        Throw New InstrumentTimeoutException()
                    End If
                End While

                'resize array to actual number of bytes read
                If bufferPos < tmpBuffer.Length Then
                    ' ReDim Preserve to bufferPos - 1 keeps the first bufferPos bytes; skipped
                    ' when the buffer was filled exactly.
                    ReDim Preserve tmpBuffer(bufferPos - 1)
                End If

                'Return recieved response as byte array
                Return tmpBuffer

            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when reading byte array from " & _
                                               _resourceName & ".", ex)
            End Try

        End Function

        ''' <summary>
        ''' SSL connections read until ReadSslStream stops and re-encode the text as ASCII bytes, so
        ''' non-ASCII characters become '?'; plain connections read up to DefaultBufferSize bytes.
        ''' </summary>
        Public Function ReadByteArray() As Byte() Implements IMBSession.ReadByteArray

            Dim ret As String = String.Empty
            If _IsSslStream Then
                ret = ReadSslStream()
                Dim b As Byte() = Encoding.ASCII.GetBytes(ret)
                Return b
            Else
                Return ReadByteArray(_defaultBufferSize)
            End If

        End Function

        ''' <summary>
        ''' Discards whatever the plain stream already holds, in chunks of DEFAULT_BUFFER_SIZE,
        ''' without waiting for more; on SSL connections nothing is read, and the status is Success
        ''' either way.
        ''' </summary>
        Public Sub [Clear]() Implements IMBSession.Clear

            Dim b(0 To DEFAULT_BUFFER_SIZE - 1) As Byte

            While Not _IsSslStream AndAlso _stream.DataAvailable
                _stream.Read(b, 0, b.Length)
            End While

            ' report the status of the read back to the user
            _lastVisaStatus = VisaStatusCode.Success
        End Sub

        ''' <summary>
        ''' Only SuppresEndEn is implemented: 1 turns the quiet-gap end detection off, 0 turns it
        ''' on; other values or attributes throw with the matching status.
        ''' </summary>
        Public Sub SetAttributeInt32(ByVal attribute As AttributeType, ByVal attributeValue As Integer) _
            Implements IMBSession.SetAttributeInt32

            Try
                ' Set to Success first and overwritten on each failure path just before throwing.
                _lastVisaStatus = VisaStatusCode.Success
                If attribute = AttributeType.SuppresEndEn Then
                    If attributeValue = 1 Then
                        _suppressEndEn = True
                    ElseIf attributeValue = 0 Then
                        _suppressEndEn = False
                    Else
                        _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttributeState
                        Throw New InstrumentException("Unsupported session attribute value " & _
                                                           attributeValue.ToString & " of SuppressEndEn.")
                    End If
                Else
                    _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttribute
                    Throw New InstrumentException("Unsupported session attribute " & _
                                                   attribute.ToString & " was detected.")
                End If

            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when setting session attribute " & _
                                               attribute.ToString & ".", ex)

            End Try

        End Sub

        ''' <summary>
        ''' An unsupported attribute throws ArgumentException, which the general Catch wraps, so
        ''' LastStatus ends as ErrorSystemError rather than ErrorNonsupportedAttribute.
        ''' </summary>
        Public Function GetAttributeInt32(ByVal attribute As AttributeType) As Integer _
             Implements IMBSession.GetAttributeInt32

            Try
                If attribute = AttributeType.SuppresEndEn Then
                    _lastVisaStatus = VisaStatusCode.Success
                    ' Returns 1 when suppression is on and 0 when off, the values that
                    ' SetAttributeInt32 accepts.
                    Return If(_suppressEndEn, 1, 0)
                Else
                    _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttribute
                    Throw New ArgumentException("Unsupported session attribute " & _
                                                attribute.ToString & " was detected.")

                End If

            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when getting session attribute " & _
                                               attribute.ToString & ".", ex)


            End Try

        End Function

        ''' <summary>
        ''' ASCII-encodes and calls the byte overload; an InstrumentException from there is wrapped
        ''' once more, since this Catch takes every Exception.
        ''' </summary>
        Public Sub Write(ByVal data As String) Implements IMBSession.Write

            Try
                Dim m() As Byte = System.Text.Encoding.ASCII.GetBytes(data)
                Write(m)
                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when writing string to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        ''' <summary>
        ''' The first Write on an SSL connection runs the client handshake against the host name
        ''' given to New; later writes skip it once IsAuthenticated is True. Nothing is appended, so
        ''' commands must carry their own terminator.
        ''' </summary>
        Public Sub Write(ByVal data() As Byte) Implements IMBSession.Write

            Try
                If _IsSslStream Then
                    If Not _sslstream.IsAuthenticated Then
                        _sslstream.AuthenticateAsClient(_hostName)
                    End If
                    _sslstream.Write(data)
                Else
                    _stream.Write(data, 0, data.Length)
                End If
                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when writing byte array to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Decodes ReadByteArray() as ASCII, SSL or plain; InstrumentException instances are
        ''' rethrown as is.
        ''' </summary>
        Public Function ReadString() As String Implements IMBSession.ReadString

            Try

                Return Encoding.ASCII.GetString(ReadByteArray())

            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when reading string from " & _
                                              _resourceName & ".", ex)
            End Try

        End Function

#End Region

#Region "Public Async write Methods"

        ''' <summary>
        ''' Asynchronous writes are not emulated; the call sets ErrorSystemError and throws.
        ''' </summary>
        Public Function BeginWrite(ByVal buffer() As Byte, ByVal offset As Integer, _
                                   ByVal count As Integer) As IAsyncResult Implements IMBSession.BeginWrite

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method: " & _
                                            System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Function

        Public Sub EndWrite(ByVal asyncResult As IAsyncResult) Implements IMBSession.EndWrite

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method: " & _
                                            System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Sub

#End Region

        ''' <summary>
        ''' Events are not emulated for sockets, and the outer class wires ServiceRequest only for
        ''' VISA, so no service request reaches callers from this back end.
        ''' </summary>
        Public Sub EnableEvent(ByVal eventToEnable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) Implements IMBSession.EnableEvent

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method: " & _
                                            System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Sub

        Public Sub DisableEvent(ByVal eventToDisable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) Implements IMBSession.DisableEvent

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method: " & _
                                            System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Sub

        Public Function ReadStatusByte() As StatusByteFlags Implements IMBSession.ReadStatusByte

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Function

    End Class

#End Region  'SocketsMBSession

#Region "Serial Port Message Based Session"

    ''' <summary>
    ''' Emulates a VISA message session over System.IO.Ports.SerialPort with fixed line settings.
    ''' New applies defaults through this class's own properties before opening the port. Reads go
    ''' byte by byte until the termination byte or the count, unless termination is off and end
    ''' suppression is on, when one bulk Read is used. Most members record their outcome in
    ''' _lastVisaStatus.
    ''' </summary>
    Private Class SerialPortMBSession
        Implements IMBSession

        Private _resourceName As String
        Private _interfaceType As InstrumentObject.HWInterfaceType
        Private _serialPort As Ports.SerialPort
        Private _portName As String
        Private _baudRate As Integer
        Private _dataBits As Integer
        Private _parity As Parity
        Private _stopBits As StopBits
        Private _lastVisaStatus As VisaStatusCode
        Private _defaultBufferSize As Integer
        Private _termCharEnabled As Boolean
        ''' <summary>
        ''' Together with _termCharEnabled this selects the read mode in ReadByteArray.
        ''' </summary>
        Private _suppresEndEn As Boolean
        Private _sendEndEn As Boolean

        Public Sub New(ByVal portName As String)
            _resourceName = portName
            _interfaceType = InstrumentObject.HWInterfaceType.Serial
            Try
                _portName = portName
                _baudRate = 9600
                _dataBits = 8
                _parity = Parity.None
                _stopBits = StopBits.One
                ' Constructing SerialPort does not open it; the settings below are applied to the
                ' closed port first.
                _serialPort = New Ports.SerialPort(_portName, _baudRate, _parity, _dataBits, _stopBits)

                DefaultBufferSize = 4096        '4K
                ' Goes through the Timeout property, so both ReadTimeout and WriteTimeout become
                ' 2000 ms.
                Timeout = TIME_OUT              '2 seconds
                ' Stored as the port's NewLine; with SuppresEndEn at 0 the byte-by-byte read stops
                ' on this line feed even though TerminationCharacterEnabled is False.
                TerminationCharacter = &HA      'Linefeed
                TerminationCharacterEnabled = False
                ' Only changes a field, so it works before Open; the status it sets is overwritten
                ' by the Success below.
                SetAttributeInt32(AttributeType.SuppresEndEn, 0) 'disable suppress END
                SendEndEnabled = True

                ' Open throws when the port is missing or already in use, which the Catch reports
                ' as a failed session; the two discards drop anything left in the driver buffers.
                _serialPort.Open()
                _serialPort.DiscardInBuffer()
                _serialPort.DiscardOutBuffer()

                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Could not create a Serial Port communication session for " & _
                                               _resourceName & ".", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Close releases the port; clearing the field makes a second Dispose do nothing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _serialPort IsNot Nothing Then
                _serialPort.Close()
                _serialPort = Nothing
            End If
        End Sub

#Region "IMBSession.properties"

        Public Property TerminationCharacterEnabled() As Boolean _
            Implements IMBSession.TerminationCharacterEnabled
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return _termCharEnabled
            End Get
            Set(value As Boolean)
                _termCharEnabled = value
                _lastVisaStatus = VisaStatusCode.Success
            End Set
        End Property

        Public Property TerminationCharacter() As Byte Implements IMBSession.TerminationCharacter
            Get
                Try
                    _lastVisaStatus = VisaStatusCode.Success
                    ' Returns the first ASCII byte of NewLine; the setter keeps NewLine one
                    ' character long, so this is the byte last set.
                    Return System.Text.Encoding.ASCII.GetBytes(_serialPort.NewLine)(0)
                Catch ex As Exception
                    _lastVisaStatus = VisaStatusCode.ErrorSystemError
                    Throw New InstrumentException("Unexpected exception occured for " & _
                                                    _resourceName & ": " & _
                                                    System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
                End Try
            End Get
            Set(value As Byte)
                Try
                    ' A single byte decodes to a one-character string, which becomes the NewLine
                    ' the getter reads back.
                    _serialPort.NewLine = System.Text.Encoding.ASCII.GetString(New Byte() {value})
                    _lastVisaStatus = VisaStatusCode.Success
                Catch ex As Exception
                    _lastVisaStatus = VisaStatusCode.ErrorSystemError
                    Throw New InstrumentException("Unexpected exception occured for " & _
                                                   _resourceName & ": " & _
                                                   System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
                End Try
            End Set
        End Property

        Public Property Timeout() As Integer Implements IMBSession.Timeout
            Get
                Try
                    _lastVisaStatus = VisaStatusCode.Success
                    Return _serialPort.ReadTimeout
                Catch ex As Exception
                    _lastVisaStatus = VisaStatusCode.ErrorSystemError
                    Throw New InstrumentException("Unexpected exception occured for " & _
                                                   _resourceName & ": " & _
                                                   System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
                End Try
            End Get
            Set(value As Integer)
                Try
                    ' One value drives both directions, so a write blocked longer than this also
                    ' times out.
                    _serialPort.ReadTimeout = value
                    _serialPort.WriteTimeout = value
                    _lastVisaStatus = VisaStatusCode.Success
                Catch ex As Exception
                    _lastVisaStatus = VisaStatusCode.ErrorSystemError
                    Throw New InstrumentException("Unexpected exception occured for " & _
                                                   _resourceName & ": " & _
                                                   System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
                End Try
            End Set
        End Property

        Public ReadOnly Property ResourceLockState() As AccessModes _
            Implements IMBSession.ResourceLockState
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return AccessModes.NoLock
            End Get
        End Property

        Public Property SendEndEnabled() As Boolean _
          Implements IMBSession.SendEndEnabled
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return _sendEndEn
            End Get
            Set(value As Boolean)
                _sendEndEn = value
                _lastVisaStatus = VisaStatusCode.Success
            End Set
        End Property

        Public Property DefaultBufferSize() As Integer _
            Implements IMBSession.DefaultBufferSize
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return _defaultBufferSize
            End Get
            Set(value As Integer)
                _defaultBufferSize = value
                _lastVisaStatus = VisaStatusCode.Success
            End Set
        End Property

        Public Property IOProtocol() As IOProtocol _
            Implements IMBSession.IOProtocol
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return Global.Rendalor.Instrument.IOProtocol.Normal
            End Get
            Set(value As IOProtocol)
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Set
        End Property

        Public ReadOnly Property LastStatus() As VisaStatusCode _
            Implements IMBSession.LastStatus
            Get
                Return _lastVisaStatus
            End Get
        End Property

        Public Property SynchronizeCallbacks() As Boolean _
            Implements IMBSession.SynchronizeCallbacks
            Get
                _lastVisaStatus = VisaStatusCode.Success
                Return False
            End Get
            Set(value As Boolean)
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name)
            End Set
        End Property

#End Region


#Region "IMBSession.methods"

        ''' <summary>
        ''' Only the string Query is available on serial; the byte overload always throws.
        ''' </summary>
        Public Function Query(ByVal dataToWrite() As Byte) As Byte() Implements IMBSession.Query
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Function

        ''' <summary>
        ''' Plain Write then ReadString with no clearing between, so unread bytes from an earlier
        ''' reply are returned first.
        ''' </summary>
        Public Function Query(ByVal dataToWrite As String) As String Implements IMBSession.Query
            Write(dataToWrite)
            Return ReadString()
        End Function

        ''' <summary>
        ''' Byte-by-byte mode runs when termination is enabled or end suppression is off, the
        ''' default after New: each ReadByte waits up to Timeout, and the loop stops at the
        ''' termination byte, which is kept, or at countToRead. Otherwise one Read returns what is
        ''' buffered, up to countToRead. A timeout in either mode becomes
        ''' InstrumentTimeoutException.
        ''' </summary>
        Public Function ReadByteArray(ByVal countToRead As Integer) As Byte() Implements IMBSession.ReadByteArray

            Dim tmpBuffer() As Byte

            Try
                ' Rejected before allocating; the ArgumentOutOfRangeException is wrapped by the
                ' general Catch below.
                If countToRead <= 0 Then
                    Throw New ArgumentOutOfRangeException("countToRead", "Number of bytes to read is less than or equal to zero")
                End If

                tmpBuffer = New Byte(countToRead - 1) {}

                ' Or, not OrElse, evaluates both flags; with the defaults from New, termination
                ' off and suppression off, this branch is taken.
                If _termCharEnabled Or Not _suppresEndEn Then
                    'read byte-by-byte until termchar is encountered
                    'or maxcount bytes is reached
                    Dim bufferPos As Integer = 0
                    Do
                        bufferPos += 1
                        ' Example: countToRead 4096 and the device sends O, K, line feed; the
                        ' third byte matches TerminationCharacter, the loop exits, and the array
                        ' is trimmed to those 3 bytes.
                        tmpBuffer(bufferPos - 1) = CByte(_serialPort.ReadByte())
                        ' TerminationCharacter reads NewLine for every byte and also resets
                        ' _lastVisaStatus to Success before the branch below sets the final
                        ' status.
                        If tmpBuffer(bufferPos - 1) = TerminationCharacter Then
                            ' With suppression off a termination byte counts as a normal end
                            ' (Success); with suppression on and termination enabled it reports
                            ' SuccessTerminationCharacterRead.
                            If Not _suppresEndEn Then
                                _lastVisaStatus = VisaStatusCode.Success
                            Else
                                _lastVisaStatus = VisaStatusCode.SuccessTerminationCharacterRead
                            End If
                            Exit Do
                        End If
                        If bufferPos = countToRead Then
                            _lastVisaStatus = VisaStatusCode.SuccessMaxCountRead
                            Exit Do
                        End If
                    Loop

                    'resize array to actual number of bytes read
                    If bufferPos < countToRead Then
                        ReDim Preserve tmpBuffer(bufferPos - 1)
                    End If
                Else
                    ' SerialPort.Read returns once at least one byte is available, up to
                    ' countToRead, and throws TimeoutException if none arrives within ReadTimeout;
                    ' fewer bytes than asked is reported as Success.
                    Dim numRead As Integer = _serialPort.Read(tmpBuffer, 0, countToRead)
                    If numRead < countToRead Then
                        ReDim Preserve tmpBuffer(numRead - 1)
                        _lastVisaStatus = VisaStatusCode.Success
                    Else
                        _lastVisaStatus = VisaStatusCode.SuccessMaxCountRead
                    End If
                End If

            Catch ex As TimeoutException
                _lastVisaStatus = VisaStatusCode.ErrorTimeout
                Throw New InstrumentTimeoutException(ex)
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when reading byte array from " & _
                                               _resourceName & ".", ex)
            End Try

            Return tmpBuffer

        End Function

        ''' <summary>
        ''' Uses DefaultBufferSize, 4096 after New, as the byte limit.
        ''' </summary>
        Public Function ReadByteArray() As Byte() Implements IMBSession.ReadByteArray
            Return ReadByteArray(DefaultBufferSize)
        End Function

        ''' <summary>
        ''' Discards pending bytes in both directions without reading them.
        ''' </summary>
        Public Sub [Clear]() Implements IMBSession.Clear
            Try
                _serialPort.DiscardInBuffer()
                _serialPort.DiscardOutBuffer()
                _lastVisaStatus = VisaStatusCode.Success
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured for " & _
                                              _resourceName & ": " & _
                                              System.Reflection.MethodBase.GetCurrentMethod.Name, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same contract as the socket version, SuppresEndEn with 1 or 0 only; here 0 forces
        ''' byte-by-byte reads and 1 allows bulk reads while termination is off.
        ''' </summary>
        Public Sub SetAttributeInt32(ByVal attribute As AttributeType, ByVal attributeValue As Integer) _
            Implements IMBSession.SetAttributeInt32

            Try
                If attribute = AttributeType.SuppresEndEn Then
                    If attributeValue = 1 Then
                        _suppresEndEn = True
                    ElseIf attributeValue = 0 Then
                        _suppresEndEn = False
                    Else
                        _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttributeState
                        Throw New InstrumentException("Unsupported session attribute value " & _
                                                           attributeValue.ToString & " of SuppressEndEn.")
                    End If
                Else
                    _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttribute
                    Throw New InstrumentException("Unsupported session attribute " & _
                                                   attribute.ToString & " was detected.")
                End If
                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when setting session attribute " & _
                                               attribute.ToString & ".", ex)

            End Try

        End Sub

        Public Function GetAttributeInt32(ByVal attribute As AttributeType) As Integer _
             Implements IMBSession.GetAttributeInt32

            Try
                If attribute = AttributeType.SuppresEndEn Then
                    _lastVisaStatus = VisaStatusCode.Success
                    ' Returns 1 or 0, the values that SetAttributeInt32 accepts.
                    Return If(_suppresEndEn, 1, 0)
                Else
                    _lastVisaStatus = VisaStatusCode.ErrorNonsupportedAttribute
                    Throw New ArgumentException("Unsupported session attribute " & _
                                                attribute.ToString & " was detected.")

                End If
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when getting session attribute " & _
                                               attribute.ToString & ".", ex)
            End Try

        End Function

        ''' <summary>
        ''' SerialPort.Write(String) sends the text encoded with the port's Encoding and does not
        ''' append NewLine.
        ''' </summary>
        Public Sub Write(ByVal data As String) Implements IMBSession.Write

            Try
                _serialPort.Write(data)
                _lastVisaStatus = VisaStatusCode.Success
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when writing string to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub

        Public Sub Write(ByVal data() As Byte) Implements IMBSession.Write

            Try
                _serialPort.Write(data, 0, data.Length)
                _lastVisaStatus = VisaStatusCode.Success

            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception occured when writing string to " & _
                                               _resourceName & ".", ex)
            End Try

        End Sub


        ''' <summary>
        ''' Decodes the bytes as ASCII, including any termination byte that ended the read.
        ''' </summary>
        Public Function ReadString() As String Implements IMBSession.ReadString

            Try
                Dim tmp() As Byte = ReadByteArray()
                Return System.Text.Encoding.ASCII.GetString(tmp, 0, tmp.Length)
            Catch ex As InstrumentException
                Throw
            Catch ex As Exception
                _lastVisaStatus = VisaStatusCode.ErrorSystemError
                Throw New InstrumentException("Unexpected exception detected when reading string from " & _
                                            _resourceName & ".", ex)
            End Try

        End Function

#End Region

#Region "Public Async Write Methods"

        Public Function BeginWrite(ByVal buffer() As Byte, ByVal offset As Integer,
                                   ByVal count As Integer) As IAsyncResult Implements IMBSession.BeginWrite

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Function

        Public Sub EndWrite(ByVal asyncResult As IAsyncResult) Implements IMBSession.EndWrite

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Sub

#End Region


        ''' <summary>
        ''' Serial sessions raise no service requests; event calls set ErrorSystemError and throw.
        ''' </summary>
        Public Sub EnableEvent(ByVal eventToEnable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) Implements IMBSession.EnableEvent

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Sub

        Public Sub DisableEvent(ByVal eventToDisable As MessageBasedSessionEventType, _
                                ByVal mechanism As EventMechanism) Implements IMBSession.DisableEvent

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Sub

        Public Function ReadStatusByte() As StatusByteFlags Implements IMBSession.ReadStatusByte

            _lastVisaStatus = VisaStatusCode.ErrorSystemError
            Throw New InstrumentException("Unsupported method for " & _resourceName & ": " & _
                                          System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Function


    End Class


#End Region  'SerialPortMBSession

#Region "MessageBasedSession Interface"

    ''' <summary>
    ''' Common contract of the three back ends; _ambSession is typed as this, so the outer class
    ''' forwards without knowing the transport. Members a back end cannot emulate throw
    ''' InstrumentException instead of being left out, and Dispose comes from IDisposable.
    ''' </summary>
    Private Interface IMBSession
        Inherits IDisposable

        Property TerminationCharacterEnabled() As Boolean
        Property TerminationCharacter() As Byte
        Property Timeout() As Integer
        Property SendEndEnabled() As Boolean
        Property DefaultBufferSize() As Integer
        Property IOProtocol() As IOProtocol
        ReadOnly Property LastStatus() As VisaStatusCode
        Property SynchronizeCallbacks() As Boolean
        ReadOnly Property ResourceLockState() As AccessModes

        Function Query(ByVal dataToWrite() As Byte) As Byte()
        Function Query(ByVal dataToWrite As String) As String
        Function ReadByteArray() As Byte()
        Function ReadByteArray(ByVal countToRead As Integer) As Byte()
        Function ReadString() As String
        Function BeginWrite(ByVal buffer() As Byte, ByVal offset As Integer, _
                                  ByVal count As Integer) As IAsyncResult
        Function GetAttributeInt32(ByVal attribute As AttributeType) As Integer

        Function ReadStatusByte() As StatusByteFlags

        Sub [Clear]()
        Sub SetAttributeInt32(ByVal attribute As AttributeType, ByVal attributeValue As Integer)
        Sub Write(ByVal data As String)
        Sub Write(ByVal data() As Byte)
        Sub EndWrite(ByVal asyncResult As IAsyncResult)

        Sub EnableEvent(ByVal eventToEnable As MessageBasedSessionEventType, _
                        ByVal mechanism As EventMechanism)
        Sub DisableEvent(ByVal eventToDisable As MessageBasedSessionEventType, _
                         ByVal mechanism As EventMechanism)
    End Interface

#End Region  ' MessageBasedSession Interface

#Region "MessageBasedSession Events"
    '=========================================================
    '=== Enum Definitions taken from VISA


    Public Enum EventMechanism
        ''' <summary>
        ''' Specifies that events are to be handled through a queue.
        ''' </summary>
        Queue = 1
        ''' <summary>
        ''' Specifies that events are handled by user-specified callback functions.
        ''' </summary>
        Handler
    End Enum

    ''' <summary>
    ''' Names, not numbers, carry these values to and from the library: EnableEvent, DisableEvent
    ''' and NIVisaServiceRequestHandler convert by member name, so renaming a member breaks that
    ''' mapping.
    ''' </summary>
    Public Enum MessageBasedSessionEventType
        ''' <summary>
        ''' Represents all events previously enabled in <see cref="EnableEvent"/> 
        ''' with a <c>keyword</c> of <see cref="EventMechanism.Queue"/>.
        ''' </summary>
        AllEnabledEvents = &H3FFF7FFF
        ''' <summary>
        ''' Indicates the type of custom event.  This is used with the warp event 
        ''' and the instrument driver communication (IDC) layer.
        ''' </summary>
        Custom = -1
        ''' <summary>
        ''' The device is requesting service.
        ''' </summary>
        ServiceRequest = &H3FFF200B
    End Enum

    ''' <summary>
    ''' Immutable carrier for the event type, created by NIVisaServiceRequestHandler and passed
    ''' unchanged through both ServiceRequest relays.
    ''' </summary>
    Public Class MessageBasedSessionEventArgs
        Inherits System.EventArgs

        Private _e As MessageBasedSessionEventType

        Sub New(ByVal eventType As MessageBasedSessionEventType)
            _e = eventType
        End Sub

        Public ReadOnly Property EventType() As MessageBasedSessionEventType
            Get
                Return _e
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Signature of ServiceRequest; sender is the RendalorMessageBasedSession that raised it.
    ''' </summary>
    Public Delegate Sub MessageBasedSessionEventHandler(ByVal sender As Object, ByVal e As MessageBasedSessionEventArgs)

#End Region  'Events

End Class
