'' <summary>
'' Creates instances of Rendalor.Instrument.PowerMeter.IPowerMeter objects
'' </summary>
''' <summary>
''' A factory for creating Power Meter objects to control
''' Rendalor, Agilent, HP and Elva power meters
''' </summary>
Public Class PowerMeterFactory
   Implements IInstrumentFactory

   ''' <summary>
   ''' Creates an instance of a Power meter
   ''' </summary>
   ''' <param name="modelNum">The model number of the instrument</param>
   ''' <param name="interfaceType">The connection type</param>
   ''' <param name="address">The address of the instrument relative to the interface type</param>
   ''' <returns>A Power Meter instance (if supported)</returns>
   Public Function CreateIInstrument(modelNum As String, interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType, address As String) As IInstrument Implements Rendalor.Instrument.IInstrumentFactory.CreateIInstrument
      Dim modelNumber As ModelNumber
      If IsModelNumberValid(modelNum, modelNumber) Then
         Return Create(modelNumber, interfaceType, address)
      End If
      ' Unsupported model text gives Nothing rather than the ArgumentException that Create throws.
      Return Nothing
   End Function

   ''' <summary>
   ''' Creates an instance of a Power meter
   ''' </summary>
   ''' <param name="modelNumber">The model number of the instrument</param>
   ''' <param name="interfaceType">The connection type</param>
   ''' <param name="address">The address of the instrument relative to the interface type</param>
   ''' <returns>A Power Meter instance (if supported)</returns>
   Public Overloads Shared Function Create(modelNumber As ModelNumber, interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType, address As String) As IPowerMeter
      Select Case modelNumber
         Case ModelNumber.Rendalor_ML2400x
            Return New Rendalor_ML2400x(interfaceType, address)
         ' No model string maps to this value in IsModelNumberValid, so this branch is reached
         ' only when Create is called with the enumeration directly.
         Case ModelNumber.Rendalor_prideVan
            Return New Rendalor_prideVan(interfaceType, address)
         Case ModelNumber.HP_437x
            Return New HP_437x(interfaceType, address)
         Case ModelNumber.Agilent_N432x
            Return New Agilent_N432x(interfaceType, address)
         Case ModelNumber.Elva_DPM
            Return New ELVA_DPM(interfaceType, address)
         ' Any enumeration value without a Case, such as an integer cast to ModelNumber, lands
         ' here.
         Case Else
            Throw New ArgumentException("Model Number " & modelNumber.ToString & " is not supported!", "modelNumber")
      End Select
   End Function

   ''' <summary>
   ''' Identifies whether the specified model number string is supported
   ''' </summary>
   ''' <param name="modelNum">The model number of the instrument</param>
   ''' <returns>True if supported</returns>
   Public Overloads Shared Function IsModelNumberValid(modelNum As String) As Boolean
      Dim modelNumber As ModelNumber
      Return IsModelNumberValid(modelNum, modelNumber)
   End Function

   ''' <summary>
   ''' Identifies whether the specified model number string is supported, and returns the enumeration if so
   ''' </summary>
   ''' <param name="modelNum">The model number of the instrument</param>
   ''' <param name="seriesNum">The series enumeration of the model</param>
   ''' <returns>True if supported</returns>
   Public Overloads Shared Function IsModelNumberValid(modelNum As String, ByRef seriesNum As ModelNumber) As Boolean
      ' Preset so the ByRef output always holds a value, even when False is returned; callers must
      ' check the return value, not seriesNum.
      seriesNum = ModelNumber.Rendalor_ML2400x

      ' Matching ignores case, so "ml2437a" is accepted, but surrounding spaces are not trimmed
      ' and a Nothing string throws here.
      Select Case modelNum.ToUpper
         ' Each family lists every accepted model text; a new model string must be added to the
         ' matching Case or it is reported as unsupported.
         Case "ML2437A", "ML2438A", "ML2487B", "ML2488A", "ML2488B", "ML2495A", "ML2496A"
            seriesNum = ModelNumber.Rendalor_ML2400x

		Case "437A", "437B", "438A"
			seriesNum = ModelNumber.HP_437x

		Case "N432A"
			seriesNum = ModelNumber.Agilent_N432x

		Case "DPM", "DPM-06"
			seriesNum = ModelNumber.Elva_DPM

		Case Else
			Return False
      End Select

      Return True
   End Function

   ''' <summary>
   ''' Provide a list of model numbers identifying Rendalor, Agilent, HP and Elva instruments
   ''' to be used to create a List of PowerMeter objects
   ''' </summary>
   ''' <param name="equipment">The list of key numbers</param>
   ''' <param name="requiredEquipment">The minimum number of required equipment needed; Default is 1</param>
   ''' <returns>A list of PowerMeters</returns>
   Public Shared Function GetPowerMeters(equipment As List(Of List(Of Object)), Optional requiredEquipment As Integer = 1) As List(Of IPowerMeter)
      ' Zero or a negative count is rejected before any meter is created.
      If requiredEquipment < 1 Then
			Throw New Rendalor.Instrument.InstrumentException("Invalid number of required Power Meters", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
      End If

      Dim deviceList As New List(Of Rendalor.Instrument.PowerMeter.IPowerMeter)
      Try
			' Each entry is read as model text, interface name, then address. Unsupported models
			' are skipped silently, but a short entry or an unknown interface name fails the whole
			' list.
			For Each keys As List(Of Object) In equipment
				Dim modelNum As Rendalor.Instrument.PowerMeter.PowerMeterFactory.ModelNumber
            If Rendalor.Instrument.PowerMeter.PowerMeterFactory.IsModelNumberValid(keys(0).ToString, modelNum) Then
               ' The interface name is matched without regard to case.
               Dim interfaceType As Rendalor.Instrument.InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(Rendalor.Instrument.InstrumentObject.HWInterfaceType), keys(1).ToString, True), Rendalor.Instrument.InstrumentObject.HWInterfaceType)
               Dim address As String = keys(2).ToString
					deviceList.Add(Rendalor.Instrument.PowerMeter.PowerMeterFactory.Create(modelNum, interfaceType, address))
				End If
			Next
      Catch ex As Exception
			' Any failure is wrapped, so no partial list is returned.
			Throw New Rendalor.Instrument.InstrumentException("Failed to find and create power meter list", ex)
      End Try

      ' Skipped entries are not counted; for example, three entries with one unsupported model and
      ' requiredEquipment 3 throw here.
      If requiredEquipment > deviceList.Count Then
			Throw New Rendalor.Instrument.InstrumentException("Required number (" & requiredEquipment & ") of equipment unavailable")
      End If

      Return deviceList
   End Function

   ''' <summary>
   ''' Enumerator to avoid having to compare on model number in a string format
   ''' This series enumerator allows more model numbers as newer models are introduced
   ''' </summary>
	Public Enum ModelNumber
		''' <summary>
		''' Rendalor ML2437A, ML2438A, ML2487B, ML2488A, ML2488B, ML2495A, ML2496A
		''' </summary>
		Rendalor_ML2400x = 0

		''' <summary>
		''' Rendalor prideVan Common Device Class
		''' </summary>
		Rendalor_prideVan = 2

		''' <summary>
		''' HP 437A, 437B, 438A
		''' </summary>
		HP_437x = 4

		''' <summary>
		''' Agilent N432A
		''' </summary>
		Agilent_N432x = 5

		''' <summary>
		''' Elva DPM, DPM-06
		''' </summary>
		Elva_DPM = 6
	End Enum
End Class
