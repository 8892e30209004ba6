Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in on a free 127.0.0.1 port with an empty database folder, and
''' builds Adapters and Transactions against it the way the program does.
''' </summary>
Public NotInheritable Class StandInServer
    Implements IDisposable

    ' The program's own database naming: a name holding "TEST" uses the test login (modGlobal).
    Public Const Database As String = "RendalorTEST"
    ''' <summary>
    ''' Passed to the server at startup through --login. Every Transaction and Builder call in the
    ''' tests uses this login.
    ''' </summary>
    Public Const User As String = "Test_AppRW"
    Public Const Password As String = "<TEST_DB_PASSWORD>"

    ''' <summary>
    ''' Field initializers run before the constructor body, so Port is already set when the
    ''' arguments are built.
    ''' </summary>
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly _process As Process
    ''' <summary>
    ''' Each server gets its own temporary data folder, which Dispose deletes.
    ''' </summary>
    Private ReadOnly _dataFolder As String = Path.Combine(Path.GetTempPath(), "sqlstandin-" & Guid.NewGuid().ToString("N"))

    Public Shared Function FreePort() As Integer
        ' Binding to port 0 lets the system pick a free port. The listener is stopped at once so
        ' the server can bind that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim args As String = String.Format("--port {0} --data ""{1}"" --schema ""{2}"" --login {3}:{4}",
                                           Port, _dataFolder, Path.Combine(dir, "Schema", "Rendalor.sql"), User, Password)
        Dim exe As String = Path.Combine(dir, "SqlServerStandIn.exe")
        Dim info As ProcessStartInfo
        ' Mono.Runtime exists only under Mono. There the program is started through the mono
        ' launcher, with its path quoted.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            info = New ProcessStartInfo("mono", """" & exe & """ " & args)
        Else
            info = New ProcessStartInfo(exe, args)
        End If
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        _process = Process.Start(info)
        ' Blocks until the server writes its first line. A line starting with "listening" means it
        ' is ready. Anything else, or end of stream, throws with stderr appended.
        Dim line As String = _process.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.StartsWith("listening") Then
            Throw New InvalidOperationException("SQL Server stand-in did not start: " & line & _process.StandardError.ReadToEnd())
        End If
        ' From here on, stderr is forwarded to the console asynchronously.
        AddHandler _process.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Console.Error.WriteLine(e.Data)
        _process.BeginErrorReadLine()
    End Sub

    Public ReadOnly Property Source As String
        Get
            ' "host,port" is how a SQL Server data source names a TCP port.
            Return "127.0.0.1," & Port
        End Get
    End Property

    ''' <summary>As Rendalor's frmMain builds it for a SQL Server database.</summary>
    Public Function NewAdapter() As Adapter
        Return New Adapter(Transaction.TransactionType.SQL, Source, Database, User, Password, String.Empty, False)
    End Function

    Public Function NewTransaction(Optional databaseName As String = Database) As Transaction
        Return New Transaction(Source, databaseName, User, Password)
    End Function

    ''' <summary>Inserts one row and returns the identity it was given.</summary>
    Public Function Insert(table As String, fields As String, values As String, Optional idColumn As String = Nothing, Optional databaseName As String = Database) As Long
        Dim t = NewTransaction(databaseName)
        ' Each insert uses a fresh Transaction and must affect exactly one row. The MAX of the id
        ' column is then taken as the new ID.
        Assert.Equal(1, t.InsertRecordToTable(table, fields, values))
        If idColumn Is Nothing Then Return 0
        Dim result As New DataTable
        t.QueryRecordFromTable(result, "SELECT MAX(" & idColumn & ") FROM " & table)
        Return CLng(result.Rows(0)(0))
    End Function

    Public Function Query(sql As String, Optional databaseName As String = Database) As DataTable
        Dim result As New DataTable
        NewTransaction(databaseName).QueryRecordFromTable(result, sql)
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Kills the server and waits up to 5 seconds for it to exit.
            ' InvalidOperationException, thrown when there is no process to act on, is ignored.
            If Not _process.HasExited Then _process.Kill()
            _process.WaitForExit(5000)
        Catch ex As InvalidOperationException
        End Try
        ' Pooled connections to the killed server are cleared before the data folder is deleted.
        ' An IOException from the delete is ignored.
        SqlClient.SqlConnection.ClearAllPools()
        Try
            Directory.Delete(_dataFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' The name matches the Collection attribute, so xUnit creates one StandInServer for every class in
''' the collection and disposes it after the last test.
''' </summary>
<CollectionDefinition("SqlServer stand-in")>
Public Class StandInCollection
    Implements ICollectionFixture(Of StandInServer)
End Class
