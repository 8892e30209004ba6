''' <summary>
'''[TYPE=SERIALIZABLE] Class for communicating with USB Power Sensors
''' </summary>
<Serializable()> _
Public Class Rendalor_prideVan
    Inherits PowerMeter_Base

    ''' <summary>
    ''' Stays Nothing until OpenSession has built it.
    ''' </summary>
    Private _prideVan As PowerSensorWrapper.rendalorsensors

    ''' <summary>
    ''' Creates a serializable instrument object to control a USB MinoDor.
    ''' </summary>
    Sub New(ByVal interfaceType As HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)
    End Sub

    ''' <summary>
    ''' Creates a serializable instrument object to control a USB MinoDor.
    ''' </summary>
    ''' <param name="resourceName">VISA-style Resource name (VXI-11)</param>
    Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub

    ReadOnly Property prideVan() As PowerSensorWrapper.rendalorsensors
        Get
            Return _prideVan
        End Get
    End Property

    ''' <summary>
    ''' Opens the instrument communication session using the current address and interface.
    ''' </summary>
    Public Overrides Sub OpenSession(Optional ByVal timeOutValue As Int32 = 60000, Optional ByVal simulate As Boolean = False, Optional ByVal queryDeviceIDN As Boolean = True, Optional ByVal queryDeviceOPC As Boolean = True)
        Dim resourceName As String
        Try
            ' The base identity query is turned off because this class sends its own "IDN?\n"
            ' below. VB strings have no escape sequences, so that text holds a literal
            ' backslash and n.
            MyBase.OpenSession(timeOutValue, simulate, False, queryDeviceOPC)

            Dim response As String = ""
            If queryDeviceIDN Then SendQueryCommand("IDN?\n", response)

            Try
                'Rendalor,511SMX250KA,Serial #12040002NF,Rev:V1.56\n
                InstrumentObject.ParseIDNResponse(response, [Manufacturer], [ModelNumber], [SerialNumber], [Version])
            Catch ex As Exception
                ' This exception is caught by the outer handler and wrapped again, so callers
                ' see "Failed to open session" with this one as the inner exception.
                Throw New InstrumentException("Failed to parse IDN response", "*IDN?", ex)
            End Try

            resourceName = InstrumentObject.ConstructResourceName(InterfaceType, Address)
            ' Built only after the base session opens and the identity parse succeeds, so any
            ' earlier failure leaves it Nothing.
            _prideVan = New PowerSensorWrapper.rendalorsensors(resourceName, queryDeviceIDN, False)

        Catch ex As Exception
            Dim AddInfo As String = " - Check " & InterfaceType.ToString & " connection at address " & Address
            Throw New InstrumentException("Failed to open session" & AddInfo, "OpenSession", ex)
        End Try
    End Sub

    Public Overrides Sub CloseSession()
        MyBase.CloseSession()
        ' Guards against CloseSession being called before any successful OpenSession.
        If Not IsNothing(_prideVan) Then
            _prideVan.Dispose()
        End If
    End Sub

    Public Overrides Sub IdentityQuery(ByRef response As String)
        Query("IDN?\n", response)
        Try
            ' Uses the private parser below, not the InstrumentObject parser used in
            ' OpenSession.
            ParseUSBSensorIDNResponse(response, [Manufacturer], [ModelNumber], [SerialNumber], [Version])
        Catch ex As Exception
            Throw New InstrumentException("Failed to parse IDN response", "IDN?", ex)
        End Try
    End Sub

    Private Sub ParseUSBSensorIDNResponse(ByVal response As String, ByRef manufacturer As String, ByRef modelNumber As String, ByRef serialNumber As String, ByRef version As String)
        Dim rspTkns() As String
        Dim trimChars() As Char = {" "c, "/"c, Chr(34)}

        ' Cleared first so that fields not found come back as Nothing rather than keeping old
        ' values.
        manufacturer = Nothing
        modelNumber = Nothing
        serialNumber = Nothing
        version = Nothing
        'Rendalor USB MinoDor Model MA24106A
        rspTkns = response.Split(","c)
        ' A response with no comma leaves all four fields Nothing. Fields 0, 1, 2 and 4 are
        ' read (field 3 for the version when there are only four fields), so anything with
        ' commas needs at least four fields, otherwise IndexOutOfRangeException is raised.
        If rspTkns.GetUpperBound(0) <> 0 Then
            If Not String.IsNullOrEmpty(rspTkns(0).Trim()) Then manufacturer = rspTkns(0).Trim(trimChars)
            ' Keeps the text before the first "/", e.g. "Maker,M1/opt,SN1,x,V2" gives model
            ' M1, serial SN1 and version V2.
            If Not String.IsNullOrEmpty(rspTkns(1).Trim()) Then modelNumber = Split(rspTkns(1).Trim(), "/")(0)
            If Not String.IsNullOrEmpty(rspTkns(2).Trim()) Then serialNumber = rspTkns(2).Trim(trimChars)
            Dim versionIdx As Integer = If(rspTkns.GetUpperBound(0) >= 4, 4, 3)
            If Not String.IsNullOrEmpty(rspTkns(versionIdx).Trim()) Then version = rspTkns(versionIdx).Trim(trimChars)
        End If
    End Sub
End Class
