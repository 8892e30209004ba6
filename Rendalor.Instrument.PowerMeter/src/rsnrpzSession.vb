' File    : rsnrpzSession.vb
' Purpose : Session half of the rsnrpz_32.dll wrapper: opening and closing the driver session

Partial Public Class rsnrpz
    ''' <summary>
    ''' Opens a driver session on Resource_Name. ID_Query and Reset_Device go to the driver as 1
    ''' or 0.
    ''' </summary>
    Public Sub New(ByVal Resource_Name As String, ByVal ID_Query As Boolean, ByVal Reset_Device As Boolean)
        Dim Instrument_Handle As IntPtr
        ' Until the session is open, the finalizer's Dispose(False) must not close anything.
        _disposed = True
        Dim statusValue As Integer = PInvoke.init(Resource_Name, System.Convert.ToUInt16(ID_Query), System.Convert.ToUInt16(Reset_Device), Instrument_Handle)
        ' The handle is stored before the status check so that ThrowError can ask this session
        ' for its error text. If the check throws, _disposed stays True and the handle is not
        ' closed by this object.
        _handle = New System.Runtime.InteropServices.HandleRef(Me, Instrument_Handle)
        PInvoke.TestForError(_handle, statusValue)
        _disposed = False
    End Sub

    ''' <summary>
    ''' Closes sessions that were never disposed, through the same path as Dispose.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Dispose(False)
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Closes the driver session once. The close status is not passed to TestForError.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            PInvoke.close(_handle)
            ' Handle returns IntPtr.Zero from now on.
            _handle = New System.Runtime.InteropServices.HandleRef(Nothing, IntPtr.Zero)
        End If
        _disposed = True
    End Sub
End Class
