' Reads rows from the Assets table of a Jet database at the path that GetAllAssetsMdbPath returns.
' GetAssetInformation opens a new connection through Connect, runs a parameterized query and loads
' the result into the caller's table. The Finally block then calls Disconnect to close the
' connection. OleDb errors are not thrown. They are raised as LocalAssetDBAdapterError events, and
' the method returns False. Calls on one instance must not overlap, because conn and command are
' shared fields.
Imports System.Data.OleDb

Public Class LocalAssetDBAdapter

    Private conn As OleDbConnection
    Private command As OleDbCommand

    Public Event LocalAssetDBAdapterError(ByVal message As String)

    Private Function Connect() As Boolean

        conn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & GetAllAssetsMdbPath())

        Try
            conn.Open()
        Catch ex As OleDbException
            conn = Nothing
            ' conn is already Nothing here, so the message rebuilds the connection string instead
            ' of reading it from conn.
            SendError("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & GetAllAssetsMdbPath() & vbNewLine & ex.ToString())
            Return False
        End Try

        Return True
    End Function

    Private Sub Disconnect()

        If (Not conn Is Nothing) Then
            If (conn.State = ConnectionState.Open) Then
                conn.Close()
            End If
        End If

        command = Nothing
        conn = Nothing

    End Sub

    Public Function GetAssetInformation(ByRef table As System.Data.DataTable, ByVal assetNumber As Integer) As Boolean

        If (Not Connect()) Then
            Return False
        End If

        command = New OleDbCommand("SELECT * FROM Assets WHERE AssetNumber=?", conn)
        ' Jet matches "?" placeholders by position, so the name is ignored; asset 42 binds as the
        ' string "42".
        command.Parameters.AddWithValue("@AssetNumber", CStr(assetNumber))

        Dim DataReader As OleDbDataReader = Nothing

        Try
            DataReader = command.ExecuteReader(CommandBehavior.KeyInfo)
            table.Load(DataReader)
        Catch ex As OleDbException
            SendError(command.CommandText & vbNewLine & ex.ToString())
            ' Finally still runs after this Return, so the reader and connection are closed on
            ' failure too.
            Return False
        Finally
            If Not DataReader Is Nothing Then
                If Not DataReader.IsClosed Then
                    DataReader.Close()
                End If
            End If
            DataReader = Nothing
            Disconnect()
        End Try

        Return True
    End Function

    Private Sub SendError(ByVal message As String)
        RaiseEvent LocalAssetDBAdapterError(message)
    End Sub


End Class
