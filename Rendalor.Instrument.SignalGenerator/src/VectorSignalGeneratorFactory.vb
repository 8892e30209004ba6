' Turns a model-number string into a vector signal generator driver. IsModelNumberValid maps
' several instrument model strings onto two driver families, and Create builds the driver for that
' family. CreateIInstrument chains the two for the IInstrumentFactory contract and returns Nothing
' for an unknown model instead of throwing. GetVectorSignalGenerators applies the same steps to
' each row of an equipment table and then enforces a minimum count of created drivers.
Imports Rendalor.Instrument

Public Class VectorSignalGeneratorFactory
    Implements IInstrumentFactory

    Public Enum ModelNumber
        Rendalor_MG3700x
        Rendalor_HandHeld_SH
    End Enum

    Public Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument

        Dim modelNumber As VectorSignalGeneratorFactory.ModelNumber
        If IsModelNumberValid(modelNum, modelNumber) Then
            Return Create(modelNumber, interfaceType, address)
        Else
            ' Callers going through IInstrumentFactory must check for Nothing, since here an
            ' unknown model does not throw.
            Return Nothing
        End If
    End Function

    Public Shared Function Create(ByVal modelNumber As ModelNumber, ByVal interfaceType As Instrument.InstrumentObject.HWInterfaceType, ByVal address As String) As IVectorSignalGenerator

        Select Case (modelNumber)

            Case ModelNumber.Rendalor_MG3700x
                Return New Rendalor_MG3700x(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld_SH
                Return New Rendalor_Handheld_SH(interfaceType, address)

            Case Else
                ' Reached only when the ModelNumber is neither of the two declared members, for
                ' example a value cast from an integer.
                Throw New ArgumentException("Model Number " & modelNumber.ToString() & " is not supported!", "modelNumber")

        End Select


    End Function

    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim seriesNum As ModelNumber
        Return IsModelNumberValid(modelNum, seriesNum)
    End Function

    ''' <summary>
    ''' The match ignores case but not surrounding spaces. A Nothing modelNum throws on ToUpper.
    ''' seriesNum is set to Rendalor_MG3700x even when the result is False.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, ByRef seriesNum As ModelNumber) As Boolean

        seriesNum = ModelNumber.Rendalor_MG3700x

        Select Case modelNum.ToUpper
            ' Example: "mg3710a" becomes "MG3710A", matches here, and maps to the MG3700x family
            ' with a True result.
            Case "MG3700A", "MG3710A"                       'Vector Signal Generators
                seriesNum = ModelNumber.Rendalor_MG3700x

            Case "MT8221B", "MT8222B", "MT8220T"        'Hand Held Vector Signal Generators
                seriesNum = ModelNumber.Rendalor_HandHeld_SH

            Case Else
                Return False

        End Select

        Return True
    End Function


    Public Shared Function GetVectorSignalGenerators(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As List(Of IVectorSignalGenerator)

        ' Zero or negative counts are rejected before the table is read.
        If requiredEquipment < 1 Then
            Throw New InstrumentException("Invalid number of required Vector Signal Generators", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If

        Dim vectorSignalGeneratorList As New List(Of IVectorSignalGenerator)

        Try
            For Each equipmentItem In equipment
                Dim tmpModelNum As ModelNumber
                ' Each row holds the model at index 0, the interface type name at index 1 and the
                ' address at index 2. A row with an unrecognized model is skipped without reading
                ' indexes 1 and 2.
                If (IsModelNumberValid(equipmentItem(0).ToString, tmpModelNum)) Then

                    ' Parsing ignores case. An unknown name throws, and the Catch below wraps that
                    ' exception.
                    Dim interfaceType As InstrumentObject.HWInterfaceType = System.Enum.Parse(GetType(InstrumentObject.HWInterfaceType), equipmentItem(1).ToString, True)
                    Dim tmpAddress As String = equipmentItem(2).ToString

                    vectorSignalGeneratorList.Add(Create(tmpModelNum, interfaceType, tmpAddress))
                End If
            Next

        Catch e As Exception
            ' Any failure in the loop, including a Nothing table, ends the whole scan, so no
            ' partial list is returned.
            Throw New InstrumentException("Failed to find and create Vector Signal Generator list", e)
        End Try

        ' Example: requiredEquipment 2 with one recognized row throws here. When there are more
        ' drivers than required, all of them are returned.
        If requiredEquipment > vectorSignalGeneratorList.Count Then
            Throw New InstrumentException("Required number (" & requiredEquipment & ") of equipment unavailable")
        End If

        Return vectorSignalGeneratorList
    End Function
End Class
