''' <summary>
''' Maps model number strings to the three generator classes and builds them, either one at a time
''' through the IInstrumentFactory entry point or in bulk from an equipment list. IsModelNumberValid
''' turns a string into a ModelNumber, Create builds the matching class, and GetWaveformGenerators
''' chains the two over the rows of the list. Several newer model strings share a class with an
''' older model, so they get that class's command set.
''' </summary>
Public Class WaveformGeneratorFactory
    Implements IInstrumentFactory

    Public Enum ModelNumber
        Agilent_33120A
        Agilent_33220A
        Agilent_33250A
    End Enum

    ''' <summary>
    ''' An unrecognised model string returns Nothing rather than throwing; only Create throws, and
    ''' only for an undefined enum value.
    ''' </summary>
    Public Function CreateIInstrument(modelNum As String, interfaceType As InstrumentObject.HWInterfaceType, address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument
        Dim model As ModelNumber
        If IsModelNumberValid(modelNum, model) Then
            Return Create(model, interfaceType, address)
        End If
        Return Nothing
    End Function

    Public Shared Function Create(ByVal modelNumber As ModelNumber, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IWaveformGenerator
        Select Case modelNumber
            Case WaveformGeneratorFactory.ModelNumber.Agilent_33120A
                Return New Agilent_33120A(interfaceType, address)
            Case WaveformGeneratorFactory.ModelNumber.Agilent_33220A
                Return New Agilent_33220A(interfaceType, address)
            Case WaveformGeneratorFactory.ModelNumber.Agilent_33250A
                Return New Agilent_33250A(interfaceType, address)
            Case Else
                Throw New ArgumentException("Model Number " + modelNumber.ToString + " is not supported!", "modelNumber")
        End Select
    End Function

    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim seriesNum As ModelNumber
        Return IsModelNumberValid(modelNum, seriesNum)
    End Function

    Public Shared Function IsModelNumberValid(ByVal modelNum As String, ByRef seriesNum As WaveformGeneratorFactory.ModelNumber) As Boolean
        ' The out value is set before matching, so it still holds Agilent_33120A when the method
        ' returns False; callers must check the return value, not the out value.
        seriesNum = ModelNumber.Agilent_33120A

        ' Matching ignores case through ToUpper, so "33220a" maps to Agilent_33220A, but spaces
        ' are not trimmed, so " 33220A" is rejected. A Nothing string throws here.
        Select Case modelNum.ToUpper
            Case "33120A"
                seriesNum = ModelNumber.Agilent_33120A
            ' 33509B and 33210A reuse the 33220A class and its commands; in the same way, 33500B
            ' and 33511B below reuse the 33250A class.
            Case "33220A", "33509B", "33210A"
                seriesNum = ModelNumber.Agilent_33220A
            Case "33250A", "33500B", "33511B"
                seriesNum = ModelNumber.Agilent_33250A
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Get waveform generator.
    ''' </summary>
    ''' <param name="equipment">List of available equipment.</param>
    ''' <param name="requiredEquipment">Number of required equipment.</param>
    ''' <returns>List of generators.</returns>
    Public Shared Function GetWaveformGenerators(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As Generic.List(Of IWaveformGenerator)
        If requiredEquipment < 1 Then
            Throw New InstrumentException("Invalid number of required Waveform Generators", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If

        Dim generators = New List(Of IWaveformGenerator)
        Try

            ' Each item is a list of specific piece of equipment.
            For Each item As List(Of Object) In equipment
                Dim modelNum As ModelNumber
                ' Each row is read as model, interface and address at indices 0 to 2. A row with
                ' an unknown model is skipped without error, but a short row or a null entry
                ' throws and is wrapped below.
                If IsModelNumberValid(item.Item(0).ToString, modelNum) Then
                    ' The interface name is parsed without regard to case, so any casing of a
                    ' member name is accepted; an unknown name throws ArgumentException.
                    Dim inter As InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), item.Item(1).ToString, True), InstrumentObject.HWInterfaceType)
                    Dim address As String = item.Item(2).ToString()
                    generators.Add(Create(modelNum, inter, address))
                End If
            Next
        Catch ex As Exception
            ' Any failure in the loop, including a null equipment list, discards the partly built
            ' list and is rethrown with the original exception as the inner one.
            Throw New InstrumentException("Failed to find and create waveform generator list", ex)
        End Try

        ' Checked only after the loop: with requiredEquipment 2 and one recognised row, this
        ' throws even though one generator was built. If there are more than required, all of them
        ' are returned.
        If requiredEquipment > generators.Count Then
            Throw New InstrumentException("Required number (" & requiredEquipment & ") of equipment unavailable")
        End If

        Return generators
    End Function
End Class
