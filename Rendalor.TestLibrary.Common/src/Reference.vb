
''' <summary>
''' Gives test code a typed WCF proxy for the IAppInteraction service contract and declares the data
''' contracts that travel over it. Each AppInteractionClient member passes its arguments unchanged
''' to MyBase.Channel, which ClientBase builds from the endpoint chosen in the constructor. Every
''' call is therefore a synchronous round trip, and service faults, timeouts and communication
''' errors reach the caller as exceptions. Most operations carry a threadName string through to the
''' service as is. AssetDetails, TestExecutiveSetting and DeviceInfo are property bags filled by the
''' DataContractSerializer, and each keeps in ExtensionData any element the service sends that the
''' class does not declare.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class AppInteractionClient
    Inherits System.ServiceModel.ClientBase(Of Global.Rendalor.TestLibrary.Common.IAppInteraction)
    Implements Global.Rendalor.TestLibrary.Common.IAppInteraction
    
    ''' <summary>
    ''' Uses the client endpoint from the application configuration file; ClientBase throws
    ''' InvalidOperationException if the configuration holds no endpoint, or more than one, for this
    ''' contract.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Selects the configured client endpoint whose name equals endpointConfigurationName, and
    ''' throws if no endpoint has that name.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding and behaviors of the named endpoint but replaces its address, so
    ''' remoteAddress must parse as an absolute URI.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Same as the string overload, but takes an EndpointAddress that is already built, which can
    ''' also carry identity and headers.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file: binding and address come from code, so the caller sets every
    ''' binding value, such as timeouts and message size limits.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' The first use of Channel opens the proxy if it is not open yet. An empty or Nothing
    ''' dictionary from the service is passed straight through without any check.
    ''' </summary>
    Public Function GetAssetsForTest(ByVal threadName As String) As System.Collections.Generic.Dictionary(Of Long, System.Collections.Generic.List(Of Global.Rendalor.TestLibrary.Common.Rendalor.Services.AssetDetails)) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetAssetsForTest
        Return MyBase.Channel.GetAssetsForTest(threadName)
    End Function
    
    ''' <summary>
    ''' The setting object is a new deserialized copy on each call, so changes made to it stay local
    ''' and are never sent back.
    ''' </summary>
    Public Function GetTestExecutiveSetting() As Global.Rendalor.TestLibrary.Common.Rendalor.Services.TestExecutiveSetting Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetTestExecutiveSetting
        Return MyBase.Channel.GetTestExecutiveSetting
    End Function
    
    ''' <summary>
    ''' The path is returned as text and is neither checked nor normalized on this side.
    ''' </summary>
    Public Function GetDirectoryPath(ByVal dirName As String) As String Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetDirectoryPath
        Return MyBase.Channel.GetDirectoryPath(dirName)
    End Function
    
    Public Function GetATEDataFolder() As String Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetATEDataFolder
        Return MyBase.Channel.GetATEDataFolder
    End Function
    
    ''' <summary>
    ''' Like the settings call, each call returns a separate DeviceInfo copy, so two calls never
    ''' share one object.
    ''' </summary>
    Public Function GetDUTInfo(ByVal threadName As String) As Global.Rendalor.TestLibrary.Common.Rendalor.Services.DeviceInfo Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetDUTInfo
        Return MyBase.Channel.GetDUTInfo(threadName)
    End Function
    
    Public Function GetTestingMode(ByVal threadName As String) As Global.Rendalor.TestLibrary.Common.Rendalor.Services.ProductionTestModeEnum Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetTestingMode
        Return MyBase.Channel.GetTestingMode(threadName)
    End Function
    
    ''' <summary>
    ''' The value travels as a plain Integer, and no range check is applied on either GetProgress or
    ''' SetProgress here.
    ''' </summary>
    Public Function GetProgress(ByVal threadName As String) As Integer Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetProgress
        Return MyBase.Channel.GetProgress(threadName)
    End Function
    
    Public Sub SetProgress(ByVal threadName As String, ByVal value As Integer) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.SetProgress
        MyBase.Channel.SetProgress(threadName, value)
    End Sub
    
    Public Function AppStartupPath() As String Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.AppStartupPath
        Return MyBase.Channel.AppStartupPath
    End Function
    
    ''' <summary>
    ''' Unlike the activity and chart calls, this takes no threadName, so nothing in the call ties
    ''' the message to one test thread; the TraceEventType travels as an enum value.
    ''' </summary>
    Public Sub UpdateLog(ByVal message As String, ByVal severity As System.Diagnostics.TraceEventType) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateLog
        MyBase.Channel.UpdateLog(message, severity)
    End Sub
    
    ''' <summary>
    ''' textColor is an opaque string handed to the service without validation, and insertTimestamp
    ''' and boldText are passed on as given.
    ''' </summary>
    Public Sub UpdateActivity(ByVal threadName As String, ByVal message As String, ByVal insertTimestamp As Boolean, ByVal textColor As String, ByVal boldText As Boolean) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateActivity
        MyBase.Channel.UpdateActivity(threadName, message, insertTimestamp, textColor, boldText)
    End Sub
    
    ''' <summary>
    ''' The four lists travel as separate arrays, and their lengths are not compared here, so
    ''' pairing each point with its limits is left entirely to the service.
    ''' </summary>
    Public Sub UpdateChart(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As System.Collections.Generic.List(Of Double), ByVal yValue As System.Collections.Generic.List(Of Double), ByVal upperLimit As System.Collections.Generic.List(Of Double), ByVal lowerLimit As System.Collections.Generic.List(Of Double)) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateChart
        MyBase.Channel.UpdateChart(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit)
    End Sub
    
    ''' <summary>
    ''' Same payload as UpdateChart, except that the X values are sent as strings rather than as
    ''' numbers.
    ''' </summary>
    Public Sub UpdateChartXValueString(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As System.Collections.Generic.List(Of String), ByVal yValue As System.Collections.Generic.List(Of Double), ByVal upperLimit As System.Collections.Generic.List(Of Double), ByVal lowerLimit As System.Collections.Generic.List(Of Double)) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateChartXValueString
        MyBase.Channel.UpdateChartXValueString(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit)
    End Sub
    
    ''' <summary>
    ''' Adds the two axis label strings to the UpdateChart payload in the same call, rather than
    ''' through a separate request.
    ''' </summary>
    Public Sub UpdateChartAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As System.Collections.Generic.List(Of Double), ByVal yValue As System.Collections.Generic.List(Of Double), ByVal upperLimit As System.Collections.Generic.List(Of Double), ByVal lowerLimit As System.Collections.Generic.List(Of Double), ByVal axisXlabel As String, ByVal axisYlabel As String) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateChartAndLabels
        MyBase.Channel.UpdateChartAndLabels(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    
    Public Sub UpdateChartXValueStringAndLabels(ByVal threadName As String, ByVal seriesName As String, ByVal xValue As System.Collections.Generic.List(Of String), ByVal yValue As System.Collections.Generic.List(Of Double), ByVal upperLimit As System.Collections.Generic.List(Of Double), ByVal lowerLimit As System.Collections.Generic.List(Of Double), ByVal axisXlabel As String, ByVal axisYlabel As String) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.UpdateChartXValueStringAndLabels
        MyBase.Channel.UpdateChartXValueStringAndLabels(threadName, seriesName, xValue, yValue, upperLimit, lowerLimit, axisXlabel, axisYlabel)
    End Sub
    
    Public Sub ReloadTestListAfterTest(ByVal threadName As String) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.ReloadTestListAfterTest
        MyBase.Channel.ReloadTestListAfterTest(threadName)
    End Sub
    
    ''' <summary>
    ''' The calling thread waits for the Integer reply; if the service takes longer than the
    ''' binding's send timeout, the call fails with a TimeoutException instead of returning. buttons
    ''' is a plain Integer, so any value is sent unchecked.
    ''' </summary>
    Public Function DisplayMsgBox(ByVal threadName As String, ByVal prompt As String, ByVal buttons As Integer, ByVal setupID As Long) As Integer Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.DisplayMsgBox
        Return MyBase.Channel.DisplayMsgBox(threadName, prompt, buttons, setupID)
    End Function
    
    ''' <summary>
    ''' Takes no threadName, unlike most operations in this proxy.
    ''' </summary>
    Public Sub SetCurrentTestID(ByVal currentTestID As Integer) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.SetCurrentTestID
        MyBase.Channel.SetCurrentTestID(currentTestID)
    End Sub
    
    ''' <summary>
    ''' Storage handles are addressed by the pair of threadName and storageName across the Get, Set,
    ''' Free and IsAllocated calls. An IntPtr crosses the channel as a plain number, so the proxy
    ''' neither owns nor releases what it points to.
    ''' </summary>
    Public Function GetDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) As System.IntPtr Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetDeviceSessionStorageHandle
        Return MyBase.Channel.GetDeviceSessionStorageHandle(threadName, storageName)
    End Function
    
    Public Sub SetDeviceSessionStorageHandle(ByVal threadname As String, ByVal storageName As String, ByVal storageHandle As System.IntPtr) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.SetDeviceSessionStorageHandle
        MyBase.Channel.SetDeviceSessionStorageHandle(threadname, storageName, storageHandle)
    End Sub
    
    ''' <summary>
    ''' Sends only the two names; no handle value goes with the request, and any value the caller
    ''' still holds locally is left as it is.
    ''' </summary>
    Public Sub FreeDeviceSessionStorageHandle(ByVal threadName As String, ByVal storageName As String) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.FreeDeviceSessionStorageHandle
        MyBase.Channel.FreeDeviceSessionStorageHandle(threadName, storageName)
    End Sub
    
    Public Function IsDeviceSessionStorageHandleAllocated(ByVal threadName As String, ByVal storageName As String) As Boolean Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.IsDeviceSessionStorageHandleAllocated
        Return MyBase.Channel.IsDeviceSessionStorageHandleAllocated(threadName, storageName)
    End Function
    
    Public Function GetStringParameter(ByVal threadName As String) As String Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetStringParameter
        Return MyBase.Channel.GetStringParameter(threadName)
    End Function
    
    ''' <summary>
    ''' The Integer is returned as sent, with no lower bound applied, so a caller that sizes loops
    ''' by it must handle zero itself.
    ''' </summary>
    Public Function GetBatchSize(ByVal threadName As String) As Integer Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.GetBatchSize
        Return MyBase.Channel.GetBatchSize(threadName)
    End Function
    
    ''' <summary>
    ''' One Boolean per call; the proxy keeps no chart state, so each call stands alone.
    ''' </summary>
    Public Sub SetChartLogarithmic(ByVal threadName As String, ByVal isLogarithmic As Boolean) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.SetChartLogarithmic
        MyBase.Channel.SetChartLogarithmic(threadName, isLogarithmic)
    End Sub
    
    ''' <summary>
    ''' Sends the address as text; it is not parsed or checked on this side.
    ''' </summary>
    Public Sub SetInterfaceAddress(ByVal threadName As String, ByVal InterfaceAddress As String) Implements Global.Rendalor.TestLibrary.Common.IAppInteraction.SetInterfaceAddress
        MyBase.Channel.SetInterfaceAddress(threadName, InterfaceAddress)
    End Sub
End Class

Namespace Rendalor.Services
    
    ''' <summary>
    ''' Name and Namespace fix the wire identity of the type, so the class can be renamed or moved
    ''' in code without breaking the exchange, while changing either value does break it.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="AssetDetails", [Namespace]:="http://schemas.datacontract.org/2004/07/Rendalor.Services"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class AssetDetails
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Holds elements received from the service that this class does not declare, so they are
        ''' written back if the same object is sent again; it stays Nothing for objects built
        ''' locally.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Backing fields are not serialized themselves; only the properties marked DataMember are.
        ''' </summary>
        Private AddressField As String
        
        Private AssetNumberField As String
        
        ''' <summary>
        ''' A raw Integer on the wire; nothing in this proxy gives meaning to its values.
        ''' </summary>
        Private InterfaceTypeField As Integer
        
        Private IsCharacterizedField As Boolean
        
        Private IsDUTField As Boolean
        
        Private ManufacturerField As String
        
        Private ModelNumberField As String
        
        Private SerialNumberField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no explicit Name, each member is serialized under its property name, so renaming a
        ''' property changes the element name and the service value would no longer bind. With
        ''' IsRequired left off, a missing element leaves the default: Nothing for String, False for
        ''' Boolean and 0 for Integer.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Address() As String
            Get
                Return Me.AddressField
            End Get
            Set
                Me.AddressField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Order given, the serializer writes and expects members in alphabetical order,
        ''' which is why the properties run Address to SerialNumber; declaration order in the class
        ''' has no effect on the wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AssetNumber() As String
            Get
                Return Me.AssetNumberField
            End Get
            Set
                Me.AssetNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Deserialization assigns the value directly through this setter, so any Integer the
        ''' service sends is accepted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InterfaceType() As Integer
            Get
                Return Me.InterfaceTypeField
            End Get
            Set
                Me.InterfaceTypeField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsCharacterized() As Boolean
            Get
                Return Me.IsCharacterizedField
            End Get
            Set
                Me.IsCharacterizedField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Received as an independent Boolean; nothing here ties IsDUT to IsCharacterized or to any
        ''' other member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsDUT() As Boolean
            Get
                Return Me.IsDUTField
            End Get
            Set
                Me.IsDUTField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Manufacturer() As String
            Get
                Return Me.ManufacturerField
            End Get
            Set
                Me.ManufacturerField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ModelNumber() As String
            Get
                Return Me.ModelNumberField
            End Get
            Set
                Me.ModelNumberField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SerialNumber() As String
            Get
                Return Me.SerialNumberField
            End Get
            Set
                Me.SerialNumberField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' In this proxy it arrives only as the reply to GetTestExecutiveSetting and follows the same
    ''' wire rules as AssetDetails.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="TestExecutiveSetting", [Namespace]:="http://schemas.datacontract.org/2004/07/Rendalor.Services"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class TestExecutiveSetting
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private AssetTrackingFlagField As Boolean
        
        Private ContinueOnFailureFlagField As Boolean
        
        Private DebugModeFlagField As Boolean
        
        ''' <summary>
        ''' The serializer writes enum values by member name rather than by number, so both sides
        ''' must agree on the member names.
        ''' </summary>
        Private TestExecutiveModeField As Global.Rendalor.TestLibrary.Common.Rendalor.Services.ApplicationModeEnum
        
        Private TestExecutiveVersionField As String
        
        Private TestLibraryGPRGField As String
        
        Private TestLibraryVersionField As String
        
        Private TestStationField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A flag missing from the message arrives as False, so an absent flag reads the same as
        ''' one switched off.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AssetTrackingFlag() As Boolean
            Get
                Return Me.AssetTrackingFlagField
            End Get
            Set
                Me.AssetTrackingFlagField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ContinueOnFailureFlag() As Boolean
            Get
                Return Me.ContinueOnFailureFlagField
            End Get
            Set
                Me.ContinueOnFailureFlagField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DebugModeFlag() As Boolean
            Get
                Return Me.DebugModeFlagField
            End Get
            Set
                Me.DebugModeFlagField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TestExecutiveMode() As Global.Rendalor.TestLibrary.Common.Rendalor.Services.ApplicationModeEnum
            Get
                Return Me.TestExecutiveModeField
            End Get
            Set
                Me.TestExecutiveModeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Version strings are carried as text; nothing here parses or compares them.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TestExecutiveVersion() As String
            Get
                Return Me.TestExecutiveVersionField
            End Get
            Set
                Me.TestExecutiveVersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized under the exact property name, with the letter case as written, so this
        ''' spelling must match the service member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TestLibraryGPRG() As String
            Get
                Return Me.TestLibraryGPRGField
            End Get
            Set
                Me.TestLibraryGPRGField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TestLibraryVersion() As String
            Get
                Return Me.TestLibraryVersionField
            End Get
            Set
                Me.TestLibraryVersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Alphabetically the last member, so it is the last element the serializer writes for this
        ''' type.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TestStation() As String
            Get
                Return Me.TestStationField
            End Get
            Set
                Me.TestStationField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Returned by GetDUTInfo. Unlike AssetDetails, it names its address InterfaceAddress, adds
    ''' Version and has no AssetNumber, IsDUT or IsCharacterized, so the two types are not
    ''' interchangeable on the wire.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="DeviceInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/Rendalor.Services"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class DeviceInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private InterfaceAddressField As String
        
        Private InterfaceTypeField As Integer
        
        Private ManufacturerField As String
        
        Private ModelNumberField As String
        
        Private SerialNumberField As String
        
        Private VersionField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Changing InterfaceAddress on a received DeviceInfo changes only the local copy;
        ''' SetInterfaceAddress is the call that sends an address to the service.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InterfaceAddress() As String
            Get
                Return Me.InterfaceAddressField
            End Get
            Set
                Me.InterfaceAddressField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same raw Integer on the wire as AssetDetails.InterfaceType, with no enum to constrain
        ''' it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InterfaceType() As Integer
            Get
                Return Me.InterfaceTypeField
            End Get
            Set
                Me.InterfaceTypeField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Manufacturer() As String
            Get
                Return Me.ManufacturerField
            End Get
            Set
                Me.ManufacturerField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ModelNumber() As String
            Get
                Return Me.ModelNumberField
            End Get
            Set
                Me.ModelNumberField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SerialNumber() As String
            Get
                Return Me.SerialNumberField
            End Get
            Set
                Me.SerialNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Alphabetically the last member, so Version is the last element written for DeviceInfo,
        ''' and it is Nothing when the service leaves it out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Version() As String
            Get
                Return Me.VersionField
            End Get
            Set
                Me.VersionField = value
            End Set
        End Property
    End Class
End Namespace
