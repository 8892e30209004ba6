' Declares a WCF service contract through which a client asks the host for test assets, settings,
' device info and folder paths, and pushes progress, log, activity, chart and message box requests
' back to it. Most operations take a thread name first, which scopes the call to one device
' thread. The session storage operations let a client store, read, test and free a handle by
' thread and storage name.
Imports System.ServiceModel

Namespace Services
<ServiceContract()>
Public Interface IAppInteraction
    <OperationContract()>
    Function GetAssetsForTest(ByVal threadName As String) As Dictionary(Of Long, List(Of AssetDetails))
    <OperationContract()>
    Function GetTestExecutiveSetting() As TestExecutiveSetting
    <OperationContract()>
    Function GetDirectoryPath(ByVal dirName As String) As String
    <OperationContract()>
    Function GetATEDataFolder() As String
    <OperationContract()>
    Function GetDUTInfo(ByVal threadName As String) As DeviceInfo
    <OperationContract()>
    Function GetTestingMode(ByVal threadName As String) As ProductionTestModeEnum
    <OperationContract()>
    Function GetProgress(ByVal threadName As String) As Integer
    <OperationContract()>
    Sub SetProgress(ByVal threadName As String, ByVal value As Integer)
    <OperationContract()>
    Function AppStartupPath() As String
    <OperationContract()>
    Sub UpdateLog(ByVal message As String, ByVal severity As TraceEventType)
    <OperationContract()>
    Sub UpdateActivity(ByVal threadName As String, ByVal message As String, ByVal Optional insertTimestamp As Boolean = True, ByVal Optional textColor As String = "Black", ByVal Optional boldText As Boolean = False)
    <OperationContract()>
    Sub UpdateChart(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double)
    <OperationContract()>
    Sub UpdateChartXValueString(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As String, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double)
    <OperationContract()>
    Sub ReloadTestListAfterTest(ByVal threadName As String)
    <OperationContract()>
    Function DisplayMsgBox(ByVal threadName As String, ByVal prompt As String, ByVal buttons As Integer, Optional ByVal setupID As Long = 0) As Integer
    <OperationContract()>
    Sub SetCurrentTestID(ByVal currentTestID As Integer)
    <OperationContract()>
    Sub UpdateChartAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As Double, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double, ByVal axisXlabel As String, ByVal axisYlabel As String)
    <OperationContract()>
    Sub UpdateChartXValueStringAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue() As String, ByVal yValue() As Double, ByVal upperLimit() As Double, ByVal lowerLimit() As Double, ByVal axisXlabel As String, ByVal axisYlabel As String)
    <OperationContract()>
    Sub SetChartLogarithmic(ByVal threadName As String, ByVal isLogarithmic As Boolean)
    <OperationContract()>
    Sub SetInterfaceAddress(ByVal threadName As String, ByVal InterfaceAddress As String)
    <OperationContract()>
    Function GetStringParameter(ByVal threadName As String) As String
    <OperationContract()>
    Function GetBatchSize(ByVal threadName As String) As Integer
    ' Device session storage: a handle names an object kept in this process, per device thread and storage name.
    <OperationContract()>
    Function GetDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) As IntPtr
    ''' <summary>
    ''' Stores the handle that GetDeviceSessionStorageHandle later returns for the same thread and
    ''' storage name.
    ''' </summary>
    <OperationContract()>
    Sub SetDeviceSessionStorageHandle(ByVal threadname As String, ByVal storageName As String, ByVal storageHandle As IntPtr)
    <OperationContract()>
    Sub FreeDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String)
    ''' <summary>
    ''' Lets a client check for a stored handle before reading or freeing it.
    ''' </summary>
    <OperationContract()>
    Function IsDeviceSessionStorageHandleAllocated(ByVal threadName As String, ByVal storageName As String) As Boolean
End Interface
End Namespace
