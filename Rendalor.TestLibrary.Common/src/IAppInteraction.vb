' Defines the WCF service contract through which test code calls into a host application. Test
' code pulls setup data (assets, settings, folders, device info, test mode) and pushes back
' progress, log and activity text, chart series and message-box prompts. Most operations take a
' thread name, so one host can keep progress, charts and session storage apart for each test
' thread. Operations that return a value are request-reply, so the caller waits for the host's
' answer.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Imports Rendalor.TestLibrary.Common.Rendalor.Services

''' <summary>
''' Endpoint configuration finds this contract by ConfigurationName. Changing that string requires
''' matching configuration changes; renaming the interface alone does not.
''' </summary>
<ServiceContract(ConfigurationName:="IAppInteraction")> _
<GeneratedCode("System.ServiceModel", "4.0.0.0")> _
Public Interface IAppInteraction
    <OperationContract()> _
    Function GetAssetsForTest(ByVal threadName As String) As Dictionary(Of Long, List(Of AssetDetails))

    <OperationContract()> _
    Function GetTestExecutiveSetting() As TestExecutiveSetting

    <OperationContract()> _
    Function GetDirectoryPath(ByVal dirName As String) As String

    <OperationContract()> _
    Function GetATEDataFolder() As String

    <OperationContract()> _
    Function GetDUTInfo(ByVal threadName As String) As DeviceInfo

    <OperationContract()> _
    Function GetTestingMode(ByVal threadName As String) As ProductionTestModeEnum

    <OperationContract()> _
    Function GetProgress(ByVal threadName As String) As Integer

    <OperationContract()> _
    Sub SetProgress(ByVal threadName As String, ByVal value As Integer)

    <OperationContract()> _
    Function AppStartupPath() As String

    <OperationContract()> _
    Sub UpdateLog(ByVal message As String, ByVal severity As TraceEventType)

    <OperationContract()> _
    Sub UpdateActivity(ByVal threadName As String, ByVal message As String, ByVal insertTimestamp As Boolean, ByVal textColor As String, ByVal boldText As Boolean)

    ''' <summary>
    ''' The four chart operations differ only in whether x values are numeric or text and whether
    ''' axis labels are sent. Each one also sends upper and lower limit lists with the series.
    ''' </summary>
    <OperationContract()> _
    Sub UpdateChart(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As List(Of Double), ByVal yValue As List(Of Double), ByVal upperLimit As List(Of Double), ByVal lowerLimit As List(Of Double))

    <OperationContract()> _
    Sub UpdateChartXValueString(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As List(Of String), ByVal yValue As List(Of Double), ByVal upperLimit As List(Of Double), ByVal lowerLimit As List(Of Double))

    <OperationContract()> _
    Sub UpdateChartAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As List(Of Double), ByVal yValue As List(Of Double), ByVal upperLimit As List(Of Double), ByVal lowerLimit As List(Of Double), ByVal axisXlabel As String, ByVal axisYlabel As String)

    <OperationContract()> _
    Sub UpdateChartXValueStringAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As List(Of String), ByVal yValue As List(Of Double), ByVal upperLimit As List(Of Double), ByVal lowerLimit As List(Of Double), ByVal axisXlabel As String, ByVal axisYlabel As String)

    <OperationContract()> _
    Sub ReloadTestListAfterTest(ByVal threadName As String)

    ''' <summary>
    ''' This operation is not marked one-way, so a caller on a test thread blocks until the host
    ''' returns the chosen button as an Integer.
    ''' </summary>
    <OperationContract()> _
    Function DisplayMsgBox(ByVal threadName As String, _
                           ByVal prompt As String, _
                           ByVal buttons As Integer, _
                           ByVal setupID As Long) As Integer

    ''' <summary>
    ''' Unlike most operations, this one takes no thread name, so nothing in the call ties the ID to
    ''' a particular test thread.
    ''' </summary>
    <OperationContract()> _
    Sub SetCurrentTestID(ByVal currentTestID As Integer)

    ' Device Session Storage
    <OperationContract()> _
    Function GetDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) As IntPtr

    ''' <summary>
    ''' Handles travel as IntPtr values, which address memory only inside the process that created
    ''' them. Get, Set, Free and IsAllocated all use the same thread name and storage name as their
    ''' key.
    ''' </summary>
    <OperationContract()> _
    Sub SetDeviceSessionStorageHandle(ByVal threadname As String, ByVal storageName As String, ByVal storageHandle As IntPtr)

    <OperationContract()> _
    Sub FreeDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String)

    <OperationContract()> _
    Function IsDeviceSessionStorageHandleAllocated(ByVal threadName As String, ByVal storageName As String) As Boolean

    <OperationContract()> _
    Function GetStringParameter(ByVal threadName As String) As String

    <OperationContract()> _
    Function GetBatchSize(ByVal threadName As String) As Integer

    <OperationContract()> _
    Sub SetChartLogarithmic(ByVal threadName As String, ByVal isLogarithmic As Boolean)

    <OperationContract()> _
    Sub SetInterfaceAddress(ByVal threadName As String, ByVal InterfaceAddress As String)

End Interface
