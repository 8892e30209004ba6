Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A tiny text instrument on 127.0.0.1 for the tests: answers *IDN? with the given identity, *OPC?
''' and FREQ? line by line (parts split on ";" answered together), other queries from Replies, and
''' keeps what it was sent.
''' </summary>
Friend NotInheritable Class FakeInstrument
    Implements IDisposable

    Private ReadOnly _idn As String
    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port. Port reads the chosen port back.
    ''' </summary>
    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' Holds each non-blank line, trimmed, in arrival order across all connections. It is
    ''' concurrent because serve threads add lines while the test reads them.
    ''' </summary>
    Public ReadOnly Received As New Concurrent.ConcurrentQueue(Of String)
    ''' <summary>
    ''' Matched against the exact trimmed query text, so case matters here. The built-in queries are
    ''' upper-cased before matching.
    ''' </summary>
    Public ReadOnly Replies As New Concurrent.ConcurrentDictionary(Of String, String)

    Public Sub New(Optional idn As String = "Maker,MODEL9/B,SN123,1.0")
        _idn = idn
        _listener.Start()
        ' A background thread, so it never keeps the test process alive.
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub AcceptLoop()
        Try
            Do
                ' Blocks until a client connects. Each client gets its own thread, so several
                ' connections can be open at once.
                Dim client As TcpClient = _listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As SocketException
            ' stopped
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using client
                Dim reader As New IO.StreamReader(client.GetStream(), Text.Encoding.ASCII)
                ' AutoFlush sends each answer at once, and answers end with LF only.
                Dim writer As New IO.StreamWriter(client.GetStream(), Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbLf}
                Do
                    Dim line As String = reader.ReadLine()
                    ' Nothing means the client closed the connection.
                    If line Is Nothing Then Exit Do
                    If line.Trim() = "" Then Continue Do
                    Received.Enqueue(line.Trim())
                    Dim answers As New List(Of String)
                    ' For example, "*IDN?;FREQ?" is answered as "<identity>;12345". Parts with no
                    ' known answer add nothing.
                    For Each part As String In line.Split(";"c)
                        Select Case part.Trim().ToUpperInvariant()
                            Case "*IDN?" : answers.Add(_idn)
                            Case "*OPC?" : answers.Add("1")
                            Case "FREQ?" : answers.Add("12345")
                            Case Else : If Replies.ContainsKey(part.Trim()) Then answers.Add(Replies(part.Trim()))
                        End Select
                    Next
                    ' A line that gets no answers, such as a plain setting command, gets no reply
                    ' at all.
                    If answers.Count > 0 Then writer.WriteLine(String.Join(";", answers))
                Loop
            End Using
        Catch ex As IO.IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener ends the accept loop. Connections that are already open keep being
        ' served until their clients close them.
        _listener.Stop()
    End Sub
End Class
