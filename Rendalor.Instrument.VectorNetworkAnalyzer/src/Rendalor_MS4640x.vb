Imports System.IO

''' <summary>
''' A driver class for MS4640x series vector network analyzers.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Rendalor_MS4640x
    Inherits InstrumentDrivers.nornelia
    Implements IVectorNetworkAnalyzer

#Region " CONST "

    ''' <summary>
    ''' IEEE 488.2 status byte bit 4, Message Available. SendQueryMAVCommand and SendQueryOPCCommand
    ''' poll for it before reading.
    ''' </summary>
    Private Const MAV_BIT As Integer = 16
    ''' <summary>
    ''' Mask for bit 0. SendWriteOPCCommand tests it against the Standard Event Status Register,
    ''' where IEEE 488.2 places Operation Complete.
    ''' </summary>
    Private Const OPC_BIT As Integer = 1

#End Region

#Region " Public Enum "

    Public Enum S2PFileFormat
        ''' <summary>
        ''' ExportS2PFile maps each member to the keyword in its comment explicitly; the member
        ''' names themselves are never sent.
        ''' </summary>
        LogMagAndPhase      ' "LOGPH"
        LinearMagAndPhase   ' "LINPH"
        RealImaginary       ' "REIM"
    End Enum

    ''' <summary>
    ''' Defines the common calibration combinations.
    ''' </summary>
    ''' <remarks>The port calibration type.</remarks>
    Public Enum PortCalibrationType
        ''' <summary>
        ''' Member names are sent verbatim as command words by SetCorrectionPortCalibrationType, so
        ''' renaming a member changes what the instrument receives.
        ''' </summary>
        FULL1   ' Full one port
        RESP1   ' Response one port
        TFRB    ' Transmission frequency response (B)
        TFRF    ' Transmission frequency response (A)
        TFRR    ' Transmission frequency response (R)
        FULL2   ' Full two port calibration
        FULL4   ' Full four port calibration
    End Enum

    Public Enum AlcInputSource
        ''' <summary>
        ''' Names go out verbatim after ':SOUR1:POW:AINP ' through SetVNALevelingSource.
        ''' </summary>
        INT
        EXT
    End Enum

#End Region

#Region " Private Fields "

    ''' <summary>
    ''' Take on value <c>True</c> if instrument session was opened. Otherwise, value is <c>False</c>.
    ''' </summary>
    ''' <remarks></remarks>
    Private sessionOpened As Boolean = False

#End Region

#Region " Shared Fields "

    ''' <summary>
    ''' Take on value to indicate the HW interface type used to communicate with device.
    ''' </summary>
    ''' <remarks></remarks>
    Private _interfaceType As InstrumentObject.HWInterfaceType

    ''' <summary>
    ''' Take on value to indicate the HW interface address used to communicate with device.
    ''' </summary>
    ''' <remarks></remarks>
    Private _address As String

    ''' <summary>
    ''' Take on value to indicate the name of the manufacturer.
    ''' </summary>
    ''' <remarks></remarks>
    Private _manufacturer As String

    ''' <summary>
    ''' Take on value to indicate the device's model number.
    ''' </summary>
    ''' <remarks></remarks>
    Private _modelNumber As String

    ''' <summary>
    ''' Take on value to indicate the device's serial number.
    ''' </summary>
    ''' <remarks></remarks>
    Private _serialNumber As String

    ''' <summary>
    ''' Take on value to indicate the device's version.
    ''' </summary>
    ''' <remarks></remarks>
    Private _version As String

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Rendalor_MS4640x">instrument driver</see> 
    ''' class which are derived from <see cref="InstrumentObject">IInstrument class object</see> with a specified
    ''' instrument handle.
    ''' </summary>
    ''' <param name="instrumentHandle">
    ''' Is an <see cref="IntPtr">integer value</see> that indicate the handle of the instrument. 
    ''' This handle must be unique for each instance of the driver class. If the instrument handle is used
    ''' for other purpose, the constructor will fail.
    ''' </param>
    ''' <exception cref="IOException">When the constructor failed to capture the 
    ''' VXI-11 link with the instrument.</exception>
    ''' <remarks></remarks>
    Public Sub New(ByVal instrumentHandle As IntPtr)
        ' Only the handle is passed on. _interfaceType stays at its default enum value and
        ' _address stays Nothing until the properties are set. The OPC and MAV helpers branch on
        ' _interfaceType, so InterfaceType must be set to GPIB for them to poll on a GPIB session
        ' opened this way.
        MyBase.New(instrumentHandle)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Rendalor_MS4640x">instrument driver</see> 
    ''' class which are derived from <see cref="InstrumentObject">IInstrument class object</see> with a specified
    ''' resource name.
    ''' </summary>
    ''' <param name="resourceName">
    ''' Is a string value to specify the resource name that assigned to the instrument. 
    ''' This driver supports "TCPIP::host address::INSTR".
    ''' </param>
    ''' <exception cref="ArgumentNullException">Thrown when the instrument resource name is empty.</exception>
    ''' <remarks></remarks>
    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName, False, False)

        ' Fills _interfaceType and _address ByRef from the resource name. This is the only place
        ' the class derives them from it.
        Call InstrumentObject.DeconstructResourceName(resourceName, _interfaceType, _address)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Get the address that was used to configure the instrument's session.
    ''' </summary>
    ''' <value>                
    ''' Take on value that specify the address of the instrument.
    ''' </value>
    ''' <remarks></remarks>
    Public Property Address() As String Implements IInstrument.Address
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            ' Within this class, _address is read only for the OpenSession error text. Changing it
            ' does not move an open session.
            _address = value
        End Set
    End Property

    ''' <summary>
    ''' Attempts to abort the current I/O operation.
    ''' </summary>
    ''' <value>
    ''' Take on value <c>True</c> if the instrument session supports cancelation. Otherwise, the property 
    ''' value must be <c>False</c>.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public Property CancelRequest() As Boolean Implements IInstrument.CancelRequest
        Get
            ' Both accessors throw. Code that reads every property of the driver, such as a
            ' property grid, must expect NotSupportedException from this and the other members
            ' that throw.
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Attempts to activate the status callback event. 
    ''' </summary>
    ''' <value>
    ''' Take on value <c>True</c> if the instrument supports the status callback event. Otherwise, the property 
    ''' value must be <c>False</c>.
    ''' </value>
    ''' <returns><c>True</c> if the status callback event is supported. Otherwise, <c>False</c>.</returns>
    ''' <remarks>The property is not supported.</remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property ErrorEventEnabled() As Boolean Implements IInstrument.ErrorEventEnabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get value indicate the device request service bit was detected.
    ''' </summary>
    ''' <value>
    ''' The property value must be <c>True</c> if the bit was set. Otherwise, <c>False</c>.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public ReadOnly Property ESBReceived() As Boolean
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's interface type.
    ''' </summary>
    ''' <value>
    ''' <para>
    ''' Take on <see cref="InstrumentObject.HWInterfaceType.GPIB">GPIB</see> value to indicate the instrument's interface type is General Purpose Interface Bus.
    ''' </para>
    ''' <para>
    ''' Take on <see cref="InstrumentObject.HWInterfaceType.LAN">LAN</see> value to indicate the instrument's interface type is Local Area Network.
    ''' </para>
    ''' </value>
    ''' <remarks></remarks>
    Public Property InterfaceType() As InstrumentObject.HWInterfaceType Implements IInstrument.InterfaceType
        Get
            Return _interfaceType
        End Get
        Set(ByVal value As InstrumentObject.HWInterfaceType)
            ' Changing this switches the synchronisation path of SendQueryOPCCommand,
            ' SendQueryMAVCommand and SendWriteOPCCommand from the next call on.
            _interfaceType = value
        End Set
    End Property

    ''' <summary>
    ''' Get value indicate the instrument session was opened.
    ''' </summary>
    ''' <value>
    ''' The property value is <c>True</c> if the instrument session was opened. Otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <example>The following example is to open instrument session and query it 
    ''' manufacture, mode, serial number and firmware version.
    ''' <code language="VB">
    ''' <![CDATA[
    ''' Public Class Form1
    '''     Dim aVNA As Rendalor_MS4640x      'instrument driver
    '''     Dim idn, manuf, model, sn as String
    ''' 
    '''     Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    '''         'Initialize a driver object associated with the instrument resource name
    '''         aVNA = New Rendalor_MS4640x("TCPIP::127.0.0.1::INSTR")
    ''' 
    '''         'Open the instrument session
    '''         If Not aVNA.IsSessionOpen Then
    '''             'Open instrument session with default time out value (60000ms) and turn off 
    '''             'simulation mode
    '''             aVNA.OpenSession()
    '''         End If
    ''' 
    '''         'Query the instrument ID 
    '''         aVNA.IdentityQuery(idn)
    ''' 
    '''         TextBox1.Text = "Manufacturer: " & aVNA.Manufacturer
    '''         TextBox2.Text = "Model: " & aVNA.ModelNumber
    '''         TextBox3.Text = "S/N: " & aVNA.SerialNumber
    '''     End Sub
    ''' 
    '''     Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    '''         If aVNA.IsSessionOpen Then
    '''             'Close the session when is operation completed.
    '''             aVNA.CloseSession()
    '''         End If
    '''     End Sub
    ''' End Class
    ''' ]]>
    ''' </code>
    ''' </example>
    ''' </remarks>
    Public ReadOnly Property IsSessionOpen() As Boolean Implements IInstrument.IsSessionOpen
        Get
            ' True needs both the flag set by OpenSession and a positive handle. After
            ' CloseSession the flag alone makes this False, without consulting the handle.
            If sessionOpened Then
                ' Calls into the base on every read of this property while the flag is set.
                InitializeHandle()

                If Handle.ToInt32 > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get or set value that indicate the name of the manufacture.
    ''' </summary>
    ''' <value>
    ''' Take on value that indicate the name of the device manufacture. 
    ''' </value>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This property is valid, when the value of the property, 
    ''' <see cref="IInstrument.IsSessionOpen">IsSessionOpen</see>, is True.
    ''' </para>
    ''' </item>
    ''' </list> 
    ''' </remarks>
    Public Property Manufacturer() As String Implements IInstrument.Manufacturer
        Get
            Return _manufacturer
        End Get
        Set(ByVal value As String)
            _manufacturer = value
        End Set
    End Property

    ''' <summary>
    ''' Get value indicate the device Message Available bit was detected.
    ''' </summary>
    ''' <value>
    ''' The property value must be <c>True</c> if the bit was set. Otherwise, <c>False</c>.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public ReadOnly Property MAVReceived() As Boolean
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Get or set value that indicate the name of the manufactured model.
    ''' </summary>
    ''' <value>
    ''' Take on value that indicate the name of the manufactured model.
    ''' </value>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This property is valid, when the value of the property, 
    ''' <see cref="IInstrument.IsSessionOpen">IsSessionOpen</see>, is True.
    ''' </para>
    ''' </item>
    ''' </list>  
    ''' </remarks>
    Public Property ModelNumber() As String Implements IInstrument.ModelNumber
        Get
            Return _modelNumber
        End Get
        Set(ByVal value As String)
            _modelNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Get the state of the communicate.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>The property is not supported.</remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public ReadOnly Property ResourceLockState() As AccessModes Implements IInstrument.ResourceLockState
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's serial number.
    ''' </summary>
    ''' <value>
    ''' Take on value that indicate the instrument's serial number.
    ''' </value>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This property is valid, when the value of the property, 
    ''' <see cref="IInstrument.IsSessionOpen">IsSessionOpen</see>, is True.
    ''' </para>
    ''' </item>
    ''' </list> 
    ''' </remarks>
    Public Property SerialNumber() As String Implements IInstrument.SerialNumber
        Get
            Return _serialNumber
        End Get
        Set(ByVal value As String)
            _serialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's Boolean simulate value.
    ''' </summary>
    ''' <value>
    ''' Take on <c>True</c> when the device is in simulated Boolean response mode,
    ''' otherwise <c>False</c>.
    ''' </value>
    ''' <remarks></remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property SimulationBooleanResponse() As Boolean Implements IInstrument.SimulationBooleanResponse
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get value that indicate the instrument's simulation mode state. 
    ''' </summary>
    ''' <value>
    ''' Take on <c>True</c> when the instrument is in simulation mode, 
    ''' otherwise <c>False</c>.
    ''' </value>
    ''' <remarks></remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public ReadOnly Property SimulationMode() As Boolean Implements IInstrument.SimulationMode
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's simulated number lower boundary value in 
    ''' simulation mode.
    ''' </summary>
    ''' <value>
    ''' Take on value that indicate the simulate number lower boundary value used for a simulated instrument
    ''' session.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public Property SimulationNumericLowerBound() As Double Implements IInstrument.SimulationNumericLowerBound
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Double)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's simulated number upper boundary value in 
    ''' simulation mode.
    ''' </summary>
    ''' <value>
    ''' Take on value that indicate the simulate number upper boundary value used for a simulated instrument
    ''' session.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public Property SimulationNumericUpperBound() As Double Implements IInstrument.SimulationNumericUpperBound
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Double)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get or set value that indicate the instrument's simulate string response used for a simulated instrument
    ''' session.
    ''' </summary>
    ''' <value>
    ''' Take on string value that to be used when running in simulation mode.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public Property SimulationStringResponse() As String Implements IInstrument.SimulationStringResponse
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get value indicate the device request service state.
    ''' </summary>
    ''' <value>
    ''' The property value must be <c>True</c> if the state is set. Otherwise, <c>False</c>.
    ''' </value>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks></remarks>
    Public ReadOnly Property SRQReceived() As Boolean
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Attempts to activate the status callback event. 
    ''' </summary>
    ''' <value>
    ''' Take on value <c>True</c> if the instrument supports the status callback event. Otherwise, the property 
    ''' value must be <c>False</c>.
    ''' </value>
    ''' <returns><c>True</c> if the status callback event is supported. Otherwise, <c>False</c>.</returns>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property StatusEventEnabled() As Boolean Implements IInstrument.StatusEventEnabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Get or set value that indicate the device version.
    ''' </summary>
    ''' <value>
    ''' Take on string that indicate the device version.
    ''' </value>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This property is valid if the instrument session was opened.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Property Version() As String Implements IInstrument.Version
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

#Region "Obsoleted properties"

    ''' <summary>
    ''' Gets or sets the size of the instrument I/O buffer, in bytes.
    ''' </summary>
    ''' <returns>The current buffer size in bytes.</returns>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    Public Property DefaultBufferSize() As Integer Implements IInstrument.DefaultBufferSize
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the current protocol used for I/O operations with the instrument.
    ''' </summary>
    ''' <value>
    ''' One of the <c>IOProtocol</c> values.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property IOProtocol() As IOProtocol Implements IInstrument.IOProtocol
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As IOProtocol)
            Throw New NotSupportedException()
        End Set
    End Property


    ''' <summary>
    ''' Gets completion code and error code of the most recent operation. 
    ''' </summary>
    ''' <value>
    ''' Completion code of the most recent operation.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public ReadOnly Property LastStatus() As VisaStatusCode Implements IInstrument.LastStatus
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets whether the device asserts the END (end) signal during Send operations.
    ''' </summary>
    ''' <value>
    ''' <c>True</c> when send the end signal during Send operations; otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property SendEndEnabled() As Boolean Implements IInstrument.SendEndEnabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    '''  Gets or sets whether forces the END (end) indicator to be present during Send operations.
    ''' </summary>
    ''' <value>
    '''  When set to <c>True</c>, to ensure that the END indicator is present during a send operation, 
    '''  regardless of the transfer state table; otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property SuppressEndEnabled() As Boolean Implements IInstrument.SuppressEndEnabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the termination character and specifies the termination character attribute.
    ''' </summary>
    ''' <value>
    '''  An 8-bit termination character value.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property TerminationCharacter() As Byte Implements IInstrument.TerminationCharacter
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Byte)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether termination character is enabled for read Operations; otherwise, <c>False</c>.
    ''' </summary>
    ''' <value>
    ''' When set to <c>True</c>, termination character is enabled to terminate read operations; otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property TerminationCharacterEnabled() As Boolean Implements IInstrument.TerminationCharacterEnabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the minimum timeout value to use. 
    ''' </summary>
    ''' <value>The timeout value, in milliseconds.</value>
    ''' <remarks>
    ''' <note>This property is obsoleted.</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Property Timeout() As Integer Implements IInstrument.Timeout
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property
#End Region

#End Region

#Region " Methods "

#Region " IInstrument Interface "
    ''' <summary>
    ''' Clears the instrument's I/O interface and device.
    ''' </summary>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This method is only available if the instrument session was opened.
    ''' </para>
    ''' </item>
    ''' <item>
    ''' <para>This method clears the instrument status.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Sub Clear() Implements IInstrument.Clear
        Call Me.ClearStatus()
    End Sub

    ''' <summary>
    ''' Closes the instrument I/O session.
    ''' </summary>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This method is available only if the instrument session was opened.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Sub CloseSession() Implements IInstrument.CloseSession
        ' Only the flag is cleared; nothing here touches the base handle. A later OpenSession
        ' calls InitializeHandle again and sets the flag if the handle is positive.
        sessionOpened = False
    End Sub

    ''' <summary>
    ''' Query the device identification.
    ''' </summary>
    ''' <param name="response">Specifies a string value to return the response message from 
    ''' the device after execute the query.</param>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This method is available only if the instrument session was opened.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    ''' <example>The code blow shows how to query the instrument device's identification.
    ''' <code language="VB">
    ''' <![CDATA[
    ''' Dim aVNA As New Rendalor_MS4640x("TCPIP::127.0.0.1::INSTR")
    ''' Dim idn As String
    ''' If Not aVNA.IsSessionOpen Then 
    ''' 	aVNA.OpenSession()
    ''' End If
    ''' aVNA.IdentityQuery(idn)
    ''' ]]>
    ''' </code>
    ''' </example>
    Public Sub IdentityQuery(ByRef response As String) Implements IInstrument.IdentityQuery
        Dim stringBuffer As New Text.StringBuilder(500)
        MyBase.GetIdentificationString(stringBuffer)
        response = stringBuffer.ToString
        ' The four properties are passed ByRef. Visual Basic copies each value in and calls the
        ' property's setter with the result after the call returns, so the setters run after the
        ' parse.
        Call InstrumentObject.ParseIDNResponse(response, Manufacturer, ModelNumber,
                                                SerialNumber, Version)
    End Sub

    ''' <summary>
    ''' Query for installed options.
    ''' </summary>
    ''' <returns>string</returns>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>This method is available only if the instrument session was opened.
    ''' </para>
    ''' </item>
    ''' <item> 
    ''' <para>This method assume the instrument supports "*OPT?" command query.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    ''' <example>The code below shows how to query if the target instrument has an option installed.
    ''' <code language="VB">
    ''' <![CDATA[
    ''' Dim anInstrument As IInstrument
    ''' Dim existed as Boolean
    ''' anInstrument = New Rendalor_MS4640x("TCPIP::127.0.0.1::INSTR")
    ''' 
    ''' If Not anInstrument.IsSessionOpen Then
    '''     anInstrument.OpenSession()
    ''' End If
    ''' 
    ''' existed  = InStr(anInstrument.GetOptions, "<option ID>") > 0
    ''' ]]>
    ''' </code>
    ''' </example>
    Public Function GetOptions() As String Implements IInstrument.GetOptions

        Dim response As String = ""

        ' Goes through SendQueryOPCCommand, so on GPIB it polls the status byte before reading.
        ' Surrounding whitespace and line ends are trimmed from the reply.
        Call Me.SendQueryOPCCommand("*OPT?", response)

        Return response.Trim

    End Function

    ''' <summary>
    ''' Prepares the instrument for I/O operations.
    ''' </summary>
    ''' <param name="timeOutValue">Specifies the desired time, in milliseconds, to wait for i/o completion.</param>
    ''' <param name="simulate">Specifies whether to simulate instrument I/O operations.</param>
    ''' <param name="queryDeviceIDN">when set to <c>True</c>, query the instrument device
    ''' for its <c>*IDN?</c> response; otherwise, <c>False</c>.</param>
    ''' <param name="queryDeviceOpc">Not used by this driver.</param>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>
    ''' <para>When <paramref name="queryDeviceIDN"/> is True, this method will assume the device
    ''' supported <c>*IDN?</c> query.
    ''' </para>
    ''' </item>
    ''' </list>
    ''' </remarks>
    ''' <exception cref="InstrumentException">Thrown when failed to open instrument session.</exception>
    Public Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000,
                           Optional ByVal simulate As Boolean = False,
                           Optional ByVal queryDeviceIDN As Boolean = True,
                           Optional ByVal queryDeviceOPC As Boolean = True) Implements IInstrument.OpenSession

        Dim idn As String

        Try
            MyBase.InitializeHandle()
            ' A handle of zero or less raises nothing. sessionOpened keeps its previous value, the
            ' identity query is skipped, and IsSessionOpen reports the outcome.
            If Handle.ToInt32 > 0 Then sessionOpened = True

            ' Manufacturer, ModelNumber, SerialNumber and Version are filled only on this path.
            ' With queryDeviceIDN False they keep whatever they held before.
            If sessionOpened And queryDeviceIDN Then
                idn = Nothing
                Call Me.IdentityQuery(idn)
            End If
        Catch ex As Exception
            ' Any failure in the Try, including one from the identity query, is rethrown as
            ' InstrumentException with the original as inner exception. InterfaceType and Address
            ' in the message stay at their defaults when the handle-based constructor was used.
            Dim errstatement As String = " - Check " & InterfaceType.ToString & " connection at address " & Address
            Throw New InstrumentException("Failed to open session" & errstatement, "OpenSession", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reset device.
    ''' </summary>
    ''' <remarks>
    ''' <list type="bullet">
    '''     <item>
    '''         <description>This method is available only if the instrument session was opened.
    '''         </description>
    '''     </item>
    ''' </list>	
    ''' </remarks>
    Public Sub Reset() Implements IInstrument.Reset
        Call Me.Rst()
    End Sub

    ''' <summary>
    ''' Reads data from the instrument in terms of a series of 8-bit binary values.
    ''' </summary>
    ''' <param name="numOfBytes">An integer value giving number of byte to be read.</param>
    ''' <param name="response">Array of byte value for read back the responses.</param>
    ''' <remarks>This method is not supported.</remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Sub SendReadByte(ByVal numOfBytes As Integer, ByRef response() As Byte) Implements IInstrument.SendReadByte
        Throw New NotSupportedException("Unsupported method (SendReadByte) in Rendalor_MS4640x class.")

    End Sub

    ''' <summary>
    ''' Writes data to the instrument in terms of a series of 8-bits binary values.
    ''' </summary>
    ''' <param name="buffer">Data to be send to the instrument.</param>
    ''' <param name="offset">The byte offset in the data buffer at which to begin sending data.</param>
    ''' <param name="count">The number of bytes to write to the instrument.</param>
    ''' <remarks>This method is not supported.</remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Sub SendWriteByte(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) Implements IInstrument.SendWriteByte
        Throw New NotSupportedException("Unsupported method (SendWriteByte) in Rendalor_MS4640x class.")
    End Sub

#Region " OLD IInstrument Members "

    ''' <summary>
    ''' Reads data from the instrument in terms of a series of 8-bit binary values.
    ''' </summary>
    ''' <param name="response">Array of byte value for read back the responses.</param>   
    ''' <remarks>
    ''' <note>This method is obsoleted .</note>
    ''' </remarks>
    ''' <exception cref="NotSupportedException">This method always throws an NotSupportedException.</exception>
    Public Sub SendReadByte(ByRef response() As Byte) Implements IInstrument.SendReadByte
        Throw New NotSupportedException("Unsupported method (SendReadByte) in Rendalor_MS4640x class.")

    End Sub

    ''' <summary>
    ''' Sends ASCII command to the device and waits for the response.
    ''' </summary>
    ''' <param name="command">Specifies a command to be sent to the instrument.</param>
    ''' <param name="responseString">String value for read back the responses from the instrument.</param>
    ''' <remarks></remarks>
    ''' <exception cref="Instrument.InstrumentException">Thrown when communication errors occured.</exception>
    Public Sub SendQueryCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryCommand
        ' No status polling happens between the write and the read, on any interface.
        Call Me.SendWriteCommand(command)
        Call Me.SendReadCommand(responseString)
    End Sub

    ''' <summary>
    ''' Sends ASCII command to the device and waits for the response.
    ''' </summary>
    ''' <param name="command">String value to specify a command to be written to the device.</param>
    ''' <param name="numOfBytesExpected">An integer value that intends to specify the number of 
    ''' byte to be read back from the instrument. </param>
    ''' <param name="responseString">String value for reading back the responses from the instrument.</param>
    ''' <param name="numOfBytesActual">Integer value for reading back the actual number of byte has 
    ''' been read from the instrument.</param>
    Public Sub SendQueryCommand(ByVal command As String, ByVal numOfBytesExpected As Integer, ByRef responseString As String, ByRef numOfBytesActual As Integer)
        Call Me.SendWriteCommand(command)
        Call Me.SendReadCommand(numOfBytesExpected, responseString, numOfBytesActual)
    End Sub

    ''' <summary>
    ''' Sends ASCII command to the device and waits for the response, on GPIB waiting for the status byte's MAV bit.
    ''' </summary>
    ''' <param name="command">Specifies a command to be sent to the instrument.</param>
    ''' <param name="responseString">Specifies response message from the instrument after sending a query command.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when communication errors occured.</exception>
    Public Sub SendQueryOPCCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryOPCCommand
        ' On GPIB this writes the command, polls the status byte, and reads only once bit 4
        ' (MAV_BIT, value 16, Message Available) of the status byte is set. Every other interface type skips the
        ' polling and does a plain write then read, so no completion wait happens there.
        Dim statusByte As Integer
        responseString = String.Empty

        If Me._interfaceType <> InstrumentObject.HWInterfaceType.GPIB Then
            Call Me.SendQueryCommand(command, responseString)
            Exit Sub
        End If

        Call Me.SendWriteCommand(command)

        'Loop until MAV bit is detected: the reply is queued (bit 0 of the status byte is not Operation Complete)
        Do
            ' The poll has no delay and no count limit, and the method returns only after the bit
            ' is seen. The read below never starts before that.
            Call Me.GetStatusByte(statusByte)
        Loop Until (statusByte And MAV_BIT) = MAV_BIT

        Call Me.SendReadCommand(responseString)

    End Sub

    ''' <summary>
    ''' Sends ASCII command to the device and waits for the response, using MAV to synch.
    ''' </summary>
    ''' <param name="command">Specifies a command to be sent to the instrument.</param>
    ''' <param name="responseString">Specifies response message from the instrument after sending a query command.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when communication errors occured.</exception>
    Public Sub SendQueryMAVCommand(ByVal command As String, ByRef responseString As String) Implements IInstrument.SendQueryMAVCommand
        Dim statusByte As Integer

        If Me._interfaceType <> InstrumentObject.HWInterfaceType.GPIB Then
            Call Me.SendQueryCommand(command, responseString)
            Exit Sub
        End If

        Call Me.SendWriteCommand(command)

        'Loop until MAV bit is detected, meaning: ready to read results
        Do
            ' Waits for bit 4 (MAV_BIT, value 16) of the status byte. IEEE 488.2 defines that bit
            ' as Message Available: a reply is queued. The read below starts only once the bit is
            ' seen, and the poll has no delay or count limit.
            Call Me.GetStatusByte(statusByte)
        Loop Until (statusByte And MAV_BIT) = MAV_BIT

        Call Me.SendReadCommand(responseString)
    End Sub

    ''' <summary>
    ''' Reads data from the instrument in terms of a string value.
    ''' </summary>
    ''' <param name="responseString">Read back the response from instument.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when timeout occured or instrument is locked.</exception>
    Public Sub SendReadCommand(ByRef responseString As String) Implements IInstrument.SendReadCommand
        ' Set before the read, so if readInstrData throws, a variable passed by the caller is left
        ' as Nothing rather than its old value.
        responseString = Nothing
        Dim actualByteReadCount As Integer
        ' Every call reserves a StringBuilder of 65,000,000 characters, about 130 MB at two bytes
        ' per char. The same number is passed to the base read as its limit. The count of
        ' characters actually read is not passed back to callers of this overload.
        Dim readBuffer As New System.Text.StringBuilder(65000000)
        MyBase.readInstrData(65000000, readBuffer, actualByteReadCount)
        responseString = readBuffer.ToString
    End Sub

    ''' <summary>
    ''' Reads data from the instrument in terms of a string value.
    ''' </summary>
    ''' <param name="numOfBytesExpected">Specifies number of byte expected to read back from the instrument.</param>
    ''' <param name="responseString">Read back the response from instrument</param>
    ''' <param name="numOfBytesActual">Read back the actual number of bytes being read.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when timeout occured or instrument is locked.</exception>
    Public Sub SendReadCommand(ByVal numOfBytesExpected As Integer, ByRef responseString As String, ByRef numOfBytesActual As Integer)
        responseString = Nothing
        ' A negative numOfBytesExpected makes the StringBuilder constructor throw
        ' ArgumentOutOfRangeException before anything is read. Zero is accepted.
        Dim readBuffer As New System.Text.StringBuilder(numOfBytesExpected)
        MyBase.readInstrData(numOfBytesExpected, readBuffer, numOfBytesActual)
        responseString = readBuffer.ToString
    End Sub

    ''' <summary>
    ''' Writes data to the instrument in terms of a string value.
    ''' </summary>
    ''' <param name="command"> String value to be send to the instrument.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when timeout occured or instrument is locked.</exception>
    Public Sub SendWriteCommand(ByVal command As String) Implements IInstrument.SendWriteCommand
        MyBase.writeInstrData(command)
    End Sub

    ''' <summary>
    ''' Writes data to the instrument in terms of a string value, using OPC to synch.
    ''' </summary>
    ''' <param name="command">String value to be send to the instrument.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when timeout occured or instrument is locked.</exception>
    Public Sub SendWriteOPCCommand(ByVal command As String) Implements IInstrument.SendWriteOPCCommand
        ' Completion wait for commands that return no reply. On GPIB the sequence is: clear
        ' status, set the service request enable to 48, set the standard event status enable to 1,
        ' then send the command with ';*OPC' appended. The status clear comes before the command
        ' goes out, so any status it resets cannot stem from this command. Each pass of the loop
        ' reads the standard event status register, the operation complete flag and the status
        ' byte, with no delay. It returns only when bit 0 of the register is set and the flag
        ' reads 1 in the same pass.
        Dim stdEventStatusRegister As Integer
        Dim opcState As Integer
        Dim statusByte As Integer

        'Send the command only 
        If Me._interfaceType <> InstrumentObject.HWInterfaceType.GPIB Then
            ' Non-GPIB sessions get no ';*OPC' and no wait; the call returns as soon as the write
            ' does. This also holds for callers such as the calibration-standard measurements and
            ' SetMultiSourceState.
            Call Me.SendWriteCommand(command)
            Exit Sub
        End If

        'Clear status reports.
        Call Me.ClearStatus()

        'Enable Event and Error Available bit, bit4=16, bit5=32
        Call Me.SetServiceRequestEnable(48)

        'Set Standard Event Status Enable register
        Call Me.SetStandardEventStatus(1)

        'Send command
        Call Me.SendWriteCommand(command & ";*OPC")

        'Read Operation Complete bit
        Do
            'Read Master Status Register
            Call Me.GetStandardEventStatusRegister(stdEventStatusRegister)

            'Read Operational Complete state
            Call Me.GetOperationCompleteFlag(opcState)

            'Read Status Byte
            Call Me.GetStatusByte(statusByte)

            'Loop until Operation Complete bit is detected
        Loop Until ((stdEventStatusRegister And OPC_BIT) = OPC_BIT) And (opcState = 1)
    End Sub

    ''' <summary>
    ''' Sets the instrument timeout to the specified value.
    ''' </summary>
    ''' <param name="timeoutValue">An integer specifies timeout value.</param>
    ''' <exception cref="InstrumentException">Thrown when failed to set timeout.</exception>
    ''' <remarks></remarks>
    Public Sub SetInstrumentTimeout(ByVal timeoutValue As Integer) Implements IInstrument.SetInstrumentTimeout
        Call MyBase.setTimeout(timeoutValue)
    End Sub

#End Region

#End Region

#Region " IVectorNetworkAnalyzer Interface"

    ''' <summary>
    ''' Returns the active trace number.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetActiveTrace() As Integer Implements IVectorNetworkAnalyzer.GetActiveTrace
        ' This method and most below ask the instrument for the active channel on every call. Each
        ' call therefore costs an extra query, and a channel changed between two calls is picked
        ' up by the second.
        Dim traceNr, chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        MyBase.GetActiveTrace(chNr, traceNr)
        Return traceNr
    End Function

    ''' <summary>
    ''' Returns the current average count on the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAverageCount() As Integer Implements IVectorNetworkAnalyzer.GetAverageCount
        Dim avgCount, chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.GetAverageCount(chNr, avgCount)
        Return avgCount
    End Function

    ''' <summary>
    ''' Returns the average state of the active channel.
    ''' </summary>
    ''' <returns><c>On</c> if average is on, otherwise <c>Off</c>.</returns>
    Public Function GetAverageState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetAverageState
        Dim vnaAvgState As Integer
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)


        ' Get average state of the active channel.
        MyBase.GetAverageState(chNr, vnaAvgState)

        ' Only 1 counts as on. Zero and any unexpected code return Off. The other integer-state
        ' getters in this class follow the same rule.
        If vnaAvgState = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    ''' <summary>
    ''' Returns the current center sweep frequency.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetCenterFreq() As Decimal Implements IVectorNetworkAnalyzer.GetCenterFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim centerFreq As Double

        Call MyBase.GetCenterFrequency(chNr, centerFreq)

        ' Convert.ToDecimal keeps at most 15 significant digits and throws OverflowException for
        ' NaN, infinity or magnitudes above about 7.9e28. Example: 1234567890.1234567 Hz comes
        ' back as 1234567890.12346. The same holds for every Double-to-Decimal getter below.
        Return Convert.ToDecimal(centerFreq)
    End Function

    ''' <summary>
    ''' Returns the current sweep Frequency span of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFreqSpan() As Decimal Implements IVectorNetworkAnalyzer.GetFreqSpan
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim freqSpan As Double
        MyBase.GetSpanFrequency(chNr, freqSpan)

        Return Convert.ToDecimal(freqSpan)
    End Function

    ''' <summary>
    ''' Returns the current Hold Function.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetHoldFunction() As VectorNetworkAnalyzer_Base.HoldMode Implements IVectorNetworkAnalyzer.GetHoldFunction
        Dim resp As Integer
        Call MyBase.GetHoldFunction(resp)

        ' Only 0, 1 and 2 are mapped. Any other integer from the base call raises
        ' InstrumentException carrying the raw value.
        Select Case resp
            Case 0
                Return VectorNetworkAnalyzer_Base.HoldMode.Continuous_Sweep
            Case 1
                Return VectorNetworkAnalyzer_Base.HoldMode.Hold
            Case 2
                Return VectorNetworkAnalyzer_Base.HoldMode.Single_Sweep
            Case Else
                Throw New InstrumentException("Query response is invalid",
                                              New ArgumentException("Response: " & resp, "GetHoldFunction"))
        End Select
    End Function

    ''' <summary>
    ''' Returns the Resolution IF bandwidth of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetIFBW() As Long Implements IVectorNetworkAnalyzer.GetIFBW
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim bw As Double
        Call MyBase.GetIFBandwidth(chNr, bw)

        ' Convert.ToInt64 rounds half to even: 10.5 Hz becomes 10 and 11.5 Hz becomes 12.
        Return Convert.ToInt64(bw)
    End Function

    ''' <summary>
    ''' Returns the marker frequency on the active channel. Assumes X axis is frequency.
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <returns></returns>
    Public Function GetMarkerX(ByVal markerNumber As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMarkerX
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim value As Double
        Call MyBase.GetMarkerXPosition(chNr, markerNumber, value)
        Return Convert.ToDecimal(value)
    End Function

    ''' <summary>
    ''' Returns the marker response on the active channel.
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <returns></returns>
    Public Function GetMarkerY(ByVal markerNumber As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMarkerY
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim value As Double
        Call MyBase.GetMarkerYPosition(chNr, markerNumber, value)
        Return Convert.ToDecimal(value)
    End Function

    ''' <summary>
    ''' Returns the smoothing percentage aperture of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSmoothingAperture() As Single Implements IVectorNetworkAnalyzer.GetSmoothingAperture
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim aperture As Double
        Call MyBase.GetSmoothingAperture(chNr, aperture)

        ' Convert.ToSingle keeps about seven significant digits; the value is narrowed without any
        ' range check of its own.
        Return Convert.ToSingle(aperture)
    End Function

    ''' <summary>
    ''' Returns the smoothing state of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSmoothingState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetSmoothingState
        Dim vnaState As Integer
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Get the current smoothing state.
        Call MyBase.GetSmoothingState(chNr, vnaState)

        If vnaState = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    ''' <summary>
    ''' Returns the current sweep start frequency of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetStartFreq() As Decimal Implements IVectorNetworkAnalyzer.GetStartFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim startFreq As Double
        Call MyBase.GetStartFrequency(chNr, startFreq)

        Return Convert.ToDecimal(startFreq)
    End Function

    ''' <summary>
    ''' Returns the current sweep stop frequency of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetStopFreq() As Decimal Implements IVectorNetworkAnalyzer.GetStopFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim stopFreq As Double
        Call MyBase.GetStopFrequency(chNr, stopFreq)

        Return Convert.ToDecimal(stopFreq)
    End Function

    ''' <summary>
    ''' Returns the current sweep number of data points number of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSweepPoint() As Long Implements IVectorNetworkAnalyzer.GetSweepPoint
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim numPoints As Integer
        Call MyBase.GetSweepPoints(chNr, numPoints)
        Return Convert.ToInt64(numPoints)
    End Function

    ''' <summary>
    ''' Returns the current data display format of specified trace on the active channel.
    ''' </summary>
    ''' <param name="traceNumber">An integer indicate the trace number to perform the action.</param>
    ''' <returns></returns>
    Public Function GetTraceFormat(ByVal traceNumber As Integer) As VectorNetworkAnalyzer_Base.DisplayType Implements IVectorNetworkAnalyzer.GetTraceFormat
        Dim chanNumber As Integer
        Dim dispType As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chanNumber)

        Call MyBase.GetTraceFormat(chanNumber, traceNumber, dispType)

        ' Each integer from 0 to 27 maps to one DisplayType, and this table and the codes the base
        ' call returns must change together. Anything else raises InstrumentException with the raw
        ' number.
        Select Case dispType
            Case 0
                Return VectorNetworkAnalyzer_Base.DisplayType.GroupDelay
            Case 1
                Return VectorNetworkAnalyzer_Base.DisplayType.Imaginary
            Case 2
                Return VectorNetworkAnalyzer_Base.DisplayType.LinearMagAndPhase
            Case 3
                Return VectorNetworkAnalyzer_Base.DisplayType.LogMagAndPhase
            Case 4
                Return VectorNetworkAnalyzer_Base.DisplayType.LinearMag
            Case 5
                Return VectorNetworkAnalyzer_Base.DisplayType.LogMag
            Case 6
                Return VectorNetworkAnalyzer_Base.DisplayType.Phase
            Case 7
                Return VectorNetworkAnalyzer_Base.DisplayType.LinearPolar
            Case 8
                Return VectorNetworkAnalyzer_Base.DisplayType.LinearPolarRealAndImaginary
            Case 9
                Return VectorNetworkAnalyzer_Base.DisplayType.LogPolar
            Case 10
                Return VectorNetworkAnalyzer_Base.DisplayType.LogPolarRealAndImaginary
            Case 11
                Return VectorNetworkAnalyzer_Base.DisplayType.PowerIn
            Case 12
                Return VectorNetworkAnalyzer_Base.DisplayType.PowerOut
            Case 13
                Return VectorNetworkAnalyzer_Base.DisplayType.Real
            Case 14
                Return VectorNetworkAnalyzer_Base.DisplayType.RealAndImaginary
            Case 15
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithAdmittanceRealAndImaginary
            Case 16
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithAdmittanceLinear
            Case 17
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithAdmittanceLog
            Case 18
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithAdmittance
            Case 19
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithRealAndImaginary
            Case 20
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithLinear
            Case 21
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithLog
            Case 22
                Return VectorNetworkAnalyzer_Base.DisplayType.SmithImpedance
            Case 23
                Return VectorNetworkAnalyzer_Base.DisplayType.SWR
            Case 24
                Return VectorNetworkAnalyzer_Base.DisplayType.ImpedanceReal
            Case 25
                Return VectorNetworkAnalyzer_Base.DisplayType.ImpedanceRealAndImaginary
            Case 26
                Return VectorNetworkAnalyzer_Base.DisplayType.ImpedanceImaginary
            Case 27
                Return VectorNetworkAnalyzer_Base.DisplayType.ImpedanceMag
            Case Else
                Throw New InstrumentException("Query response is invalid",
                                              New ArgumentException("Response: " & dispType, "DisplayType"))
        End Select
    End Function

    ''' <summary>
    ''' Returns current display layout of the active channel.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetTraceLayout() As VectorNetworkAnalyzer_Base.DisplayLayout Implements IVectorNetworkAnalyzer.GetTraceLayout
        Dim chanNumber As Integer
        Dim layout As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chanNumber)

        Call MyBase.GetTracesLayout(chanNumber, layout)

        ' Each integer from 0 to 21 maps to one DisplayLayout; anything else raises
        ' InstrumentException with the raw number.
        Select Case layout
            Case 0
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R1C1
            Case 1
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R1C2
            Case 2
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C1
            Case 3
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R1C3
            Case 4
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R3C1
            Case 5
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C2C1
            Case 6
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C1C2
            Case 7
                Return VectorNetworkAnalyzer_Base.DisplayLayout.C2R2R1
            Case 8
                Return VectorNetworkAnalyzer_Base.DisplayLayout.C2R1R2
            Case 9
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R1C4
            Case 10
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R4C1
            Case 11
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C2
            Case 12
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C3
            Case 13
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R3C2
            Case 14
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C4
            Case 15
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R4C2
            Case 16
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R3C3
            Case 17
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R5C2
            Case 18
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R2C5
            Case 19
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R4C3
            Case 20
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R3C4
            Case 21
                Return VectorNetworkAnalyzer_Base.DisplayLayout.R4C4
            Case Else
                Throw New InstrumentException("Query response is invalid",
                                              New ArgumentException("Response: " & layout, "DisplayLayout"))
        End Select
    End Function

    ''' <summary>
    ''' Returns trace's Y-Axis divisions value of active channel.
    ''' </summary>
    ''' <param name="traceNumber">An integer indicate the trace number to perform the action on.</param>
    ''' <returns></returns>
    Public Function GetTracePerDivScale(ByVal traceNumber As Integer) As Single Implements IVectorNetworkAnalyzer.GetTracePerDivScale
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim divYScale As Double
        Call MyBase.GetTracePerDivScale(chNr, traceNumber, divYScale)

        Return Convert.ToSingle(divYScale)
    End Function

    ''' <summary>
    ''' Returns trace's Y-Axis reference level of active channel.
    ''' </summary>
    ''' <param name="traceNumber">An integer indicate the trace number to perform the action on.</param>
    ''' <returns></returns>
    Public Function GetTraceReferenceLevel(ByVal traceNumber As Integer) As Single Implements IVectorNetworkAnalyzer.GetTraceReferenceLevel
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim level As Double
        Call MyBase.GetTraceReferenceLevel(chNr, traceNumber, level)

        Return Convert.ToSingle(level)
    End Function

    ''' <summary>
    ''' Returns the reference position of the Y axis on active channel.
    ''' </summary>
    ''' <param name="traceNumber">An integer indicate the trace number to perform the action on.</param>
    ''' <returns></returns>
    Public Function GetTraceReferencePosition(ByVal traceNumber As Integer) As Integer Implements IVectorNetworkAnalyzer.GetTraceReferencePosition
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Dim pos As Integer
        Call MyBase.GetTraceReferencePosition(chNr, traceNumber, pos)

        Return pos
    End Function

    ''' <summary>
    ''' Sets the active trace, selected from the current channel.
    ''' </summary>
    ''' <param name="traceNumber"></param>
    Public Sub SetActiveTrace(ByVal traceNumber As Integer) Implements IVectorNetworkAnalyzer.SetActiveTrace
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetActiveTrace(chNr, traceNumber)
    End Sub

    ''' <summary>
    ''' Sets the number of averages to be performed the next sweep on the active channel.
    ''' </summary>
    ''' <param name="avgCount"></param>
    Public Sub SetAverageCount(ByVal avgCount As Integer) Implements IVectorNetworkAnalyzer.SetAverageCount
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetAverageCount(chNr, avgCount)
    End Sub

    ''' <summary>
    ''' Sets the average state of the active channel to on or off.
    ''' </summary>
    ''' <param name="state"></param>
    Public Sub SetAverageState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetAverageState
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetAverageState(chNr, state)
    End Sub

    ''' <summary>
    ''' Clear the Averaging sweep count
    ''' </summary>
    Public Sub ClearAverageFillCount() Implements IVectorNetworkAnalyzer.ClearAverageFillCount
        ' Fixed to SENS1: this clears channel 1, whichever channel is active.
        Const SCPItoClearTheAveragingSweepCount As String = ":SENS1:AVER:CLE"

        Try
            Me.SendWriteCommand(SCPItoClearTheAveragingSweepCount)
        Catch ex As Threading.ThreadAbortException
            ' A thread abort is passed on as itself, not wrapped in InstrumentException.
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Error while setting vna 'Clear Sweep Average Fill Count' using command: '" & SCPItoClearTheAveragingSweepCount & "' ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Get the Averaging sweep count
    ''' </summary>
    Public Function GetAverageFillCount() As Integer Implements IVectorNetworkAnalyzer.GetAverageFillCount
        ' Like ClearAverageFillCount, this always queries channel 1.
        Const SCPItoQueryTheAveragingSweepCount As String = ":SENS1:AVER:SWE?"
        Dim ResponseStr As String = String.Empty
        Dim ResponseInt As Integer = 0

        Try
            Me.SendWriteCommand(SCPItoQueryTheAveragingSweepCount)
            Me.SendReadCommand(ResponseStr)
            ' Integer.Parse accepts leading and trailing whitespace, so a trailing line end is
            ' fine. Empty, non-integer or Nothing replies throw and are wrapped below.
            ResponseInt = Integer.Parse(ResponseStr)

        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New InstrumentException("Error while reading vna 'Sweep Average Fill Count' using command: '" & SCPItoQueryTheAveragingSweepCount & "' ", ex)
        End Try


        Return ResponseInt
    End Function

    ''' <summary>
    ''' Sets the center frequency on the active channel to the specified value.
    ''' </summary>
    ''' <param name="frequency">a <see cref="System.Decimal"/> that indicates calibration frequency.</param>
    ''' <param name="unit">Specifies frequency unit, default to Hertz.</param>
    Public Sub SetCenterFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetCenterFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetCenterFrequency(chNr, InstrumentObject.ConvertToHertz(frequency, unit))

    End Sub

    ''' <summary>
    ''' Sets the data display format on the active channel.
    ''' </summary>
    ''' <param name="displayType"></param>
    Public Sub SetDisplayFormat(ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType) Implements IVectorNetworkAnalyzer.SetDisplayFormat
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetDisplayFormat(chNr, displayType)
    End Sub

    ''' <summary>
    ''' Sets the span frequency on the active channel to the specified value.
    ''' </summary>
    ''' <param name="frequency">a <see cref="System.Decimal"/> that indicates calibration frequency.</param>
    ''' <param name="unit">Specifies frequency unit, default to Hertz.</param>
    Public Sub SetFreqSpan(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetFreqSpan
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetSpanFrequency(chNr, InstrumentObject.ConvertToHertz(frequency, unit))
    End Sub

    ''' <summary>
    ''' Sets the hold function.
    ''' </summary>
    ''' <param name="holdMode"></param>
    Public Sub SetHoldFunction(ByVal holdMode As VectorNetworkAnalyzer_Base.HoldMode) Implements IVectorNetworkAnalyzer.SetHoldFunction
        ' No channel is passed for this setting.
        Call MyBase.SetHoldFunction(holdMode)
    End Sub

    ''' <summary>
    ''' Sets the resolution IF bandwidth of the active channel.
    ''' </summary>
    ''' <param name="iFBW"></param>
    Public Sub SetIFBW(ByVal iFBW As VectorNetworkAnalyzer_Base.IFBandwidth) Implements IVectorNetworkAnalyzer.SetIFBW
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetIFBandwidth(chNr, iFBW)
    End Sub

    ''' <summary>
    ''' Sets the resolution IF bandwidth of the active channel.
    ''' </summary>
    ''' <param name="iFBWInHz"></param>
    Public Sub SetIFBW(ByVal iFBWInHz As Long) Implements IVectorNetworkAnalyzer.SetIFBW
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetIFBandwidth(chNr, iFBWInHz)
    End Sub

    ''' <summary>
    ''' Updates properties of the marker on the active channel.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <param name="markerNumber"></param>
    Public Sub SetMarkerState(ByVal markerNumber As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMarkerState
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)


        Call MyBase.SetMarkerState(chNr, markerNumber, state)
    End Sub

    ''' <summary>
    ''' Conducts a marker search for a particular maximum or minimum X axis response value within a sweep.
    ''' </summary>
    ''' <param name="channelNumber"></param>
    ''' <param name="searchType"></param>
    Public Sub SetMarkerSearch(ByVal channelNumber As Integer, ByVal searchType As VectorNetworkAnalyzer_Base.MarkerSearchType) Implements IVectorNetworkAnalyzer.SetMarkerSearch

        ' Uses the given channel, not the active one.
        MyBase.SetMarkerSearch(channelNumber, searchType)

    End Sub

    ''' <summary>
    ''' Sets the X axis value of the marker to support the frequency point of the DUT to be tested on the active channel.
    ''' </summary>
    ''' <param name="markerNumber"></param>
    ''' <param name="xValue"></param>
    Public Sub SetMarkerX(ByVal markerNumber As Integer, ByVal xValue As Decimal) Implements IVectorNetworkAnalyzer.SetMarkerX
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetMarkerXPosition(chNr, markerNumber, xValue)
    End Sub

    ''' <summary>
    ''' Sets the measurement parameter of the active trace number with the specified
    ''' parameter value on the active channel.
    ''' </summary>
    ''' <param name="measParam"></param>
    Public Sub SetMeasurementParameter(ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        Dim chNr As Integer
        Dim trNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Get the active trace number.
        Call MyBase.GetActiveTrace(chNr, trNr)

        Call MyBase.DefineSParameterTrace(chNr, trNr, measParam)
    End Sub

    ''' <summary>
    ''' Sets the measurement parameter of the specified trace number with the specified 
    ''' parameter value on the active channel.
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="measParam"></param>
    Public Sub SetMeasurementParameter(ByVal traceNumber As Integer, ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.DefineSParameterTrace(chNr, traceNumber, measParam)
    End Sub

    ''' <summary>
    ''' Sets the parameter of the active trace number with the specified numerator and denominator 
    ''' parameters on the specified channel.
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <param name="traceNumber"></param>
    ''' <param name="measParam"></param>
    ''' <param name="numerator"></param>
    ''' <param name="denominator"></param>
    ''' <param name="additionalParam"></param>
    Public Sub SetMeasurementParameter(ByVal channel As Integer, ByVal traceNumber As Integer, ByVal measParam As VectorNetworkAnalyzer_Base.MeasurementParameter, ByVal numerator As VectorNetworkAnalyzer_Base.MeasurementParameter, ByVal denominator As VectorNetworkAnalyzer_Base.MeasurementParameter, ByVal additionalParam As VectorNetworkAnalyzer_Base.MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter

        ' Sent to the given channel and trace, not the active ones. numerator and denominator lose
        ' the first character of their enum names, while measParam and additionalParam go out
        ' whole. Renaming any of these enum members changes the command text.
        Me.SendWriteCommand(":CALCulate" & channel & ":PARameter" & traceNumber & ":DEFine " & _
                            measParam.ToString & "," & numerator.ToString.Remove(0, 1) & _
                            "," & denominator.ToString.Remove(0, 1) & "," & additionalParam.ToString)

        ' Add a 100ms delay time
        System.Threading.Thread.Sleep(100)

    End Sub

    ''' <summary>
    ''' Sets the power level of the source on the active channel.
    ''' </summary>
    ''' <param name="powerLevel">A double value that indicate the power level to be used in sweep.</param>
    Public Sub SetPowerLevel(ByVal powerLevel As Double) Implements IVectorNetworkAnalyzer.SetPowerLevel
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        ' Always source 1; the two-argument overload takes the source.
        Call MyBase.SetPowerLevel(chNr, 1, powerLevel)
    End Sub

    ''' <summary>
    ''' Sets the power level of the input source to the VNA.
    ''' </summary>
    ''' <param name="source">Source Input Port (numeric)</param>
    ''' <param name="powerLevel">A double precision power level (0.0 dBm to Max dBm)</param>
    ''' <remarks>The range of the specific source must be determined from the hardware manual</remarks>
    Public Sub SetPowerLevel(ByVal source As Integer, ByVal powerLevel As Double) Implements IVectorNetworkAnalyzer.SetPowerLevel
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetPowerLevel(chNr, source, powerLevel)
    End Sub

    ''' <summary>
    ''' Sets the state of the RF correction on the active channel.
    ''' </summary>
    ''' <param name="state">
    ''' Specifies the state of RF correction to be updated.
    ''' <para><b>on</b> to turn on the state of RF correction on the active channel. 
    ''' </para>
    ''' <para><b>off</b> to turn off the state of RF correction on the active channel. 
    ''' </para>
    ''' </param>
    ''' <remarks></remarks>
    Public Sub SetRFCorrectionState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetRFCorrectionState
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetRFCorrectionState(chNr, state)
    End Sub

    ''' <summary>
    ''' Sets the percentage aperture on the Frequency Axis.
    ''' </summary>
    ''' <param name="smoothingPercent">Is a float number to specify the percentile value.</param>
    ''' <remarks></remarks>
    Public Sub SetSmoothingAperture(ByVal smoothingPercent As Single) Implements IVectorNetworkAnalyzer.SetSmoothingAperture
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetSmoothingAperture(chNr, smoothingPercent)
    End Sub

    ''' <summary>
    ''' Sets the smoothing state of the active channel to on or off.
    ''' </summary>
    ''' <param name="state"></param>
    Public Sub SetSmoothingState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetSmoothingState
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetSmoothingState(chNr, state)
    End Sub

    ''' <summary>
    ''' Sets the sweep start frequency on the active channel to the specified value.
    ''' </summary>
    ''' <param name="frequency">a <see cref="System.Decimal"/> that indicates calibration frequency.</param>
    ''' <param name="unit">Specifies frequency unit, default to Hertz.</param>
    Public Sub SetStartFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetStartFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetStartFrequency(chNr, InstrumentObject.ConvertToHertz(frequency, unit))
    End Sub

    ''' <summary>
    ''' Sets the sweep stop frequency on the active channel to the specified value.
    ''' </summary>
    ''' <param name="frequency">a <see cref="System.Decimal"/> that indicates frequency value.</param>
    ''' <param name="unit">The frequency unit, default to Hertz.</param>
    Public Sub SetStopFreq(ByVal frequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetStopFreq
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetStopFrequency(chNr, InstrumentObject.ConvertToHertz(frequency, unit))
    End Sub

    ''' <summary>
    ''' Sets the number of data points per sweep on the active channel.
    ''' </summary>
    ''' <param name="numOfDataPoint"></param>
    Public Sub SetSweepPoint(ByVal numOfDataPoint As Long) Implements IVectorNetworkAnalyzer.SetSweepPoint
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Convert.ToInt16 throws OverflowException for counts outside -32768 to 32767, so at most
        ' 32767 points can be set through this method.
        Call MyBase.SetSweepPoints(chNr, Convert.ToInt16(numOfDataPoint))
    End Sub

    ''' <summary>
    ''' Sets the number of display traces on the active channel.
    ''' </summary>
    ''' <param name="traceCount"></param>
    Public Sub SetTraceCount(ByVal traceCount As Integer) Implements IVectorNetworkAnalyzer.SetTraceCount
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetTraceCount(chNr, traceCount)
    End Sub

    ''' <summary>
    ''' Sets the data display format on the active channel.
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="displayType">Specifies the type of display needed.</param>
    Public Sub SetTraceFormat(ByVal traceNumber As Integer, ByVal displayType As VectorNetworkAnalyzer_Base.DisplayType) Implements IVectorNetworkAnalyzer.SetTraceFormat
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetTraceFormat(chNr, traceNumber, displayType)

    End Sub

    ''' <summary>
    ''' Sets the trace display layout on the active channel
    ''' </summary>
    ''' <param name="dispLayout"></param>
    Public Sub SetTraceLayout(ByVal dispLayout As VectorNetworkAnalyzer_Base.DisplayLayout) Implements IVectorNetworkAnalyzer.SetTraceLayout
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetTracesLayout(chNr, dispLayout)
    End Sub

    ''' <summary>
    ''' Sets the sweep type of the active channel to Frequency Domain(Linear or Log).
    ''' </summary>
    Public Sub SetFrequencyDomainForActiveChannel()
        Me.SendWriteCommand("FQD")
    End Sub

    ''' <summary>
    ''' Sets the y axis value of each divisions of the specified trace number with the specified 
    ''' y axis value on the active channel.
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="yValue"></param>
    Public Sub SetTracePerDivScale(ByVal traceNumber As Integer, ByVal yValue As Single) Implements IVectorNetworkAnalyzer.SetTracePerDivScale
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetTracePerDivScale(chNr, traceNumber, yValue)
    End Sub


    ''' <summary>
    ''' Sets the y axis value of each divisions of the active trace number with the specified 
    ''' y axis value on the active channel.
    ''' </summary>
    ''' <param name="yValue"></param>
    Public Sub SetTracePerDivScale(ByVal yValue As Single) Implements IVectorNetworkAnalyzer.SetTracePerDivScale
        Dim chNr, trNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Get the active trace number.
        Call MyBase.GetActiveTrace(chNr, trNr)

        Call MyBase.SetTracePerDivScale(chNr, trNr, yValue)

    End Sub

    ''' <summary>
    ''' Sets the active trace number with the specified y axis value on the active channel.
    ''' </summary>
    ''' <param name="yValue"></param>
    Public Sub SetTraceReferenceLevel(ByVal yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferenceLevel
        Dim chNr, trNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Get the active trace number.
        Call MyBase.GetActiveTrace(chNr, trNr)

        Call MyBase.SetTraceReferenceLevel(chNr, trNr, yValue)
    End Sub

    ''' <summary>
    ''' Sets the specified trace number with the specified y axis value on the active channel.
    ''' </summary>
    ''' <param name="traceNumber"></param>
    ''' <param name="yValue"></param>
    Public Sub SetTraceReferenceLevel(ByVal traceNumber As Integer, ByVal yValue As Single) Implements IVectorNetworkAnalyzer.SetTraceReferenceLevel
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        Call MyBase.SetTraceReferenceLevel(chNr, traceNumber, yValue)
    End Sub

    ''' <summary>
    ''' Sets the reference position of the active trace number with the specified Y axis frequency value on the active channel.
    ''' </summary>
    ''' <param name="yValue">An integer value that indicate the Y position.</param>
    Public Sub SetTraceReferencePosition(ByVal yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferencePosition
        Dim chNr As Integer
        Dim trNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        ' Get the active trace number.
        Call MyBase.GetActiveTrace(chNr, trNr)

        Call MyBase.SetTraceReferencePosition(chNr, trNr, yValue)
    End Sub

    ''' <summary>
    ''' Sets the reference position of the specified trace number with the specified Y axis frequency value on the active channel.
    ''' </summary>
    ''' <param name="traceNumber">An integer value that indicate the trace number to perform the action on.</param>
    ''' <param name="yValue">An integer value that indicate the Y position.</param>
    Public Sub SetTraceReferencePosition(ByVal traceNumber As Integer, ByVal yValue As Integer) Implements IVectorNetworkAnalyzer.SetTraceReferencePosition
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)

        Call MyBase.SetTraceReferencePosition(chNr, traceNumber, yValue)
    End Sub

    ''' <summary>
    ''' Triggers a sweep on the active channel.
    ''' </summary>
    Public Sub TriggerSweep() Implements IVectorNetworkAnalyzer.TriggerSweep
        Dim response As String = String.Empty
        ' Sent as a query so that the *OPC? reply is read. The read returns only once the
        ' instrument answers, which IEEE 488.2 places after the preceding commands have completed.
        ' The reply text itself is discarded.
        Me.SendQueryCommand("TRS;WFS;*OPC?", response)
    End Sub
    ''' <summary>
    ''' Triggers a sweep on the active channel, using Wait for Sweep settings.
    ''' </summary>
    Public Sub TriggerSweepAndWait() Implements IVectorNetworkAnalyzer.TriggerSweepAndWait
        ' Identical to TriggerSweep; the wait comes from the *OPC? read there.
        TriggerSweep()
    End Sub

    ''' <summary>
    ''' Sets the state of the IF Auto Gain Function.
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Public Sub SetIFAutoGain(ByVal state As InstrumentObject.State)
        If state = InstrumentObject.State.On Then
            SendWriteCommand("ATGAIN ON")
        Else
            SendWriteCommand("ATGAIN OFF")
        End If
    End Sub
    ''' <summary>
    ''' Gets the state of the IF Auto Gain Function.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetIFAutoGain() As InstrumentObject.State
        Dim response As String = String.Empty
        SendQueryCommand("ATGAIN?", response)
        ' Case-sensitive substring test: any reply containing 'ON' counts as on. 'on', an empty
        ' reply or anything else returns Off.
        If response.Contains("ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    ''' <summary>
    ''' Returns the catalog of a directory on the vna's local hard drive.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetDirectoryCatalog(ByVal path As String) As String
        Dim response As String = String.Empty
        SendQueryCommand(":MMEMory:CATalog? '" & path & "'", response)

        Return response
    End Function

    ''' <summary>
    ''' Loads the named .s1p/.s2p data file as a trace in memory on the VNA.
    ''' The file is assumed to be stored on the C:\ drive of the VNA.
    ''' </summary>
    ''' <param name="dataFileName"></param>
    Public Sub RecallDataFileToActiveTraceMemory(ByVal dataFileName As String) Implements IVectorNetworkAnalyzer.RecallDataFileToActiveTraceMemory
        ' The prefix test is case-sensitive and literal. 'C:\a.s2p' is sent as is, 'data\a.s2p'
        ' becomes 'C:\data\a.s2p', and 'c:\a.s2p' becomes 'C:\c:\a.s2p'. The name goes inside
        ' single quotes unchanged.
        If Left(dataFileName, 3) = "C:\" Then
            SendWriteCommand(":MMEM:LOAD:MDATA '" & dataFileName & "'")
        Else
            SendWriteCommand(":MMEM:LOAD:MDATA 'C:\" & dataFileName & "'")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the file specified.
    ''' </summary>
    ''' <param name="fullPathAndFileName"></param>
    ''' <remarks></remarks>
    Public Sub DeleteFile(ByVal fullPathAndFileName As String) Implements IVectorNetworkAnalyzer.DeleteFile
        MyBase.DeleteFile(fullPathAndFileName)
    End Sub
    ''' <summary>
    ''' Selects the mode for the specified application number and verifies the command has worked.
    ''' </summary>
    ''' <param name="appNumber"></param>
    ''' <remarks>This function is not supported</remarks>
    Public Overridable Sub VerifyAndSelectMode(ByVal appNumber As VectorNetworkAnalyzer_Base.ApplicationNumber, Optional ByVal waitTimeInSec As Integer = 60) Implements IVectorNetworkAnalyzer.VerifyAndSelectMode

    End Sub

    Public Sub GetAttachedDevice(ByRef tblDUTAttached As System.Data.DataTable) Implements IVectorNetworkAnalyzer.GetAttachedDevice

        Throw New NotSupportedException("Unsupported method in MS4640x class.")

    End Sub

    Public Function HasCompoundSN(ByRef compoundSN As String) As Boolean Implements IVectorNetworkAnalyzer.HasCompoundSN

        Throw New NotSupportedException("Unsupported method inMS4640x class.")

    End Function

    Public Function GetTraceDataLogMag(ByVal numOfPoints As Integer, ByRef logMagValue() As Decimal) As String Implements IVectorNetworkAnalyzer.GetTraceDataLogMag
        Dim traceData() As Double = Nothing
        ' Reads the active trace of the active channel through GetTraceDataOnActiveTrace, which
        ' also switches the data block format to ASCII with the FDH1 header.
        GetTraceDataOnActiveTrace(GetActiveChannel(), traceData)

        ' Convert.ToDecimal throws OverflowException on NaN, infinity or values beyond the Decimal
        ' range, and keeps at most 15 significant digits.
        logMagValue = Array.ConvertAll(traceData, Function(x) Convert.ToDecimal(x))
        ' Double.ToString formats with the current culture, so the returned text follows that
        ' culture's decimal separator.
        Dim stringData As String() = Array.ConvertAll(traceData, Function(x) x.ToString())

        Return String.Join(",", stringData)
    End Function

    Public Sub AutoScale() Implements IVectorNetworkAnalyzer.AutoScale
        Dim chNr As Integer

        ' Get the current active channel.
        Call MyBase.GetActiveChannel(chNr)
        MyBase.AutoScaleAllTrace(chNr)
    End Sub

    Public Function GetActiveChannel() As Integer Implements IVectorNetworkAnalyzer.GetActiveChannel
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)

        Return chanNumber
    End Function

    Public Sub SetActiveChannel(ByVal channelNumber As Integer) Implements IVectorNetworkAnalyzer.SetActiveChannel
        Call MyBase.SetActiveChannel(channelNumber)
    End Sub

    Public Sub SetAverageType(ByVal avgType As VectorNetworkAnalyzer_Base.AverageType) Implements IVectorNetworkAnalyzer.SetAverageType
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)

        Call MyBase.SetAverageType(chanNumber, avgType)
    End Sub

    Public Function GetCalibrationCorrectionState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetCalibrationCorrectionState
        Dim chanNumber As Integer
        Dim calCorrectionState As Integer

        Call MyBase.GetActiveChannel(chanNumber)

        ' Reads the same RF correction state that SetRFCorrectionState and
        ' SetCalibrationCorrectionState write.
        Call MyBase.GetRFCorrectionState(chanNumber, calCorrectionState)

        If calCorrectionState = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    Public Sub SetCalibrationCorrectionState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetCalibrationCorrectionState
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)

        Call MyBase.SetRFCorrectionState(chanNumber, state)

    End Sub

    Public Function GetPowerLevel() As Double Implements IVectorNetworkAnalyzer.GetPowerLevel
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)
        Dim responsePwrLevel As Double
        ' Port 1 only; the overload takes a port.
        Call MyBase.GetPowerLevel(chanNumber, 1, responsePwrLevel)
        Return responsePwrLevel
    End Function

    Public Function GetPowerLevel(ByVal vnaPort As Integer) As Double Implements IVectorNetworkAnalyzer.GetPowerLevel
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)

        Dim responsePwrLevel As Double
        Call MyBase.GetPowerLevel(chanNumber, vnaPort, responsePwrLevel)
        Return responsePwrLevel
    End Function

    Public Sub SetPowerCouplingMode(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetPowerCouplingMode
        ' Always source 1. The sent word is the State enum name without its first character, so it
        ' depends on how the State members are spelled. Every change is followed by a 500 ms
        ' pause.
        Me.SendWriteCommand(":SOUR1:POW:PORT:COUP " & state.ToString.Remove(0, 1))
        Threading.Thread.Sleep(500)
    End Sub

    Public Function GetPowerCouplingMode() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetPowerCouplingMode
        Dim response As String = String.Empty
        Me.SendQueryCommand(":SOUR1:POW:PORT:COUP?", response)
        Dim respNum As Integer = 0
        ' Integer.TryParse sets respNum to 0 when the reply is not an integer, so an unreadable
        ' reply reports Off.
        Integer.TryParse(response, respNum)

        If respNum = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Sub RecallCalibrationFile(ByVal calFileName As String) Implements IVectorNetworkAnalyzer.RecallCalibrationFile
        Dim resp As String = String.Empty

        ' LoadDataFile is followed by an *OPC? query, so this returns only after the instrument
        ' answers. The reply is not examined: the call waits for completion but does not check
        ' whether the load succeeded.
        Call MyBase.LoadDataFile(calFileName)

        ' Check if load cal file was successfull
        Call WaitOperationComplete()
    End Sub

    Public Sub WaitOperationComplete()
        ' Wait for the pending operation to complete
        Dim resp As String = String.Empty
        ' Returns once the *OPC? reply has been read. The reply text is discarded.
        Call SendQueryCommand("*OPC?", resp)
    End Sub

    Public Sub SaveCalibrationFile(ByVal calFileName As String) Implements IVectorNetworkAnalyzer.SaveCalibrationFile

        Call MyBase.StoreDataFile(calFileName)

    End Sub

    Public Sub GetFrequencyAndTraceForDualDisplayTypeOnActiveChannel(ByRef frequencyListResult() As Double, ByRef upperTraceResult() As Double, ByRef lowerTraceResult() As Double)

        ' The point count is read from the active channel before any data is requested, and both
        ' replies are checked against it.
        Dim expectedNumOfPoints As Integer = Convert.ToInt32(GetSweepPoint())

        Dim frequencyDataPoints As String()
        Dim UpperAndLowerTraceDataPoint As String()

        'Read the frequency values
        Dim SCPItoReadTheFrequencyData As String = String.Empty
        ' FMT0 and FDH1 are the same settings that SetDataBlockAsciiEnhancementState(Off) and
        ' SetDataBlockHeaderType(FDH1) send. They stay in force on the instrument after this
        ' method returns.
        Me.SendQueryCommand("FMA;FMT0;FDH1;OFV", SCPItoReadTheFrequencyData)

        'Read the upper and lower trace values
        Dim SCPItoReadTheLowerAndUpperTraceData As String = String.Empty
        ' The trace reply interleaves the two traces point by point: upper 0, lower 0, upper 1,
        ' lower 1 and so on. It must therefore hold exactly twice the point count.
        Me.SendQueryCommand("DPR1;OFD", SCPItoReadTheLowerAndUpperTraceData)

        ' Split the string containing the frequency data.
        frequencyDataPoints = Split(SCPItoReadTheFrequencyData, ",")

        If frequencyDataPoints.Length <> expectedNumOfPoints Then
            Throw New InstrumentException("Trace point count not equal to " & expectedNumOfPoints)
        End If

        ' Split the string containing the trace data.
        UpperAndLowerTraceDataPoint = Split(SCPItoReadTheLowerAndUpperTraceData, ",")

        ' Example: 201 points need 201 frequency fields and 402 trace fields. Any other split
        ' count throws before parsing starts, and the message quotes 201 in both cases.
        If UpperAndLowerTraceDataPoint.Length <> expectedNumOfPoints * 2 Then
            Throw New InstrumentException("Trace point count not equal to " & expectedNumOfPoints)
        End If

        Try

            ' The valid frequency data begins after <num1>
            Dim length1Start As Integer = 2 + CInt(Mid(frequencyDataPoints(0), 2, 1))
            ' Only element 0 of each reply carries the block header. The second character is read
            ' as the number of length digits, and the two leading characters plus that many digits
            ' are skipped. Example: '#30121.0E+07' has 12 characters and the digit '3', so the
            ' start is 5 and Right keeps the last 7 characters, '1.0E+07'.
            Dim Udatalength1Start As Integer = 2 + CInt(Mid(UpperAndLowerTraceDataPoint(0), 2, 1))

            Dim frequencyDataPointsList As New List(Of Double)
            Dim FreqAndLowerTrace As New List(Of Double)
            Dim FreqAndUpperTrace As New List(Of Double)
            'Parse the first trace value from the strings array as double
            frequencyDataPointsList.Add(Convert.ToDouble(Right(frequencyDataPoints(0), frequencyDataPoints(0).Length - length1Start)))
            FreqAndUpperTrace.Add(Convert.ToDouble(Right(UpperAndLowerTraceDataPoint(0), UpperAndLowerTraceDataPoint(0).Length - Udatalength1Start)))
            ' The lower value of point 0 is element 1, which has no header to strip.
            FreqAndLowerTrace.Add(Convert.ToDouble(UpperAndLowerTraceDataPoint(1)))

            For i As Integer = 1 To expectedNumOfPoints - 1
                Dim index As Integer = frequencyDataPoints(i).IndexOf(vbLf)

                If index > 0 Then
                    frequencyDataPoints(i) = frequencyDataPoints(i).Substring(0, index)
                End If

                frequencyDataPointsList.Add(Convert.ToDouble(frequencyDataPoints(i)))

                index = UpperAndLowerTraceDataPoint((2 * i)).IndexOf(vbLf)
                If index > 0 Then
                    UpperAndLowerTraceDataPoint(2 * i) = UpperAndLowerTraceDataPoint((2 * i)).Substring(0, index)
                End If
                FreqAndUpperTrace.Add(Convert.ToDouble(UpperAndLowerTraceDataPoint((2 * i))))

                index = UpperAndLowerTraceDataPoint((2 * i + 1)).IndexOf(vbLf)
                If index > 0 Then
                    UpperAndLowerTraceDataPoint(2 * i + 1) = UpperAndLowerTraceDataPoint((2 * i + 1)).Substring(0, index)
                End If
                FreqAndLowerTrace.Add(Convert.ToDouble(UpperAndLowerTraceDataPoint((2 * i + 1))))
            Next

            'copy from this temp list to output
            frequencyListResult = frequencyDataPointsList.ToArray
            upperTraceResult = FreqAndUpperTrace.ToArray
            lowerTraceResult = FreqAndLowerTrace.ToArray

        Catch ex As Exception
            ' Header, index and parse failures inside the Try are all wrapped here. The three
            ' output arrays are assigned only after every point has parsed, so on failure the
            ' caller's arrays keep their previous contents.
            Throw New InstrumentException("Error while parsing trace data pairs", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Write the active channel trace data to a S2P file.
    ''' </summary>
    ''' <param name="s2pFileName">The file to write to</param>
    ''' <param name="fileFormat">The file format to use</param>
    ''' <exception cref="InstrumentException"></exception>
    ''' <remarks>This method was copied over from the Rendalor_MS4440A based instrument
    ''' TheS2PFIleFormat was adjusted for the correct instrument</remarks>
    Public Sub ExportS2PFile(ByVal s2pFileName As String, ByVal fileFormat As S2PFileFormat)
        Dim SCPItoreadTheTraceData As String = String.Empty

        'Set the export format to S2P
        SCPItoreadTheTraceData = ":FORM:SNP:PAR "
        ' A fileFormat value outside the three members matches no Case, so the command is sent
        ' with nothing after 'PAR '.
        Select Case fileFormat
            Case S2PFileFormat.LogMagAndPhase
                SCPItoreadTheTraceData += "LOGPH"
            Case S2PFileFormat.LinearMagAndPhase
                SCPItoreadTheTraceData += "LINPH"
            Case S2PFileFormat.RealImaginary
                SCPItoreadTheTraceData += "REIM"
        End Select

        SendWriteCommand(SCPItoreadTheTraceData)

        ' Make a trace selected trace and wait for the sweep to complete
        SCPItoreadTheTraceData = String.Empty
        ' The reply is one IEEE 488.2 definite-length block: '#', one digit n, n digits giving the
        ' data length, then the data.
        Me.SendQueryCommand("TRS;WFS;OS2P", SCPItoreadTheTraceData)

        ' Parse the data to get the snp trace data block
        Dim charByte As String = GetChar(SCPItoreadTheTraceData, 2)
        ' GetChar is 1-based, so this is the digit right after '#'. Example: '#3012' followed by
        ' 12 data characters gives lenDigits 3, len 12 from Substring(2, 3), and the data from
        ' index 5 for 12 characters. A reply shorter than the stated length makes Substring throw
        ' ArgumentOutOfRangeException.
        Dim lenDigits As Integer = Convert.ToInt32(charByte)
        Dim len As Integer = Convert.ToInt32(SCPItoreadTheTraceData.Substring(2, lenDigits))
        Dim snpData As String = SCPItoreadTheTraceData.Substring(lenDigits + 2, len)

        ' Split the data up by rows
        Dim splitter1 As String = snpData
        Dim rowSplit() As String = splitter1.Split(vbCrLf)

        ' StreamWriter(path) creates or overwrites the file and writes UTF-8 without a byte order
        ' mark.
        Dim iFile As New StreamWriter(s2pFileName)

        ' Write the table rows to the file
        For Each currentRow As String In rowSplit
            ' Write adds nothing between rows, so the file holds only the characters that survive
            ' the split, back to back.
            iFile.Write(currentRow)
        Next

        iFile.Close()
    End Sub

    Public Sub SetChannelsLayout(ByVal dispLayout As VectorNetworkAnalyzer_Base.DisplayLayout)
        Call MyBase.SetChannelsLayout(dispLayout)
    End Sub

    Public Sub SetReceiverParamState(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetReceiverParamState
        Call MyBase.SetReceiverParamState(userDefinedReceiver, state)
    End Sub

    Public Function GetReceiverParamState(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetReceiverParamState
        Dim responseState As Integer = 0
        Call MyBase.GetReceiverParamState(userDefinedReceiver, responseState)
        If responseState = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Sub PerformReceiverCal(ByVal userDefinedReceiver As VectorNetworkAnalyzer_Base.TraceUserDefined, ByVal drivePort As Integer) Implements IVectorNetworkAnalyzer.PerformReceiverCal
        Call MyBase.PerformReceiverCalibration(userDefinedReceiver, drivePort)
    End Sub

    Public Sub SetFlatPowerState(ByVal port As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetFlatPowerState
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)
        Call MyBase.SetFlatPowerState(chanNumber, port, state)
    End Sub

    Public Function GetFlatPowerState(ByVal port As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetFlatPowerState
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)
        Dim responseState As Integer = 0
        Call MyBase.GetFlatPowerState(chanNumber, port, responseState)
        If responseState = 1 Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Sub SetFlatPowerTarget(ByVal port As Integer, ByVal power As Double) Implements IVectorNetworkAnalyzer.SetFlatPowerTarget
        Dim chanNumber As Integer = 0

        Call MyBase.GetActiveChannel(chanNumber)
        Call MyBase.SetFlatPowerTarget(chanNumber, port, power)
    End Sub

    Public Function GetFlatPowerTarget(ByVal port As Integer) As Double Implements IVectorNetworkAnalyzer.GetFlatPowerTarget
        Dim chanNumber As Integer

        Call MyBase.GetActiveChannel(chanNumber)
        Dim responseTarget As Double = 0.0
        Call MyBase.GetFlatPowerTarget(chanNumber, port, responseTarget)
        Return responseTarget
    End Function

    Public Sub LoadFlatCoeff(ByVal FlatPowerCalFile As String) Implements IVectorNetworkAnalyzer.LoadFlatCoeff
        Call MyBase.LoadFlatCoeff(FlatPowerCalFile)
    End Sub

    Public Function PerformFlatPower(ByVal port As Integer, ByVal waitBeforeCheckingStatusSec As Integer) As Integer
        ' Starts the flat power collection on the active channel for port, then sleeps
        ' waitBeforeCheckingStatusSec seconds on the calling thread. After that it queries *OPC?,
        ' as WaitOperationComplete does. Zero queries at once. Any negative number of seconds gives
        ' a negative millisecond count, and Thread.Sleep throws ArgumentOutOfRangeException.
        Dim chanNumber As Integer
        Dim responseInteger As Integer

        'Get the active channel.
        Call MyBase.GetActiveChannel(chanNumber)

        'Perform Flat Power 
        Me.SendWriteCommand(":SOUR" & chanNumber & ":POW:PORT" & port & ":CORR:COLL")

        ' Wait before reading the status of the flat power operation
        System.Threading.Thread.Sleep(waitBeforeCheckingStatusSec * 1000)

        ' Query Status
        Dim responseString As String
        responseString = String.Empty

        ' Get Status
        Me.SendQueryCommand("*OPC?", responseString)

        ' A reply that is not an integer returns -1.
        If Not Integer.TryParse(responseString, responseInteger) Then responseInteger = -1


        'Return the actual status of doing the flatpower operation
        Return responseInteger

    End Function

    Public Overridable Sub StoreFlatPowerCal(ByVal flatPowerCalFile As String, ByVal portNumber As Integer) Implements IVectorNetworkAnalyzer.StoreFlatPowerCal
        ' Same C:\ prefix rule as RecallDataFileToActiveTraceMemory. Example: port 2 and 'flat1'
        ' give ":MMEM:STOR:FLAT2 'C:\flat1'".
        If Left(flatPowerCalFile, 3) = "C:\" Then
            Me.SendWriteCommand(":MMEM:STOR:FLAT" & portNumber.ToString & " '" & flatPowerCalFile & "'")
        Else
            Me.SendWriteCommand(":MMEM:STOR:FLAT" & portNumber.ToString & " 'C:\" & flatPowerCalFile & "'")
        End If

    End Sub

    ''' <summary>
    ''' Loads MFCG Power Sweep linear power mode corrected table of power correction coefficients.
    ''' </summary>
    ''' <param name="powerCoeffCalFile">File Name to load</param>
    ''' <remarks>
    ''' <note>When the instrument is unable to find the file, it will return an error 
    ''' -256, "File name error, could not find the calibration files."</note>
    ''' 
    ''' <example>The following is the script to run the method.
    ''' <code language="VB">
    ''' <![CDATA[
    ''' Call LoadMFCGLinCoeff("MAU_1_Coeff.lin")
    ''' Call LoadMFCGLinCoeff("MAU_2_Coeff.lin")
    ''' ]]>
    ''' </code>
    ''' </example>
    ''' </remarks>
    Public Sub LoadMFCGLinCoeff(ByVal powerCoeffCalFile As String) Implements IVectorNetworkAnalyzer.LoadMFCGLinCoeff
        ' No C:\ prefix is added here; the name goes out as given, inside single quotes.
        Call Me.SendWriteCommand(":MMEM:LOAD:LIN " & "'" & powerCoeffCalFile & "'")
    End Sub

    Public Overridable Function GetMFCGPowerCorrState(ByVal portNumber As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMFCGPowerCorrState
        Dim linearCorr As String = ""

        Call Me.SendQueryCommand(":SOUR1:POW:PORT" & portNumber.ToString & ":LIN:CORR:STAT?", linearCorr)
        ' Always ':SOUR1'. Enum.Parse is case-sensitive and ignores surrounding whitespace. It
        ' accepts a numeric string as the underlying value, even one with no defined member, and
        ' throws ArgumentException for any other unmatched text.
        Return CType([Enum].Parse(GetType(InstrumentObject.State), linearCorr), InstrumentObject.State)
    End Function

    Public Sub ClearAllMultiSource(ByVal channel As Integer) Implements IVectorNetworkAnalyzer.ClearAllMultiSource
        MyBase.ClearAllMultiSource(channel)
    End Sub

    Public Sub SetMultiSourceState(ByVal channel As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceState
        If state = InstrumentObject.State.On Then
            ' The external RF setting always targets SENSe1 and SOUR1, whatever channel is passed;
            ' only the OFFS command uses channel. It goes through SendWriteOPCCommand, so on GPIB
            ' the OFFS command is sent only after completion.
            Me.SendWriteOPCCommand(":SENSe1:SOUR1:EXT:RF 1")
            Me.SendWriteCommand(":SENS" & channel & ":OFFS ON")
        Else
            Me.SendWriteOPCCommand(":SENSe1:SOUR1:EXT:RF 0")
            Me.SendWriteCommand(":SENS" & channel & ":OFFS OFF")
        End If
    End Sub

    Public Function GetMultiSourceState(ByVal channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceState
        Dim response As String = String.Empty
        Me.SendQueryCommand(":SENS" & channel & ":OFFS?", response)
        ' Either "1" or "ON" anywhere in the reply gives On; anything else gives Off.
        If response.Contains("1") Or response.Contains("ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If
    End Function

    Public Sub SetMultiSourceLastDefinedReceiverMultiplier(ByVal channel As Integer, ByVal rcvrMultiplier As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedReceiverMultiplier
        MyBase.SetMultiSourceLastDefinedReceiverMultiplier(channel, rcvrMultiplier)
    End Sub

    Public Function GetMultiSourceLastDefinedReceiverMultiplier(ByVal channel As Integer) As Integer Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedReceiverMultiplier
        Dim response As Integer = 0
        MyBase.GetMultiSourceLastDefinedReceiverMultiplier(channel, response)
        Return response
    End Function

    Public Sub SetMultiSourceLastDefinedReceiverSourceMultiplier(ByVal channel As Integer, ByVal rcvrSrcRcvrMultiplier As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedReceiverSourceMultiplier
        MyBase.SetMultiSourceLastDefinedReceiverSourceMultiplier(channel, rcvrSrcRcvrMultiplier)
    End Sub

    Public Function GetMultiSourceLastDefinedReceiverSourceMultiplier(ByVal channel As Integer) As Integer Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedReceiverSourceMultiplier
        Dim response As Integer = 0
        MyBase.GetMultiSourceLastDefinedReceiverSourceMultiplier(channel, response)
        Return response
    End Function

    Public Sub SetMultiSourceLastDefinedStartFrequency(ByVal channel As Integer, ByVal frequency As Decimal) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedStartFrequency
        MyBase.SetMultiSourceLastDefinedStartFrequency(channel, Convert.ToDouble(frequency))
        'Add a 1500ms delay time
        System.Threading.Thread.Sleep(1500)
    End Sub

    Public Function GetMultiSourceLastDefinedStartFrequency(ByVal channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedStartFrequency
        Dim response As Double = 0.0
        MyBase.GetMultiSourceLastDefinedStartFrequency(channel, response)
        Return Convert.ToDecimal(response)
    End Function

    Public Sub SetMultiSourceLastDefinedStopFrequency(ByVal channel As Integer, ByVal frequency As Decimal) Implements IVectorNetworkAnalyzer.SetMultiSourceLastDefinedStopFrequency
        MyBase.SetMultiSourceLastDefinedStopFrequency(channel, Convert.ToDouble(frequency))
        'Add a 1500ms delay time
        System.Threading.Thread.Sleep(1500)
    End Sub

    Public Function GetMultiSourceLastDefinedStopFrequency(ByVal channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetMultiSourceLastDefinedStopFrequency
        Dim response As Double = 0.0
        MyBase.GetMultiSourceLastDefinedStopFrequency(channel, response)
        Return Convert.ToDecimal(response)
    End Function

    Public Sub SetMultiSourceDone(ByVal channel As Integer) Implements IVectorNetworkAnalyzer.SetMultiSourceDone
        MyBase.SetMultiSourceDone(channel)
        'Add a 1500ms delay time
        System.Threading.Thread.Sleep(1500)
    End Sub

    Public Sub SetInternalMultiSourceState(ByVal channel As Integer, ByVal source As Integer, ByVal state As VectorNetworkAnalyzer_Base.MSourceInternalSourceState) Implements IVectorNetworkAnalyzer.SetInternalMultiSourceState
        Dim Query As String = String.Empty

        ' Any state other than ACT or INAC, including an undefined value, sends AUTO.
        If state = VectorNetworkAnalyzer_Base.MSourceInternalSourceState.ACT Then
            Query = ":SENS" + channel.ToString + ":OFFS:INT" + source.ToString + ":STAT ACT"
        ElseIf state = VectorNetworkAnalyzer_Base.MSourceInternalSourceState.INAC Then
            Query = ":SENS" + channel.ToString + ":OFFS:INT" + source.ToString + ":STAT INAC"
        Else
            Query = ":SENS" + channel.ToString + ":OFFS:INT" + source.ToString + ":STAT AUTO"
        End If

        Me.SendWriteCommand(Query)

        'Add a 1500ms delay time
        System.Threading.Thread.Sleep(1500)

    End Sub

    Public Function GetInternalMultiSourceState(ByVal channel As Integer, ByVal source As Integer) As VectorNetworkAnalyzer_Base.MSourceInternalSourceState Implements IVectorNetworkAnalyzer.GetInternalMultiSourceState
        Dim response As String = String.Empty

        Me.SendQueryCommand(":SENS" + channel.ToString + ":OFFS:INT" + source.ToString + ":STAT?", response)

        ' The reply is trimmed and upper-cased before comparing. Anything other than ACT, ACTIVE,
        ' INAC or INACTIVE, including an empty reply, reports AUTO.
        If response.Trim.ToUpper = "ACT" Or
            response.Trim.ToUpper = "ACTIVE" Then
            Return VectorNetworkAnalyzer_Base.MSourceInternalSourceState.ACT
        ElseIf response.Trim.ToUpper = "INAC" Or
            response.Trim.ToUpper = "INACTIVE" Then
            Return VectorNetworkAnalyzer_Base.MSourceInternalSourceState.INAC
        Else
            Return VectorNetworkAnalyzer_Base.MSourceInternalSourceState.AUTO
        End If
    End Function

    Public Sub SetMultiSourceReceiverCWState(ByVal channel As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceReceiverCWState
        If state = InstrumentObject.State.On Then
            Me.SendWriteCommand(":SENS" & channel & ":OFFS:RECE:CW ON")
        Else
            Me.SendWriteCommand(":SENS" & channel & ":OFFS:RECE:CW OFF")
        End If
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetMultiSourceReceiverCWState(ByVal channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceReceiverCWState
        Dim response As String = String.Empty

        Me.SendQueryCommand(":SENS" & channel & ":OFFS:RECE:CW?", response)

        ' Substring tests: a reply containing '1' anywhere or the upper-case 'ON' counts as on, so
        ' '10' also reports On. GetMultiSourceReceiverSourceCWState uses the same rule.
        If response.Contains("1") Or response.Contains("ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    Public Sub SetMultiSourceReceiverSourceCWState(ByVal channel As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetMultiSourceReceiverSourceCWState
        If state = InstrumentObject.State.On Then
            Me.SendWriteCommand(":SENS" & channel & ":OFFS:RCVS:CW ON")
        Else
            Me.SendWriteCommand(":SENS" & channel & ":OFFS:RCVS:CW OFF")
        End If
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetMultiSourceReceiverSourceCWState(ByVal channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetMultiSourceReceiverSourceCWState
        Dim response As String = String.Empty

        Me.SendQueryCommand(":SENS" & channel & ":OFFS:RCVS:CW?", response)

        If response.Contains("1") Or response.Contains("ON") Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    Public Overridable Sub SetMultiSourceReceiverDivisor(ByVal channel As Integer, ByVal div As Integer)
        Me.SendWriteCommand(":SENS" & channel & ":OFFS:RECE:FREQ:DIV " & div)
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Overridable Function GetMultiSourceReceiverDivisor(ByVal channel As Integer) As Integer
        Dim response As String = String.Empty
        Me.SendQueryCommand(":SENS" & channel & ":OFFS:RECE:FREQ:DIV?", response)
        ' Convert.ToInt32 throws FormatException on an empty or non-numeric reply and
        ' OverflowException outside the Integer range.
        Return Convert.ToInt32(response.Trim)
    End Function

    Public Sub SetExternalSourceState(ByVal channel As Integer, ByVal source As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetExternalSourceState
        Dim Query As String = String.Empty

        If state = InstrumentObject.State.On Then
            Query = ":SENS" + channel.ToString + ":SOUR" + source.ToString + ":EXT:STAT ON"
        Else
            Query = ":SENS" + channel.ToString + ":SOUR" + source.ToString + ":EXT:STAT OFF"
        End If

        Me.SendWriteCommand(Query)

        'Add a 500ms delay time
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetExternalSourceState(ByVal channel As Integer, ByVal source As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetExternalSourceState
        Dim response As String = "0"

        Me.SendQueryCommand(":SENS" + channel.ToString + ":SOUR" + source.ToString + ":EXT:STAT?", response)

        ' '1' is compared after trimming. 'ON' is compared case-insensitively but against the
        ' untrimmed reply, so it matches only with no surrounding whitespace or line end.
        If response.Trim = "1" Or response.ToUpper = "ON" Then
            Return InstrumentObject.State.On
        Else
            Return InstrumentObject.State.Off
        End If

    End Function

    Public Sub SetExternalSourcePower(ByVal source As Integer, ByVal powerLevel As Double) Implements IVectorNetworkAnalyzer.SetExternalSourcePower
        Dim Query As String = String.Empty

        ' Double.ToString formats with the current culture.
        Query = ":SOUR" + source.ToString + ":EXT:POW " + powerLevel.ToString

        Me.SendWriteCommand(Query)

        'Add a 500ms delay time
        System.Threading.Thread.Sleep(500)

    End Sub

    Public Function GetExternalSourcePower(ByVal source As Integer) As Double Implements IVectorNetworkAnalyzer.GetExternalSourcePower
        Dim response As String = "0"

        Me.SendQueryCommand(":SOUR" + source.ToString + ":EXT:POW?", response)

        Dim pow As Double = 0.0

        ' TryParse leaves pow at 0 on failure, so an unreadable reply returns 0.0, the same as a
        ' real reading of zero.
        Double.TryParse(response, pow)

        Return pow
    End Function

    Public Sub ClearErrorQueue() Implements IVectorNetworkAnalyzer.ClearErrorQueue
        MyBase.ClearErrorQueue()
    End Sub

    Public Function GetErrorQueue() As String Implements IVectorNetworkAnalyzer.GetErrorQueue
        Dim errorCount As Integer
        Dim errQueue As New Text.StringBuilder
        Call MyBase.GetErrorQueue(errQueue, 500, errorCount)

        Dim response As String = ""

        response = errQueue.ToString()

        Return response.Trim

    End Function

    Public Function GetSystemError() As String Implements IVectorNetworkAnalyzer.GetSystemError
        Dim response As String = String.Empty
        ' Returned untrimmed, unlike GetErrorQueue.
        Call SendQueryCommand(":SYSTem:ERRor:NEXt?", response)
        Return response
    End Function

    Public Sub SetAutoIfCalState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetAutoIfCalState
        If state = InstrumentObject.State.On Then
            Me.SendWriteCommand(":SYST:IFC:AUT ON")
        Else
            Me.SendWriteCommand(":SYST:IFC:AUT OFF")
        End If
        System.Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' Sets the data block header type for ascii/binary trace data.
    ''' </summary>
    ''' <param name="headerType">Specifies the header type</param>    
    ''' <remarks></remarks>
    Public Sub SetDataBlockHeaderType(ByVal headerType As VectorNetworkAnalyzer_Base.DataBlockHeaderType) Implements IVectorNetworkAnalyzer.SetDataBlockHeaderType
        ' The enum member name is the whole command: FDH1 sends 'FDH1'. Renaming a member changes
        ' what the instrument receives.
        Call Me.SendWriteCommand(headerType.ToString)
    End Sub

    ''' <summary>
    ''' Gets the data block header type
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBlockHeaderType() As VectorNetworkAnalyzer_Base.DataBlockHeaderType Implements IVectorNetworkAnalyzer.GetDataBlockHeaderType
        Dim response As String = String.Empty

        Call SendQueryCommand("FDHX?", response)

        ' The reply must spell a DataBlockHeaderType member exactly, apart from case-sensitive
        ' matching and trimmed whitespace, or Enum.Parse throws ArgumentException.
        Return CType([Enum].Parse(GetType(VectorNetworkAnalyzer_Base.DataBlockHeaderType), response), VectorNetworkAnalyzer_Base.DataBlockHeaderType)
    End Function

    ''' <summary>
    ''' Sets the data block format
    ''' </summary>
    ''' <param name="blockFormat"></param>
    ''' <remarks></remarks>
    Public Sub SetDataBlockFormat(ByVal blockFormat As VectorNetworkAnalyzer_Base.DataBlockFormat) Implements IVectorNetworkAnalyzer.SetDataBlockFormat
        ' Anything other than ASC and BIN_64Bit, including undefined values, selects 32-bit
        ' floating point.
        If blockFormat = VectorNetworkAnalyzer_Base.DataBlockFormat.ASC Then
            Call MyBase.SetDataFormat(VectorNetworkAnalyzer_Base.DataFormat.ASCii)
        ElseIf blockFormat = VectorNetworkAnalyzer_Base.DataBlockFormat.BIN_64Bit Then
            Call MyBase.SetDataFormat(VectorNetworkAnalyzer_Base.DataFormat.Floating_64bit)
        Else
            'BINARY 4 bytes (32 bits) format
            Call MyBase.SetDataFormat(VectorNetworkAnalyzer_Base.DataFormat.Floating_32bit)
        End If
    End Sub

    ''' <summary>
    ''' Gets the data block format
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBlockFormat() As VectorNetworkAnalyzer_Base.DataBlockFormat Implements IVectorNetworkAnalyzer.GetDataBlockFormat
        Dim resp As Integer = 0

        Call MyBase.GetDataFormat(resp)

        ' Only 0, 1 and 2 are mapped; any other code throws with the raw value.
        If resp = 0 Then
            Return VectorNetworkAnalyzer_Base.DataBlockFormat.ASC
        ElseIf resp = 1 Then
            Return VectorNetworkAnalyzer_Base.DataBlockFormat.BIN_64Bit
        ElseIf resp = 2 Then
            Return VectorNetworkAnalyzer_Base.DataBlockFormat.BIN_32Bit
        Else
            Throw New InstrumentException("Query response is invalid",
                                              New ArgumentException("Response: " & resp, "DataBlockFormat"))
        End If


    End Function

    ''' <summary>
    ''' Sets the ASCII Enhancement function state
    ''' </summary>
    ''' <param name="state">Specifies the state to use</param>
    ''' <remarks>Only applies to ASCII data blocks</remarks>
    Public Sub SetDataBlockAsciiEnhancementState(ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetDataBlockAsciiEnhancementState
        If state = InstrumentObject.State.On Then
            Call Me.SendWriteCommand("FMT1")
        Else
            Call Me.SendWriteCommand("FMT0")
        End If
    End Sub
    ''' <summary>
    ''' Gets the ASCII Enhancement function state
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDataBlockAsciiEnhancementState() As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetDataBlockAsciiEnhancementState
        Dim response As String = String.Empty

        Call SendQueryCommand("FMTX?", response)

        Dim trimedVal As String = response.Trim().ToUpper
        ' Only an exact 'FMT0' or 'FMT1' after trimming and upper-casing is accepted; anything
        ' else throws with the raw reply.
        If trimedVal = "FMT0" Then
            Return InstrumentObject.State.Off
        ElseIf trimedVal = "FMT1" Then
            Return InstrumentObject.State.On
        Else
            Throw New InstrumentException("Query response is invalid",
                                              New ArgumentException("Response: " & response, "State"))
        End If
    End Function

    ''' <summary>
    ''' Get the frequency points in Hz from the VNA
    ''' </summary>
    ''' <param name="channel">Channel number</param>
    ''' <param name="frequencyListResult">Array that will store the returned frequency values</param>
    ''' <remarks>The data block format, ASCII enhancement and header type are set by this method.</remarks>
    Public Sub GetFrequencyPointsValuesOnActiveTrace(ByVal channel As Integer, ByRef frequencyListResult() As Double) Implements IVectorNetworkAnalyzer.GetFrequencyPointsValuesOnActiveTrace

        ' The expected count is the active channel's, while the query below goes to channel. The
        ' two must have the same number of points, or the count check throws.
        Dim expectedNumOfPoints As Integer = Convert.ToInt32(GetSweepPoint())

        ' These three settings stay in force on the instrument after the method returns. Code that
        ' later reads binary blocks has to set the format again.
        SetDataBlockFormat(VectorNetworkAnalyzer_Base.DataBlockFormat.ASC)
        SetDataBlockAsciiEnhancementState(InstrumentObject.State.Off)
        SetDataBlockHeaderType(VectorNetworkAnalyzer_Base.DataBlockHeaderType.FDH1)

        ' Read the frequency data points
        ' Response: <num><len><numData1,..,numDataN>
        ' Where: <num> is The first digit, and indicates the number of characters in <len>, starting with the second digit.
        '           <len> is The data to be read.
        '            <numData1,..,numDataN> are the actual data to be extracted
        Dim SCPItoReadTheFrequencyData As String = String.Empty
        Call SendQueryCommand(":SENS" & channel & ":FREQ:DATA?", SCPItoReadTheFrequencyData)

        ' Split the string containing the frequency data.
        Dim frequencyDataPoints As String() = Split(SCPItoReadTheFrequencyData, ",")

        If frequencyDataPoints.Length <> expectedNumOfPoints Then
            Throw New InstrumentException("Trace point count not equal to " & expectedNumOfPoints)
        End If

        ' The valid frequency data begins after <num1>
        Dim length1Start As Integer = 2 + CInt(Mid(frequencyDataPoints(0), 2, 1))

        ' Element 0 is parsed outside the Try, so a malformed header surfaces as the conversion's
        ' own exception rather than as InstrumentException; an empty header digit, for example,
        ' raises InvalidCastException from CInt. The header digit is taken from the second
        ' character, not the first.
        Dim frequencyDataPointsList As New List(Of Double)
        'Parse the first trace value from the strings array as double
        frequencyDataPointsList.Add(Convert.ToDouble(Right(frequencyDataPoints(0), frequencyDataPoints(0).Length - length1Start)))

        Try

            For i As Integer = 1 To expectedNumOfPoints - 1
                Dim index As Integer = frequencyDataPoints(i).IndexOf(vbLf)

                If index > 0 Then
                    frequencyDataPoints(i) = frequencyDataPoints(i).Substring(0, index)
                End If

                frequencyDataPointsList.Add(Convert.ToDouble(frequencyDataPoints(i)))

            Next

            'copy from this temp list to output
            frequencyListResult = frequencyDataPointsList.ToArray

        Catch ex As Exception
            ' frequencyListResult is assigned only after every point has parsed, so on failure it
            ' keeps its previous value.
            Throw New InstrumentException("Error while parsing frequency point list", ex)

        End Try


    End Sub

    ''' <summary>
    ''' Get data of the active trace on the specified channel.
    ''' </summary>
    ''' <param name="channel">The active trace on the specified channel.</param>
    ''' <param name="traceResult">The trace result.</param>
    ''' <remarks></remarks>
    Public Sub GetTraceDataOnActiveTrace(ByVal channel As Integer, ByRef traceResult() As Double) Implements IVectorNetworkAnalyzer.GetTraceDataOnActiveTrace


        ' As in GetFrequencyPointsValuesOnActiveTrace, the expected count comes from the active
        ' channel, whatever channel is passed.
        Dim expectedNumOfPoints As Integer = Convert.ToInt32(GetSweepPoint())

        SetDataBlockFormat(VectorNetworkAnalyzer_Base.DataBlockFormat.ASC)
        SetDataBlockAsciiEnhancementState(InstrumentObject.State.Off)
        SetDataBlockHeaderType(VectorNetworkAnalyzer_Base.DataBlockHeaderType.FDH1)

        Dim SCPItoReadTheTraceData As String = String.Empty
        ' The check below expects exactly one comma-separated field per point.
        Me.SendQueryCommand(":CALCulate" & channel & ":DATA:FDATa?", SCPItoReadTheTraceData)

        ' Split the string containing the trace data.
        Dim traceDataPoints() As String = Split(SCPItoReadTheTraceData, ",")

        If traceDataPoints.Length <> expectedNumOfPoints Then
            Throw New InstrumentException("Trace point count not equal to " & expectedNumOfPoints)
        End If

        Dim length1Start As Integer

        ' The valid data begins after <num1>
        Dim tracedataList As New List(Of Double)

        ' Also parsed outside the Try, so a bad header raises the conversion's own exception.
        length1Start = 2 + CInt(Mid(traceDataPoints(0), 2, 1))

        'Parse the first trace value from the strings array as double
        tracedataList.Add(Convert.ToDouble(Right(traceDataPoints(0), traceDataPoints(0).Length - length1Start)))

        Try
            For i As Integer = 1 To expectedNumOfPoints - 1
                Dim index As Integer = traceDataPoints(i).IndexOf(vbLf)

                If index > 0 Then
                    traceDataPoints(i) = traceDataPoints(i).Substring(0, index)
                End If

                tracedataList.Add(Convert.ToDouble(traceDataPoints(i)))
            Next

            'copy from this temp list to output
            traceResult = tracedataList.ToArray

        Catch ex As Exception
            Throw New InstrumentException("Error while parsing trace data pairs", ex)

        End Try

    End Sub

    Public Sub AddLimitSegmentUpper(ByVal channel As Integer, ByVal startFreqHz As Decimal, ByVal stopFreqHz As Decimal, ByVal yStartLimit As Double, ByVal yStopLimit As Double)
        ' DEFine carries no segment number, so it is sent straight after the ADD it belongs to.
        ' The Decimal and Double values are formatted with the current culture when concatenated.
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit:SEGMent:ADD UPPER, " _
                                & startFreqHz & ", " & stopFreqHz)
        'Define the upper trace limit
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit:SEGMent:DEFine " _
                                 & yStartLimit & ", " & yStopLimit)
    End Sub

    Public Sub AddLimitSegmentLower(ByVal channel As Integer, ByVal startFreqHz As Decimal, ByVal stopFreqHz As Decimal, ByVal yStartLimit As Double, ByVal yStopLimit As Double)
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit:SEGMent:ADD LOWER, " _
                             & startFreqHz & ", " & stopFreqHz)

        'Define the lower trace limit
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit:SEGMent:DEFine " _
                                 & yStartLimit & ", " & yStopLimit)
    End Sub

    Public Sub SetLimitDisplayState(ByVal channel As Integer, ByVal state As InstrumentObject.State)
        'Enable the display trace limit line
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit:DISPlay " & state.ToString.Remove(0, 1))
    End Sub

    ''' <summary>
    ''' Same State-name-minus-first-character wording as SetPowerCouplingMode and
    ''' SetLimitDisplayState.
    ''' </summary>
    Public Sub SetLimitTestState(ByVal channel As Integer, ByVal state As InstrumentObject.State)
        Me.SendWriteCommand(":CALCulate" & channel & ":LIMit " & state.ToString.Remove(0, 1))
    End Sub

    Public Sub StoreTraceToMemory(ByVal channel As Integer)
        Me.SendWriteCommand(":CALCulate" & channel & ":MATH:MEMorize")
    End Sub

    Public Sub SetSweepType(ByVal channel As Integer, ByVal sweepType As VectorNetworkAnalyzer_Base.SweepType) Implements IVectorNetworkAnalyzer.SetSweepType
        MyBase.SetSweepType(channel, sweepType)
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Function GetSweepType(ByVal channel As Integer) As VectorNetworkAnalyzer_Base.SweepType Implements IVectorNetworkAnalyzer.GetSweepType
        Dim result As VectorNetworkAnalyzer_Base.SweepType = VectorNetworkAnalyzer_Base.SweepType.LINear
        Dim response As Integer
        MyBase.GetSweepType(channel, response)

        ' Codes 0 to 4 map in the order LIN, LOG, FSEGM, ISEGM, POW. SetDiscreteFrequencyListMHz
        ' relies on 2 meaning FSEGMent.
        Select Case response
            Case 0
                result = VectorNetworkAnalyzer_Base.SweepType.LINear
                Exit Select
            Case 1
                result = VectorNetworkAnalyzer_Base.SweepType.LOGarithmic
                Exit Select
            Case 2
                result = VectorNetworkAnalyzer_Base.SweepType.FSEGMent
                Exit Select
            Case 3
                result = VectorNetworkAnalyzer_Base.SweepType.ISEGMent
                Exit Select
            Case 4
                result = VectorNetworkAnalyzer_Base.SweepType.POWer
                Exit Select
            Case Else
                Throw New InstrumentException("Invalid sweep type was returned. Valid types are LIN, LOG, FSEGM, ISEGM, and POW. The VNA returned: " & response)
        End Select

        Return result
    End Function

    Public Sub SetCwSweepModeState(ByVal channel As Integer, ByVal state As InstrumentObject.State) Implements IVectorNetworkAnalyzer.SetCwSweepModeState
        MyBase.SetSweepCWState(channel, state)
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetCwSweepModeState(ByVal channel As Integer) As InstrumentObject.State Implements IVectorNetworkAnalyzer.GetCwSweepModeState
        Dim result As InstrumentObject.State = InstrumentObject.State.Off
        Dim response As Integer

        MyBase.GetSweepCWState(channel, response)

        ' Only 0 and 1 are valid; other values throw instead of defaulting to Off.
        Select Case response
            Case 0
                result = InstrumentObject.State.Off
                Exit Select
            Case 1
                result = InstrumentObject.State.On
                Exit Select
            Case Else
                Throw New InstrumentException("Invalid CW state was returned. Valid types are On or OFF. The VNA returned: " & response)
        End Select

        Return result
    End Function

    Public Sub SetCwFreq(ByVal channel As Integer, ByVal cwFrequency As Decimal, Optional ByVal unit As InstrumentObject.FrequencyUnit = InstrumentObject.FrequencyUnit.Hz) Implements IVectorNetworkAnalyzer.SetCwFreq
        Dim commandString As String = ":SENSe" & channel & ":FREQuency:CW"
        ' The FrequencyUnit member name follows the number. Example: channel 1, 1000000 and the
        ' default unit give ':SENSe1:FREQuency:CW 1000000 Hz'.
        Me.SendWriteCommand(commandString & " " & cwFrequency.ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & unit.ToString)

        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetCwFreq(ByVal channel As Integer) As Decimal Implements IVectorNetworkAnalyzer.GetCwFreq
        Dim response As Double
        MyBase.GetCWFrequency(channel, response)
        Return Convert.ToDecimal(response)
    End Function

    Public Sub SetCwSweepPoint(ByVal channel As Integer, ByVal cwPoints As Long) Implements IVectorNetworkAnalyzer.SetCwSweepPoint
        ' Convert.ToInt32 throws OverflowException for values outside the Integer range.
        Dim numPoints As Integer = Convert.ToInt32(cwPoints)
        MyBase.SetSweepCWPoints(channel, numPoints)
        System.Threading.Thread.Sleep(500)
    End Sub

    Public Function GetCwSweepPoint(ByVal channel As Integer) As Long Implements IVectorNetworkAnalyzer.GetCwSweepPoint
        Dim response As Integer = 0
        MyBase.GetSweepCWPoints(channel, response)
        Return Convert.ToInt64(response)
    End Function

    Public Sub SetDiscreteFrequencyListMHz(ByVal freqListInMHz As List(Of Decimal), ByVal expetedSweepPointsCount As Integer) Implements IVectorNetworkAnalyzer.SetDiscreteFrequencyListMHz

        Dim MinFrequency As Decimal = 0
        Dim MaxFrequency As Decimal = 0
        ' Start and stop are read in Hz from the active channel and scaled to MHz for the range
        ' check: 2,000,000,000 Hz becomes 2000 MHz.
        MinFrequency = Me.GetStartFreq / CDec(1000000)
        MaxFrequency = Me.GetStopFreq / CDec(1000000)
        ' FRC goes out before any point is checked. A list rejected part way leaves FRC and the
        ' earlier DFQ points already sent.
        SendWriteCommand("FRC")
        System.Threading.Thread.Sleep(500)

        Dim index As Integer = 0
        Dim lastFrequency As Decimal = 0
        For Each currentDiscreteFrequencyInMHz As Decimal In freqListInMHz
            ' index is 0 only for the first element, so the ascending check starts with the
            ' second. Equal neighbours are rejected.
            If index > 0 AndAlso lastFrequency >= currentDiscreteFrequencyInMHz Then
                ' Frequencies in the list must be unique and in ascending order.
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency point is not greater than previous.")
            End If

            ' Both bounds are inclusive: a point equal to the start or stop frequency is accepted.
            If MinFrequency <= currentDiscreteFrequencyInMHz And MaxFrequency >= currentDiscreteFrequencyInMHz Then
                ' The Decimal is formatted with the current culture. Example: 1500.5 goes out as
                ' 'DFQ 1500.5 MHZ' where the decimal separator is a point.
                SendWriteCommand("DFQ " & currentDiscreteFrequencyInMHz & " MHZ")
                System.Threading.Thread.Sleep(10) 'ms
            Else
                ' Discrete frequencies must be between the start and stop frequencies.
                Throw New ArgumentException("Error setting discrete frequency list mode. Current frequency is not within range of VNA start or stop frequency")
            End If
            lastFrequency = currentDiscreteFrequencyInMHz
            index += 1
        Next

        SendWriteOPCCommand("DFD")
        ' Waits 1 s plus 2 ms per point sent: 250 points give 1500 ms. An empty list sends FRC and
        ' DFD with no points and still waits 1000 ms.
        System.Threading.Thread.Sleep(1000 + 2 * index)

        ' Checks channel 1, not the active channel. FSEGMent corresponds to code 2 in
        ' GetSweepType.
        Dim sweepType As VectorNetworkAnalyzer_Base.SweepType = GetSweepType(1)

        If Not (sweepType = VectorNetworkAnalyzer_Base.SweepType.FSEGMent) Then
            Throw New InstrumentException("Error setting discrete frequency list mode. VNA did not enter discrete frequency list mode sweep expected 'FSEGM' mode VNA reported: " & sweepType)
        End If

        'Verify the number of points is equal to the requested number
        Dim numOfPoints As Long = GetSweepPoint()
        ' An expected count of 0 or 1 skips this check.
        If expetedSweepPointsCount > 1 AndAlso expetedSweepPointsCount <> numOfPoints Then
            Throw New InstrumentException("Error setting discrete frequency list mode. Incorrect number of sweep points reported, expected: " & expetedSweepPointsCount & " DUT returned:  " & numOfPoints)
        End If

    End Sub

    Public Sub SetCorrectionPortCalibrationType(ByVal channel As Integer, ByVal portCombination As String, ByVal calType As PortCalibrationType)
        ' portCombination and the enum name are inserted verbatim. Example: channel 1, '12' and
        ' FULL2 give ':SENSe1:CORRection:COLLect:PORT12:FULL2'.
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & portCombination & ":" & calType.ToString)
    End Sub

    Public Sub SetCorrectionCalibrationType(ByVal channel As Integer, ByVal calType As VectorNetworkAnalyzer_Base.CalibrationType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationType
        ' The CalibrationType member name is sent verbatim as the last command word.
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:" & calType.ToString)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Not supported in this insrument
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <param name="calType"></param>
    ''' <remarks></remarks>
    Public Sub SetCalibrationType(ByVal channel As Integer, ByVal calType As VectorNetworkAnalyzer_Base.CalibrationType) Implements IVectorNetworkAnalyzer.SetCalibrationType
        Throw New NotSupportedException
    End Sub


    Public Sub SetCorrectionCalibrationMethod(ByVal channel As Integer, ByVal method As VectorNetworkAnalyzer_Base.CalibrationMethod) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationMethod
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:METHod " & method.ToString)
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Not supported in this insrument
    ''' </summary>
    ''' <param name="channel"></param>
    ''' <param name="method"></param>
    ''' <remarks></remarks>
    Public Sub SetCalibrationMethod(ByVal channel As Integer, ByVal method As VectorNetworkAnalyzer_Base.CalibrationMethod) Implements IVectorNetworkAnalyzer.SetCalibrationMethod
        Throw New NotSupportedException
    End Sub

    Public Sub SetCorrectionCalibrationLineType(ByVal channel As Integer, ByVal line As VectorNetworkAnalyzer_Base.CalibrationLineType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationLineType
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:LINE " & line.ToString)
    End Sub

    Public Sub SetCorrectionCalibrationLoadType(ByVal channel As Integer, ByVal load As VectorNetworkAnalyzer_Base.CalibrationLoadType) Implements IVectorNetworkAnalyzer.SetCorrectionCalibrationLoadType
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:LOAD " & load.ToString)
    End Sub

    Public Sub SetCorrectionPortConnectorType(ByVal channel As Integer, ByVal port As Integer, ByVal connectorType As VectorNetworkAnalyzer_Base.CalibrationConnectorType) Implements IVectorNetworkAnalyzer.SetCorrectionPortConnectorType
        Me.SendWriteCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":CONNector " & connectorType.ToString)
    End Sub

    Public Sub PerformMeasureOPENCalibrationStandard(ByVal channel As Integer, ByVal port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureOPENCalibrationStandard
        ' Uses SendWriteOPCCommand, so on GPIB the call returns only after Operation Complete;
        ' other interfaces return right after the write. The SHORT and LOAD variants below behave
        ' the same way.
        Me.SendWriteOPCCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":OPEN")
    End Sub

    Public Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureSHORTCalibrationStandard
        Me.SendWriteOPCCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":SHORT")
    End Sub

    Public Sub PerformMeasureSHORTCalibrationStandard(ByVal channel As Integer, ByVal port As Integer, ByVal shortNumber As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureSHORTCalibrationStandard
        Me.SendWriteOPCCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":SHORT" & shortNumber.ToString)
    End Sub

    Public Sub PerformMeasureLOADCalibrationStandard(ByVal channel As Integer, ByVal port As Integer) Implements IVectorNetworkAnalyzer.PerformMeasureLOADCalibrationStandard
        Me.SendWriteOPCCommand(":SENSe" & channel & ":CORRection:COLLect:PORT" & port & ":LOAD")
    End Sub

#End Region

#Region "Rendalor Specific"


#Region " Calibration "

    ''' <summary>
    ''' Calculates the cal coefficient.
    ''' </summary>
    ''' <param name="channel">The channel number can be from 1 to 16.</param>
    ''' <remarks></remarks>
    ''' <exception cref="InstrumentException">Thrown when cannot initiate the coefficient calculation.</exception>
    ''' <example>The code below shows how to initialize a cal coefficient calculation.
    ''' <code language="VB">
    ''' <![CDATA[
    ''' Dim aVNA as Rendalor_MS4640x
    ''' 
    ''' aVNA = New Rendalor_MS4640x("TCPIP::127.0.0.1::INSTR")
    ''' 
    ''' If Not aVNA.IsSessionOpen Then
    '''     aVNA.OpenSession()
    ''' End If
    ''' 
    ''' 'config appropriate cal type, cal connection type, cal line type and port for calibration condition
    ''' 'Place calibration standard to associated port and perform measurement on the calibration standards
    ''' aVNA.CalculateAndSaveCalibrationCoefficients(1)
    ''' ]]>
    ''' </code>
    ''' </example>
    Public Sub CalculateAndSaveCalibrationCoefficients(ByVal channel As Integer) Implements IVectorNetworkAnalyzer.CalculateAndSaveCalibrationCoefficients
        Call MyBase.InitiateCorrectionCoefficientCalculation(channel)
    End Sub

#End Region


    ''' <summary>
    ''' Sets the measurement parameter of the active trace number with the specified
    ''' parameter value on the active channel.
    ''' </summary>
    ''' <param name="measParamReceiverInput"></param>
    ''' <param name="measParamDrivePort"></param>
    Public Overridable Sub SetMeasurementParameter(ByVal measParamReceiverInput As VectorNetworkAnalyzer_Base.MeasurementParameter, ByVal measParamDrivePort As VectorNetworkAnalyzer_Base.MeasurementParameter) Implements IVectorNetworkAnalyzer.SetMeasurementParameter
        ' The command carries no channel or trace number, and both enum names go out whole.
        SendWriteCommand(":CALC:PAR:DEF " & measParamReceiverInput.ToString & "," & measParamDrivePort.ToString)
    End Sub

    Public Sub SetVNALevelingSource(ByVal alcInputSource As AlcInputSource)
        ' Always source 1.
        SendWriteCommand(":SOUR1:POW:AINP " & alcInputSource.ToString)
    End Sub

#End Region

#End Region

End Class
