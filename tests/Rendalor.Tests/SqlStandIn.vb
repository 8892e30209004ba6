Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in on a free 127.0.0.1 port with an empty database folder, accepting the
''' program's test-database login.
''' </summary>
Public NotInheritable Class SqlStandIn
    Implements IDisposable

    ' A database name holding "TEST" makes the program log in as the test user (modGlobal).
    Public Const Database As String = "RendalorTEST"

    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly _process As Process
    Private ReadOnly _dataFolder As String = Path.Combine(Path.GetTempPath(), "sqlstandin-" & Guid.NewGuid().ToString("N"))

    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim args As String = String.Format("--port {0} --data ""{1}"" --schema ""{2}"" --login Test_AppRW:<TEST_DB_PASSWORD>",
                                           Port, _dataFolder, Path.Combine(dir, "Schema", "Rendalor.sql"))
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(dir, "SqlServerStandIn.exe") & """ " & args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        _process = Process.Start(info)
        Dim line As String = _process.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.StartsWith("listening") Then
            Throw New InvalidOperationException("SQL Server stand-in did not start: " & line & _process.StandardError.ReadToEnd())
        End If
    End Sub

    Public ReadOnly Property Source As String
        Get
            Return "127.0.0.1," & Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit(5000)
        SqlClient.SqlConnection.ClearAllPools()
        Try
            Directory.Delete(_dataFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
