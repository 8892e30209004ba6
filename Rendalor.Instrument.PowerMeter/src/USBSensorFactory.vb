''' <summary>
''' Factory to create specified Power Meter Sensor object from the list of Power Meter Sensor Types
''' </summary>
''' <example>
''' The example shows how to use the factory functions
''' <code>
''' Dim myPowerSensor as IInstrument
''' Dim myPowerSensorFactory as USBSensorFactory = new USBSensorFactory()
''' myPowerSensor = myPowerSensorFactory.CreateIInstrument("SC8268", HWInterfaceType.USB, "USB1::2391::2815::MY34212412::0::INSTR")
''' </code>
''' </example>
Public Class USBSensorFactory
    Implements IInstrumentFactory
    ''' <summary>
    ''' Define enumeration for Power Sensor series numbers
    ''' </summary>
    Public Enum ModelNumber
        ''' <summary>
        ''' Rendalor MA24100X
        ''' </summary>
        Rendalor_MA24100x = 1
        ''' <summary>
        ''' Rendalor MA24200X
        ''' </summary>
        Rendalor_MA24200x = 2
        ''' <summary>
        ''' R&S's NRP series
        ''' </summary>
        RS_NRP_Z5x = 3
        ''' <summary>
        ''' Rendalor MA24106A
        ''' </summary>
        Rendalor_MA24106A = 4
        ''' <summary>
        ''' Rendalor PSN50
        ''' </summary>
        Rendalor_PSN50 = 5
        ''' <summary>
        ''' Rendalor MA24108A
        ''' </summary>
        Rendalor_MA24108A = 6
        ''' <summary>
        ''' Rendalor MA24118A
        ''' </summary>
        Rendalor_MA24118A = 7
        ''' <summary>
        '''  Rendalor MA24126A
        ''' </summary>
        Rendalor_MA24126A = 8
        ''' <summary>
        ''' Rendalor MA24105A
        ''' </summary>
        Rendalor_MA24105A = 9
        ''' <summary>
        ''' Rendalor SC8268
        ''' </summary>
        Rendalor_SC8268 = 10
        ''' <summary>
        ''' Rendalor MA24208A
        ''' </summary>
        Rendalor_MA24208A = 11
        ''' <summary>
        ''' Rendalor MA24218A
        ''' </summary>
        Rendalor_MA24218A = 12
        ''' <summary>
        ''' Rendalor MA24330A
        ''' </summary>
        Rendalor_MA24330A = 13
        ''' <summary>
        ''' Rendalor MA24340A
        ''' </summary>
        Rendalor_MA24340A = 14
        ''' <summary>
        ''' Rendalor MA24350A
        ''' </summary>
        Rendalor_MA24350A = 15
        ''' <summary>
        ''' Rendalor SC8361
        ''' </summary>
        Rendalor_SC8361 = 16
    End Enum

    ''' <summary>
    ''' Creates a new instance of a sensor based on the specified model number and interface type.
    ''' </summary>
    ''' <param name="modelNum">String representing the Model Number since model numbers are not always numbers</param>
    ''' <param name="address">VISA address</param>
    ''' <exception cref="auDeviceException">Thrown if an error occurs getting the new instance.</exception>
    ''' <exception cref="ArgumentException">Thrown if the specified model number is not supported.</exception>
    Public Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument
        ' seriesNum holds a usable value only when IsModelNumberValid returns True. Otherwise it
        ' stays 0, which no ModelNumber member uses.
        Dim seriesNum As USBSensorFactory.ModelNumber
        ' An unrecognised model name leaves this as Nothing, so this method returns Nothing
        ' instead of throwing, and callers must test the result.
        Dim result As IInstrument = Nothing

        If IsModelNumberValid(modelNum, seriesNum) Then
            ' Create returns IUSBSensor, which inherits IInstrument, so the result fits this
            ' method's return type without a cast.
            result = Create(seriesNum, interfaceType, address)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Overload for callers that need only a yes/no answer and not the mapped ModelNumber.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim usbSensorNum As USBSensorFactory.ModelNumber
        Return IsModelNumberValid(modelNum, usbSensorNum)
    End Function

    ''' <summary>
    ''' Maps a model name, including alternate names that share a driver, to the ModelNumber used by
    ''' Create. Anything unrecognised returns False and leaves seriesNum at 0.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, ByRef seriesNum As USBSensorFactory.ModelNumber) As Boolean
        ' Resets the ByRef value to 0, so a False return never leaves the caller's earlier value
        ' in place.
        seriesNum = New ModelNumber()
        ' Like compares case-sensitively under the default Option Compare Binary, so the name is
        ' upper-cased and every pattern below must be written in upper case. A Nothing modelNum
        ' fails here with a NullReferenceException.
        Dim model As String = modelNum.ToUpper()

        ' Cases are tested top to bottom and the first match wins. A pattern with no wildcard
        ' matches only the exact whole string, so a name with surrounding spaces or a suffix is
        ' unrecognised. Any new wildcard pattern must go below the exact names it could otherwise
        ' capture.
        Select Case True
            Case model Like "PSN50"
                seriesNum = ModelNumber.Rendalor_PSN50
            Case model Like "MA24105A"
                seriesNum = ModelNumber.Rendalor_MA24105A
            ' Names listed in one Case share one driver: MA24104A and the alternate name here both
            ' use the MA24106A class, and the alternate names in the cases below map the same way.
            Case model Like "MA24106A", model Like "NI USB-5680", model Like "MA24104A"
                seriesNum = ModelNumber.Rendalor_MA24106A
            Case model Like "MA24108A"
                seriesNum = ModelNumber.Rendalor_MA24108A
            Case model Like "MA24118A", model Like "NI USB-5681"
                seriesNum = ModelNumber.Rendalor_MA24118A
            Case model Like "MA24126A"
                seriesNum = ModelNumber.Rendalor_MA24126A
            Case model Like "SC8268"
                seriesNum = ModelNumber.Rendalor_SC8268
            Case model Like "SC8361"
                seriesNum = ModelNumber.Rendalor_SC8361
            Case model Like "MA24208A", model Like "NI USB-5683"
                seriesNum = ModelNumber.Rendalor_MA24208A
            Case model Like "MA24218A", model Like "NI USB-5684"
                seriesNum = ModelNumber.Rendalor_MA24218A
            ' Each MPS name maps one-to-one onto MA24330A, MA24340A or MA24350A.
            Case model Like "MA24330A", model Like "MPS1033"
                seriesNum = ModelNumber.Rendalor_MA24330A
            Case model Like "MA24340A", model Like "MPS1040"
                seriesNum = ModelNumber.Rendalor_MA24340A
            Case model Like "MA24350A", model Like "MPS1050"
                seriesNum = ModelNumber.Rendalor_MA24350A
            ' Matches any name beginning with NRP, including "NRP" alone, and all of them use the
            ' single RS_NRP_Z5x driver.
            Case model Like "NRP*"
                seriesNum = ModelNumber.RS_NRP_Z5x
            Case Else
                Return False
        End Select

        ' Rendalor_MA24100x and Rendalor_MA24200x are never produced here, so Create reaches those
        ' drivers only when it is called with the enum value directly.
        Return True
    End Function

    ''' <summary>
    ''' Creates a new instance of a sensor based on the specified model and interface type.
    ''' </summary>
    ''' <param name="address">VISA address</param>
    ''' <exception cref="auDeviceException">Thrown if an error occurs getting the new instance.</exception>
    ''' <exception cref="ArgumentException">Thrown if the specified model number is not supported.</exception>
    Public Shared Function Create(ByVal modelNumber As USBSensorFactory.ModelNumber, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IUSBSensor
        ' Every ModelNumber member has a case here. Only values outside the enum, such as the 0
        ' left by a failed IsModelNumberValid or an integer cast, fall through to the exception.
        Select Case modelNumber
            Case USBSensorFactory.ModelNumber.Rendalor_PSN50
                Return New Rendalor_PSN50(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24100x
                Return New Rendalor_MA24100x(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24105A
                Return New Rendalor_MA24105A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24106A
                Return New Rendalor_MA24106A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24108A
                Return New Rendalor_MA24108A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24118A
                Return New Rendalor_MA24118A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24126A
                Return New Rendalor_MA24126A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_SC8268
                Return New Rendalor_SC8268(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_SC8361
                Return New Rendalor_SC8361(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24200x
                Return New Rendalor_MA24200x(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24208A
                Return New Rendalor_MA24208A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24218A
                Return New Rendalor_MA24218A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24330A
                Return New Rendalor_MA24330A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24340A
                Return New Rendalor_MA24340A(interfaceType, address)
            Case USBSensorFactory.ModelNumber.Rendalor_MA24350A
                Return New Rendalor_MA24350A(interfaceType, address)
            ' This driver takes only the address, so interfaceType is not passed on for NRP
            ' sensors.
            Case USBSensorFactory.ModelNumber.RS_NRP_Z5x
                Return New RS_NRP_Z5x(address)
        End Select
        Throw New ArgumentException("Model Number " + modelNumber.ToString + " is not supported!", "modelNumber")
    End Function

    ''' <summary>
    ''' Get a list of sensors based upon a provided equipment list
    ''' </summary>
    ''' <param name="equipment">List consisting of: Model Number, Interface Tye, Address</param>
    ''' <param name="requiredEquipment">The number of sensors required for testing.</param>
    ''' <exception cref="auDeviceException">Thrown if an error occurs getting the new instance.</exception>
    Public Shared Function GetUSBSensors(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As List(Of IUSBSensor)

        ' This is checked before the list is read, so a bad count fails even when equipment is
        ' Nothing or empty.
        If requiredEquipment < 1 Then
            Throw New InstrumentException("Invalid number of required USB Sensors", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If
        Dim sensorList As New List(Of IUSBSensor)
        Try
            ' Each row must hold at least three entries in the order model, interface type,
            ' address. A Nothing equipment list or a shorter row throws inside the Try and is
            ' reported as a list failure.
            For Each instrument As List(Of Object) In equipment
                Dim msNum As USBSensorFactory.ModelNumber
                ' Rows whose model name is not recognised are skipped silently and do not count
                ' towards requiredEquipment.
                If IsModelNumberValid(instrument(0).ToString, msNum) Then
                    ' The interface name is matched without regard to case, so "usb" and "USB"
                    ' parse alike. Enum.Parse also accepts numeric text. A name that is not a
                    ' HWInterfaceType member throws ArgumentException, which is wrapped below.
                    Dim ht As InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), instrument(1).ToString, True), InstrumentObject.HWInterfaceType)
                    Dim address As String = instrument(2).ToString
                    sensorList.Add(Create(msNum, ht, address))
                End If
            Next
        Catch ex As Exception
            ' Any failure, including one from a driver constructor, discards the sensors already
            ' created in this call, and the caller gets only the wrapped exception.
            Throw New InstrumentException("Failed to find and create USB sensor list", ex)
        End Try

        ' This check sits outside the Try, so its exception is not wrapped again.
        ' requiredEquipment is a minimum. For example, with three rows of which one has an unknown
        ' model, a value of 2 passes and returns two sensors, while 3 throws. Any sensors beyond
        ' the minimum are still returned.
        If requiredEquipment > sensorList.Count Then
            Throw New InstrumentException("Required number (" & requiredEquipment & ") of equipment unavailable")
        End If

        Return sensorList
    End Function
End Class
