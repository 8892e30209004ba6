Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' An instrument on 127.0.0.1 as the NI-VISA stand-in reaches it: <paramref name="resource"/> (by
''' default the socket resource of its own port) is named in VISANS_RESOURCES until Dispose. It
''' answers the queries it is given and *OPC? with 1, line by line (parts split on ";" answered
''' together, the escape "\n" Rendalor.Instrument sends dropped), any other query with <paramref name="otherQueries"/>
''' when that is given, and keeps what it was sent.
''' </summary>
Friend NotInheritable Class FakeDut
    Implements IDisposable
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly answers As Dictionary(Of String, String)
    Private ReadOnly otherQueries As String
    Private ReadOnly previous As String = Environment.GetEnvironmentVariable("VISANS_RESOURCES")
    Public ReadOnly Received As New Concurrent.ConcurrentQueue(Of String)

    Public Sub New(queries As Dictionary(Of String, String), Optional resource As String = Nothing, Optional otherQueries As String = Nothing)
        answers = New Dictionary(Of String, String)(queries, StringComparer.OrdinalIgnoreCase)
        answers("*OPC?") = "1"
        Me.otherQueries = otherQueries
        listener.Start()
        Dim accept As New Thread(AddressOf AcceptLoop)
        accept.IsBackground = True
        accept.Start()
        Environment.SetEnvironmentVariable("VISANS_RESOURCES", If(resource, "TCPIP0::127.0.0.1::" & Port & "::SOCKET") & "=127.0.0.1:" & Port)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub AcceptLoop()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim server As New Thread(AddressOf Serve)
                server.IsBackground = True
                server.Start(client)
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(connection As Object)
        Dim client = CType(connection, TcpClient)
        Try
            Using client
                Dim reader As New StreamReader(client.GetStream(), Text.Encoding.ASCII)
                Dim writer As New StreamWriter(client.GetStream(), Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbLf}
                Dim line As String = reader.ReadLine()
                While line IsNot Nothing
                    If line.Trim() <> "" Then
                        Received.Enqueue(line.Trim())
                        Dim replies As New List(Of String)
                        For Each part As String In line.Split(";"c)
                            Dim command As String = part.Replace("\n", "").Trim()
                            Dim reply As String = Nothing
                            If answers.TryGetValue(command, reply) Then
                                replies.Add(reply)
                            ElseIf otherQueries IsNot Nothing AndAlso command.EndsWith("?") Then
                                replies.Add(otherQueries)
                            End If
                        Next
                        If replies.Count > 0 Then writer.WriteLine(String.Join(";", replies))
                    End If
                    line = reader.ReadLine()
                End While
            End Using
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        Environment.SetEnvironmentVariable("VISANS_RESOURCES", previous)
    End Sub
End Class
