' Turns a signal generator model-number string into a driver object. CreateIInstrument and
' GetSignalGenerators both pass the string to IsModelNumberValid, which uppercases it and matches
' it against fixed lists to get a ModelNumber series. Create then picks the driver class for that
' series. For the handheld series, Create first opens and closes a session to the instrument to
' read its model and firmware version, because MT8221B/MT8222B units on firmware below 1.78 need a
' separate driver. Every member except the interface method is Shared, and no state is kept
' between calls.
Imports System.Collections.Generic
Public Class SignalGeneratorFactory
    Implements IInstrumentFactory
#Region "Public Enums"
    ''' <summary>
    ''' Each value names a driver family, not a single model. Many model strings map to one value,
    ''' as IsModelNumberValid shows.
    ''' </summary>
    Public Enum ModelNumber
        Rendalor_MG3690x
        HP_8648x
        Rendalor_MG3700x
        Rendalor_HandHeld_SH
        Rendalor_auMG369xB
        Rendalor_MG36200x
    End Enum
#End Region
#Region "IInstrumentFactory Interface Method"
    ''' <summary>
    ''' An unrecognised model string returns Nothing rather than throwing, so callers of the
    ''' interface must check for Nothing.
    ''' </summary>
    Public Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument
        Dim sgModelNum As ModelNumber

        'Find Model Number
        If (IsModelNumberValid(modelNum, sgModelNum) = True) Then
            'Create the Instrument
            Return Create(sgModelNum, interfaceType, address)
        Else
            Return Nothing
        End If

    End Function
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Creates a Signal Generator object
    ''' </summary>
    ''' <returns>ISignalGenerator representing the Signal Generator created</returns>
    Public Shared Function Create(ByVal modelNumber As ModelNumber, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As ISignalGenerator
        ' All six enum members have a case, so Case Else is reached only by an integer cast to
        ' ModelNumber that matches no member.
        Select Case modelNumber
            Case SignalGeneratorFactory.ModelNumber.Rendalor_MG3690x
                Return New Rendalor_MG3690x(interfaceType, address)
            Case SignalGeneratorFactory.ModelNumber.HP_8648x
                Return New HP_8648x(interfaceType, address)
            Case SignalGeneratorFactory.ModelNumber.Rendalor_MG3700x
                Return New Rendalor_MG3700x(interfaceType, address)
            Case SignalGeneratorFactory.ModelNumber.Rendalor_HandHeld_SH
                'Get the Model and Version
                Dim modelNumberString As String = Nothing
                Dim version As String = Nothing
                ' This talks to the hardware at the given address. If the query fails before the
                ' model is read, modelNumberString stays Nothing, and the Else branch below picks
                ' the SH driver.
                Call GetModelAndFWVersion(interfaceType, address, modelNumberString, version)
                'Check for Old Firmware MT822xB
                If ((modelNumberString = "MT8221B") Or (modelNumberString = "MT8222B")) Then
                    ' The version arrives trimmed to major.minor. For example, "V1.75.3" becomes
                    ' "1.75", which is below 1.78 and selects the pre-1.78 driver, while "1.80"
                    ' selects the SH driver.
                    If (Val(version) < 1.78) Then
                        'Pre FW 1.78 MT822xB
                        Return New Rendalor_Handheld_MT822xB_Pre1_78(interfaceType, address)
                    Else
                        'Post FW 1.78 MT822xB, use SHxxxB Driver
                        Return New Rendalor_Handheld_SH(interfaceType, address)
                    End If
                Else
                    'All other SHxxxB use SHxxxB Driver
                    Return New Rendalor_Handheld_SH(interfaceType, address)
                End If
            Case SignalGeneratorFactory.ModelNumber.Rendalor_auMG369xB
                Return New Rendalor_auMG369xb(interfaceType, address)
            Case SignalGeneratorFactory.ModelNumber.Rendalor_MG36200x
                Return New Rendalor_MG36200x(interfaceType, address)
            Case Else
                Throw New ArgumentException("Model Number " & modelNumber.ToString & " is not supported!", "modelNumber")
        End Select
    End Function
    ''' <summary>
    ''' Same as the two-argument overload, but the matched series is thrown away and only the yes/no
    ''' answer is returned.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim sgModelNum As ModelNumber

        Return (IsModelNumberValid(modelNum, sgModelNum))

    End Function
    ''' <summary>
    ''' seriesNum is set to Rendalor_MG3690x before any matching, so it holds that value even when
    ''' False is returned; callers must check the result first. A Nothing modelNum throws at
    ''' ToUpper.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, ByRef seriesNum As ModelNumber) As Boolean
        Dim retBool As Boolean = False
        Dim tempStr As String

        'Fill in default series
        seriesNum = ModelNumber.Rendalor_MG3690x
        'Convert string to uppercase to make comparison (Case Insensitive)
        tempStr = modelNum.ToUpper

        'MG369xA
        Select Case tempStr
            ' These MG3704x models share the MG3690x driver family.
            Case "MG37040A", "MG37042A", "MG37043A", "MG37044A", "MG37045A", "MG37047A"
                seriesNum = ModelNumber.Rendalor_MG3690x
                Return True
            ' These are string ranges under ordinary string comparison, not model lists. For
            ' example, "MG3691B" matches, and so does "MG3691BX", because it sorts after "MG3691A"
            ' and before "MG3691C".
            Case "MG3691A" To "MG3691C",
                "MG3692A" To "MG3692C",
                "MG3693A" To "MG3693C",
                "MG3694A" To "MG3694C",
                "MG3695A" To "MG3695C",
                "MG3696A" To "MG3696C",
                "MG3697A" To "MG3697C"
                seriesNum = ModelNumber.Rendalor_MG3690x
                Return True
        End Select

        'MG369xB
        Select Case tempStr
            ' Exact matches only. Entries with suffixes, such as "68369A/NV", must be given in
            ' full.
            Case "68037B",
                "68045B", "68047B",
                "68053B", "68055B", "68059B",
                "68063B", "68065B", "68069B",
                "68075B", "68077B",
                "68085B", "68087B",
                "68095B", "68097B",
                "68017C", "68037C", "68047C", "68067C", "68077C", "68087C", "68097C",
                "68137A", "68147A", "68163A",
                "68137B", "68147B",
                "68153B", "68159B", "68163B", "68169B",
                "68117C", "68137C", "68147C", "68167C", "68177C", "68187C", "68197C",
                "68237B", "68245B", "68247B",
                "68253B", "68255B", "68259B",
                "68263B", "68265B", "68269B",
                "68275B", "68277B",
                "68285B", "68287B",
                "68295B", "68297B",
                "68337B",
                "68345B", "68347B",
                "68353B", "68355B", "68359B",
                "68363B", "68365B", "68369B",
                "68375B", "68377B",
                "68385B", "68387B",
                "68395B", "68397B",
                "68317C", "68337C", "68347C",
                "68369A/NV", "68377C", "68387C", "68397C"
                seriesNum = ModelNumber.Rendalor_MG3690x
                Return True
        End Select

        'MG369xC
        Select Case tempStr
            ' Like the previous group, these exact model strings also map to the MG3690x family.
            Case "69037A",
                "69045A", "69047A",
                "69053A", "69055A", "69059A",
                "69063A", "69065A", "69069A",
                "69075A", "69077A",
                "69085A", "69087A",
                "69095A", "69097A",
                "69017B", "69037B", "69047B", "69067B", "69077B", "69087B", "69097B",
                "69117B", "69137B", "69147B", "69167B", "69169A", "69169B", "69177B", "69187B", "69197B",
                "69237A", "69245A", "69247A",
                "69253A", "69255A", "69259A",
                "69263A", "69265A", "69269A",
                "69275A", "69277A",
                "69285A", "69287A",
                "69295A", "69297A",
                "69337A",
                "69345A", "69347A",
                "69353A", "69355A", "69359A",
                "69363A", "69365A", "69369A",
                "69375A", "69377A",
                "69385A", "69387A",
                "69395A", "69397A",
                "69317B", "69337B", "69347B",
                "69367B", "69377B", "69387B", "69397B"
                seriesNum = ModelNumber.Rendalor_MG3690x
                Return True
        End Select
        
        ' Each remaining family maps to its own series value, in contrast to the three groups
        ' above.
        Select Case tempStr
            Case "8648D"
                seriesNum = ModelNumber.HP_8648x
                Return True
            'MG3700A
            Case "MG3700A", _
            "MG3710A"
                seriesNum = ModelNumber.Rendalor_MG3700x
                Return True
            'Handhelds
            Case "MT8221B", "MT8222B", "S412E", "MS2720T", "MT8220T"
                seriesNum = ModelNumber.Rendalor_HandHeld_SH
                Return True
            'MG36200x
            Case "MG36221A", "MG36222A", "MG36231A", "MG36232A", "MG36241A", "MG36242A", "MG36251A", "MG36252A", "MG36271A", "MG36272A", _
                 "MG36221A_GRR", "MG36221A_REPEAT", "MG36241A_GRR", "MG36241A_REPEAT", "MG36271A_REPEAT", "MG36241A-SM7156", "MG36271A-SM7157"
                seriesNum = ModelNumber.Rendalor_MG36200x
                Return True
        End Select

        ' Reached only when no Select Case above matched.
        Return False
    End Function

    ''' <summary>
    ''' Each row of equipment holds the model string at index 0, an interface type name at index 1
    ''' (parsed ignoring case) and an address at index 2. Rows with unknown models are skipped
    ''' without error. The list keeps the order of the matching rows.
    ''' </summary>
    Public Shared Function GetSignalGenerators(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As List(Of ISignalGenerator)

        Dim retSignalGenerator As SignalGeneratorFactory.ModelNumber
        Dim rtnList As List(Of ISignalGenerator)

        ' This check runs before any row is read, so an invalid count fails without touching the
        ' equipment.
        If (requiredEquipment < 1) Then
            Throw New InstrumentException("Invalid number of required Signal Generators", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If
        'Create the List of equipment
        rtnList = New List(Of ISignalGenerator)
        ' Any failure inside the loop is wrapped below in one InstrumentException, with the
        ' original error as the inner exception. This includes a Nothing equipment list, a row
        ' with fewer than three items, an unknown interface name or a driver constructor or
        ' handheld query that throws.
        Try
            'Populate the list
            For Each inst As List(Of Object) In equipment
                If SignalGeneratorFactory.IsModelNumberValid(inst.Item(0).ToString, retSignalGenerator) Then
                    Dim interfaceType As InstrumentObject.HWInterfaceType
                    Dim address As String
                    ' Enum.Parse also accepts numeric strings for the interface type.
                    interfaceType = [Enum].Parse(GetType(InstrumentObject.HWInterfaceType), inst.Item(1).ToString, True)
                    address = inst.Item(2).ToString()
                    rtnList.Add(Create(retSignalGenerator, interfaceType, address))
                End If
            Next
        Catch ex As Exception
            Throw New InstrumentException("Failed to find and create Signal Generator list", ex)
        End Try
        'Throw exception if number of equipment cannot be met
        If (requiredEquipment > rtnList.Count) Then
            Throw New InstrumentException("Required number (" & CStr(requiredEquipment) & ") of equipment unavailable")
        End If

        Return rtnList
    End Function
#End Region
#Region "private Methods"

    ''' <summary>
    ''' Returns True if the query completed. On any exception it returns False, and the ByRef
    ''' outputs keep whatever was assigned before the failure. The model and version are read from
    ''' instObj after its session is closed. "NONE", "NULL" and empty values come back as Nothing.
    ''' </summary>
    Private Shared Function GetModelAndFWVersion(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String, ByRef modelNum As String, ByRef fwVersion As String) As Boolean
        Dim instObj As InstrumentObject = Nothing
        Dim verValue() As String
        Try
            'Create the Instrument Object
            instObj = New InstrumentObject(interfaceType, address)
            ' The open/close pair is the only instrument access here. The arguments are passed
            ' through to InstrumentObject unchanged.
            instObj.OpenSession(60000, False, True, True)
            instObj.CloseSession()
            'Get the Model Number
            If (Not String.IsNullOrEmpty(instObj.ModelNumber)) Then
                If (instObj.ModelNumber.ToUpper = "NONE" OrElse instObj.ModelNumber.ToUpper = "NULL") Then
                    modelNum = Nothing
                Else
                    modelNum = instObj.ModelNumber
                End If
            Else
                modelNum = Nothing
            End If

            'Get the version
            If (Not String.IsNullOrEmpty(instObj.Version)) Then
                If (instObj.Version.ToUpper = "NONE" OrElse instObj.Version.ToUpper = "NULL") Then
                    fwVersion = Nothing
                Else
                    ' Only the first two dot-separated parts are kept. For example, "V2.15.04"
                    ' splits to "V2", "15", "04", giving "2.15".
                    verValue = instObj.Version.Split(".")
                    'If first character is not a number then assume it is V then remove it
                    If Not (IsNumeric(Left(verValue(0), 1))) Then verValue(0) = verValue(0).Substring(1)
                    If verValue.Length = 1 Then
                        fwVersion = verValue(0)
                    Else
                        fwVersion = verValue(0) & "." & verValue(1)
                    End If
                End If
            Else
                fwVersion = Nothing
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Only the local reference is cleared here; the session was already closed in the Try
            ' block.
            If Not (IsNothing(instObj)) Then
                instObj = Nothing
            End If
        End Try
    End Function

#End Region
End Class
