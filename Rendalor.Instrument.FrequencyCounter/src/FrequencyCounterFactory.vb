Imports Rendalor.Instrument


''' <summary>
''' Maps model strings from equipment lists to driver instances.
''' </summary>
Public Class FrequencyCounterFactory
    Implements IInstrumentFactory

    Public Enum ModelNumber
        Rendalor_MF2400x
        Agilent_53181x
        Agilent_53131x
        Pendulum_CNT90x
    End Enum

#Region " IInstrumentFactory "

    ''' <summary>
    ''' Implementation of IInstrumentFactory's generic model create function.
    ''' </summary>
    ''' <param name="modelNum"></param>
    ''' <param name="interfaceType"></param>
    ''' <param name="address"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument
        ' Unknown model strings return Nothing here instead of raising an exception, unlike
        ' Create.
        Dim seriesNum As ModelNumber
        If IsModelNumberValid(modelNum, seriesNum) Then
            Return Create(seriesNum, interfaceType, address)
        End If
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Creates an instance of a frequency counter based on the model number.
    ''' </summary>
    ''' <param name="modelNumber"></param>
    ''' <param name="interfaceType"></param>
    ''' <param name="address"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(ByVal modelNumber As ModelNumber, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IFrequencyCounter
        Select Case modelNumber
            Case ModelNumber.Rendalor_MF2400x
                Return New Rendalor_MF2400x(interfaceType, address)
            Case ModelNumber.Agilent_53181x
                Return New Agilent_53181x(interfaceType, address)
            Case ModelNumber.Agilent_53131x
                ' The 53131A uses the Agilent_53181x driver.
                Return New Agilent_53181x(interfaceType, address)
            Case ModelNumber.Pendulum_CNT90x
                Return New Pendulum_CNT90x(interfaceType, address)
            Case Else
                ' Reached only for enum values that have no case above.
                Throw New InstrumentException("Failed to create frequency counter", _
                    New ArgumentException("Model Number " & modelNumber.ToString & " is not supported!", "modelNumber"))
        End Select
    End Function

    ''' <summary>
    ''' Determines if the passed value for MODEL_NUM is a valid model number.
    ''' </summary>
    ''' <param name="modelNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim seriesNum As ModelNumber
        Return IsModelNumberValid(modelNum, seriesNum)
    End Function

    ''' <summary>
    ''' Returns whether the modelNum read from an equipment file is a valid FrequencyCounter model number.
    ''' The seriesNum parameter will be set to the actual series of the frequency counter if known.
    ''' </summary>
    ''' <param name="modelNum"></param>
    ''' <param name="seriesNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, <System.Runtime.InteropServices.Out()> ByRef seriesNum As ModelNumber) As Boolean
        ' The Out parameter must be set on every path. When False is returned it still holds
        ' Rendalor_MF2400x, and that value must not be used.
        seriesNum = ModelNumber.Rendalor_MF2400x
        ' Matching ignores case, but modelNum must not be Nothing.
        Select Case modelNum.ToUpper
            ' Ranges compare by string order, so any text sorting between the bounds matches.
            ' That includes "MF2412B" and also longer strings such as "MF2412AX".
            Case "MF2412A" To "MF2412C", "MF2413A" To "MF2413C", "MF2414A" To "MF2414C" 'MF2412A/B/C, MF2413A/B/C, MF2414A/B/C
                seriesNum = ModelNumber.Rendalor_MF2400x
            Case "53181A"
                seriesNum = ModelNumber.Agilent_53181x
            Case "53131A"
                seriesNum = ModelNumber.Agilent_53131x
            Case "CNT-90" To "CNT-90XL" 'CNT-90 / CNT-90XL 
                seriesNum = ModelNumber.Pendulum_CNT90x
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Create a list of available frequency counters.  Se caller can verify that the required
    ''' counters are available.  To uniquely ID a frequency counter, we must search using something more
    ''' than model number.  Here, I search using model number & driver type and do not rely on name
    ''' (i.e. drivers name changes).
    ''' </summary>
    ''' <param name="equipment">A list containing the list of available equipment with format </param>
    ''' <param name="requiredEquipment">An integer used to determine how many FC were requested</param>
    ''' <remarks></remarks>
    Public Shared Function GetFrequencyCounters(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As List(Of IFrequencyCounter)
        If requiredEquipment < 1 Then
            Throw New InstrumentException("Invalid number of required Frequency Counters", _
                New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If
        Dim frequencyCounters As New List(Of IFrequencyCounter)
        Try
            ' Each entry must hold at least three items: model, interface type name (parsed
            ' ignoring case) and address.
            For Each deviceList As List(Of Object) In equipment
                Dim k2ModelNumber As ModelNumber
                'deviceList[0]=model#, [1]=DriverType, [2]=Address
                If IsModelNumberValid(deviceList.Item(0).ToString, k2ModelNumber) Then
                    frequencyCounters.Add( _
                        Create(k2ModelNumber, _
                                CType(System.Enum.Parse(GetType(InstrumentObject.HWInterfaceType), deviceList.Item(1).ToString, True), InstrumentObject.HWInterfaceType), _
                                deviceList.Item(2).ToString))
                End If
            Next
        Catch ex As Exception
            ' A short entry, an unknown interface name or a null item ends the whole search
            ' here.
            Throw New InstrumentException("Failed to find and create frequency counter list", ex)
        End Try

        ' Empty equipment always fails because at least one counter is required. Extra
        ' counters beyond the required number are still returned.
        If requiredEquipment > frequencyCounters.Count Then
            Throw New InstrumentException("Required number(" & CStr(requiredEquipment) & ") of equipment unavailable")
        End If
        Return frequencyCounters
    End Function

End Class
