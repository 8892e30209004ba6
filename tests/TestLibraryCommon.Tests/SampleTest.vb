Imports Rendalor.DatabaseLibrary
Imports Rendalor.TestLibrary.Common

''' <summary>
''' A test class as a test library writes one: the executive's three-argument constructor, one
''' public parameterless test method, Dispose(Boolean) overridden.
''' </summary>
Public Class SampleTest
    Inherits GenericTestClass

    Public Shared Station As String
    Public Shared Assets As List(Of List(Of Object))
    Public Shared Progress As Integer
    Public Shared Disposed As Boolean
    Public Shared StoredBack As Object
    Public Shared StillAllocated As Boolean

    Public Sub New(ByVal selectedTestID() As Long, ByVal databaseAdapter As Adapter, ByVal pipeName As String)
        MyBase.New(selectedTestID, databaseAdapter, pipeName)
    End Sub

    Public Function Measure() As Integer
        ReportActivity("Measuring S21")
        ProgressBar = 40
        Progress = ProgressBar
        ReportData("S21", New Double() {1000000000.0, 2000000000.0}, New Double() {-1.5, -2.5}, Nothing, Nothing, "Frequency (Hz)", "S21 (dB)")
        Station = TestStation
        Assets = GetAssets()
        ' a per-device object kept by the executive between tests
        SetDeviceSessionStorage("calKit", Assets)
        StoredBack = GetDeviceSessionStorage("calKit")
        FreeDeviceSessionStorage("calKit")
        StillAllocated = IsAllocated("calKit")
        Return ReturnCode.PASS
    End Function

    Protected Overrides Sub Dispose(ByVal isDisposing As Boolean)
        MyBase.Dispose(isDisposing)
        Disposed = isDisposing
    End Sub
End Class
