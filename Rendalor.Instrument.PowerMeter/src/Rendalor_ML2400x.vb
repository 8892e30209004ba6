Option Explicit On

Imports Rendalor.Instrument
Imports System.Threading

#Region "Rendalor Power Meter Class"

#Region "Rendalor_ML2400x"
''' <summary>
''' Rendalor_ML2400x specific implementation of the PowerMeter_Base class.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Rendalor_ML2400x
    Inherits PowerMeter_Base

#Region "Constructor Methods"
    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal sAddress As String)
        MyBase.New(interfaceType, sAddress)

    End Sub

    Public Sub New(ByVal resourceName As String)
        MyBase.New(resourceName)
    End Sub
#End Region


#Region "Communication Methods"
    Overrides Sub OpenSession(Optional ByVal timeOutValue As Integer = 60000, _
                              Optional ByVal simulate As Boolean = False, _
                              Optional ByVal queryDeviceIDN As Boolean = True, _
                              Optional ByVal queryDeviceOPC As Boolean = True)
        ' SetBufferState is called only after the base session is open.
        MyBase.OpenSession(timeOutValue, simulate, queryDeviceIDN, queryDeviceOPC)
        SetBufferState(InstrumentObject.State.OFF)
    End Sub

#End Region

    ''' <summary>
    ''' Used by the device manager to get the attached DUT
    ''' </summary>
    ''' <param name="tblDUTAttached"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetAttachedDevice(ByRef tblDUTAttached As DataTable)
        ' The base class fills the table first. Only port A is queried, so at most one row is
        ' added here.
        MyBase.GetAttachedDevice(tblDUTAttached)
        'There could be only one sensor attached on channel A or B
        Dim model As String
        Dim sn As String
        Dim row As DataRow
        Dim seperator() As Char = "/"

        model = String.Empty
        sn = String.Empty

        If GetSensorModelAndSN(SensorPort.A, model, sn) Then
            row = tblDUTAttached.NewRow

            If InStr(model, "/") > 0 Then
                ' Splitting into at most two parts keeps any further '/' in Options, e.g.
                ' "X/Y/Z" gives Model "X" and Options "Y/Z".
                Dim sensorInfo() As String = model.Split(seperator, 2)
                row("Model") = sensorInfo(0) 'model
                row("Options") = sensorInfo(1) 'options
            Else
                row("Model") = model
                row("Options") = "None"
            End If

            row("SN") = sn
            row("Version") = String.Empty
            tblDUTAttached.Rows.Add(row)
        End If

    End Sub

    Private Function GetSensorModelAndSN(ByVal sensorUsed As SensorPort, ByRef model As String, ByRef sn As String) As Boolean
        Dim data() As String
        Dim delimiters() As Char = {","c}

        model = String.Empty
        sn = String.Empty

        Dim response As String = GetSensorInfo(sensorUsed)
        ' This exact reply means no sensor. Any other reply without a comma throws at data(1).
        If response.Equals("No sensor,No sensor") Then Return False

        data = response.Split(delimiters)
        model = data(0).ToString.Trim
        sn = data(1).ToString.Trim

        Return True

    End Function

    ''' <summary>
    ''' Gets the sensor temperature.
    ''' </summary>
    ''' <returns>Temperature</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSensorTemperature() As Double
        Dim temperature As Double
        Dim value As String = ""

        ' SCAL 0 runs in a Finally block, so the meter is reset even if Read throws.
        ' Conversion happens after SCAL 0, so a non-numeric reply still resets it and then
        ' throws.
        Write("SCAL 11")
        Try
            System.Threading.Thread.Sleep(500)
            Write("TR2")
            Write("O 1")
            Me.Read(value)
        Finally
            Write("SCAL 0")
        End Try

        temperature = Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture)
        Return temperature
    End Function

End Class

#End Region

#End Region
