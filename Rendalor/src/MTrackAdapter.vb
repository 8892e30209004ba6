Imports System.Data.OleDb

''' <summary>
''' Class for interacting with the M-Track Access Database docked to ATE Production Stations in Colorado.
''' Dependency:  M-Track's METrack.accdb
''' Required Data Connection String:  In the 'Server Explorer' window, setup a data connection to 'C:\Temp\MTrack\METrack.accdb' 
'''   with Microsoft Access ODBC Driver (*.mdb, *.accdb).
'''
''' </summary>
''' <remarks></remarks>
Public Class MTrackAdapter
  ''' <summary>
  ''' conn and command are shared fields, so one instance runs one query at a time. Disconnect
  ''' clears both after each call.
  ''' </summary>
  Private conn As OleDbConnection
  Private command As OleDbCommand

  Public Event MTAdapterError(ByVal message As String)

  Public Sub New()
    ' Place holder in case we need to start our adapter here
  End Sub
  
  ''' <summary>
  ''' On failure, conn is reset to Nothing and the error is raised through MTAdapterError rather
  ''' than thrown, so the caller only sees False.
  ''' </summary>
  Private Function Connect() As Boolean
    conn = New OleDbConnection(My.Resources.METrackConnString)
    Try
      conn.Open()
    Catch ex As OleDbException
      conn = Nothing
      SendError(My.Resources.METrackConnString & vbCrLf & ex.ToString())
      Return False
    End Try
    Return True
  End Function

  Private Sub Disconnect()
    If Not (conn Is Nothing) AndAlso conn.State = ConnectionState.Open Then conn.Close()

    command = Nothing
    conn = Nothing
  End Sub

  ''' <summary>
  ''' table must not be Nothing. Rows are loaded into the caller's table, and zero matches still
  ''' return True. False means the connect or the query failed.
  ''' </summary>
  Public Function GetLatestAssetInformation(ByRef table As DataTable, ByVal assetNumber As String) As Boolean
    If Not Connect() Then Return False

    Dim sql As String = "SELECT vAs.cid as AssetNumber, " & _
                           "vAs.cManufacturer as Manufacturer, " & _
                           "vAs.cModelNumber as Model, " & _
                           "vAs.cDescription as [Description], " & _
                           "vAs.cSerialNumber as SerialNumber, " & _
                           "aEx.cField16 as CalRequirement, " & _
                           "vAs.tNextMaintDate as DueDate " & _
                        "FROM " & _
                           "dbo.vw_AssetsWithServices (nolock) vAs " & _
                            "JOIN AssetEx (nolock) aEx on vAs.nAssetUID = aEx.nAssetUID " & _
                        "WHERE " & _
                            "vAs.cID = ? " & _
                            "AND vAs.cServiceType = 'Calibration'"
    command = New OleDbCommand(sql, conn)
    ' OleDb binds parameters by position to the "?" marker, so the name is only a label. Nothing
    ' is sent as an empty string.
    command.Parameters.AddWithValue("@AssetNumber", If(assetNumber, String.Empty))
    Dim reader As OleDbDataReader = Nothing
    Try
      reader = command.ExecuteReader(CommandBehavior.KeyInfo)
      table.Load(reader)
    Catch ex As OleDbException
      SendError(command.CommandText & vbCrLf & ex.ToString)
      Return False
    Finally
      If (Not reader Is Nothing) AndAlso Not reader.IsClosed Then
        reader.Close()
      End If
      reader = Nothing
      ' This runs from Finally, so the connection is closed on success, on an OleDbException and
      ' on any other exception.
      Me.Disconnect()
    End Try
    Return True
  End Function

  Private Sub SendError(ByVal message As String)
    RaiseEvent MTAdapterError(message)
  End Sub

End Class
