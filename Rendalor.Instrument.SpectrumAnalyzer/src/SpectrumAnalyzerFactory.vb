Imports Rendalor.Instrument


Public Class SpectrumAnalyzerFactory
    Implements IInstrumentFactory

    ' Model Number - Instrument Type - Instrument Grouping
    Public Enum ModelNumber
        ''' <summary>
        ''' Members take implicit values 0 to 4, then Keysight_Handheld is fixed at 6, so 5 is
        ''' unused and Raptor and UltraPortable become 7 and 8. Removing or moving the "= 6" changes
        ''' those values.
        ''' </summary>
        Rendalor_HandHeld_SH
        Rendalor_MS266xx   ' Instruments treated as an SPA
        Rendalor_HandHeld_Diet
        Rendalor_HandHeld
        Rendalor_MS2830x   ' Instruments treated as an SPA and a Digital Radio Analyser
        Keysight_Handheld = 6   ' Keysight Handheld SA
        Rendalor_HandHeld_Raptor
        Rendalor_UltraPortable
    End Enum


#Region "Spectrum Analyzer Factory"

    ' =========================================================================
    ''' <summary>
    ''' Get the Spectrum Analyzer instance
    ''' </summary>
    ''' <param name="modelNum">Model Series</param>
    ''' <param name="interfaceType">Hardware Interface Type</param>
    ''' <param name="address">Hardware Interface address</param>
    ''' <returns>Instrument object</returns>
    ''' <exception cref="ArgumentException">Invalid model number parameter</exception>
    ' =========================================================================
    Public Function CreateIInstrument(ByVal modelNum As String, _
                                      ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                      ByVal address As String) As IInstrument _
                                      Implements IInstrumentFactory.CreateIInstrument

        Dim seriesNum As ModelNumber

        ' An unrecognised model number gives Nothing here rather than an exception. Only Create
        ' throws, and only for an unsupported series.
        If (IsModelNumberValid(modelNum, seriesNum)) Then
            Return Create(seriesNum, interfaceType, address)
        End If

        Return Nothing
    End Function

    ' =========================================================================
    ''' <summary>
    ''' Get the Spectrum Analyzer instance
    ''' </summary>
    ''' <param name="modelNumber">Model Number</param>
    ''' <param name="interfaceType">Hardware Interface Type</param>
    ''' <param name="address">Hardware Interface address</param>
    ''' <returns>Instrument object</returns>
    ''' <exception cref="ArgumentException">Invalid model number parameter</exception>
    ' =========================================================================
    Public Overloads Shared Function Create(ByVal modelNumber As ModelNumber, _
                                            ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                            ByVal address As String) As ISpectrumAnalyzer
        ' Return the appropriate Base instance
        Select Case modelNumber
            Case ModelNumber.Rendalor_HandHeld_SH
                Dim modelNo As String = Nothing
                Dim fwVersion As String = Nothing
                ' This case and the Diet case open a session at address before returning, so
                ' creating these models needs the instrument reachable. The Boolean result is
                ' ignored, and a failed query leaves both strings Nothing.
                GetModelAndFWVersion(interfaceType, address, modelNo, fwVersion)

                ' Val reads the leading number of the trimmed version, so "1.19" gives 1.19 and
                ' takes the pre-1.20 driver, while "1.2" does not. If the model was read but no
                ' version was read, fwVersion is Nothing, Val gives 0 and the older driver is
                ' picked. If nothing was read, modelNo is Nothing, no comparison matches and the
                ' default driver is used. Model names must equal the reported string exactly, so a
                ' suffix defeats the match.
                If ((modelNo = "MS2034B" Or modelNo = "MS2035B") AndAlso Val(fwVersion) < 1.2) Then
                    Return New Rendalor_Handheld_VM_B_Pre1_20(interfaceType, address)
                ElseIf ((modelNo = "MT8221B" Or modelNo = "MT8222B") AndAlso Val(fwVersion) < 1.78) Then
                    Return New Rendalor_Handheld_MT822xB_Pre1_78(interfaceType, address)
                Else
                    Return New Rendalor_HandHeld_SH(interfaceType, address)
                End If

            Case ModelNumber.Rendalor_MS266xx
                Return New Rendalor_MS266xx(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld_Diet
                Dim modelNo As String = Nothing
                Dim fwVersion As String = Nothing
                GetModelAndFWVersion(interfaceType, address, modelNo, fwVersion)

                ' Same rule as the SH branch, for example "1.5" (1.50) is below 1.53 while "1.53"
                ' is not. The checks run in order and the first match wins.
                If ((modelNo = "MS2712E" Or modelNo = "MS2713E" Or modelNo = "MS2711E" Or modelNo = "MT8212E" Or modelNo = "MT8213E") AndAlso Val(fwVersion) < 1.53) Then
                    Return New Rendalor_HandHeld_CM_E_Pre1_53(interfaceType, address)
                ElseIf ((modelNo = "S331E" Or modelNo = "S332E" Or modelNo = "S361E" Or modelNo = "S362E") AndAlso Val(fwVersion) < 1.53) Then
                    Return New Rendalor_Handheld_SM_E_Pre1_53(interfaceType, address)
                ElseIf (modelNo = "S412E" AndAlso Val(fwVersion) < 1.1) Then
                    Return New Rendalor_Handheld_LMR_Pre1_10(interfaceType, address)
                Else
                    Return New Rendalor_HandHeld_Diet(interfaceType, address)
                End If


            Case ModelNumber.Rendalor_HandHeld
                Return New Rendalor_Handheld(interfaceType, address)

            Case ModelNumber.Rendalor_MS2830x
                Return New Rendalor_MS2830x(interfaceType, address)

            Case ModelNumber.Keysight_Handheld
                Return New Keysight_Handheld(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld_Raptor
                Return New Rendalor_Handheld_Raptor(interfaceType, address)

            Case ModelNumber.Rendalor_UltraPortable
                Return New Rendalor_UltraPortable(interfaceType, address)

            ' Every named member has its own Case, so this is reached only for an integer cast to
            ' ModelNumber that names no member, such as 5.
            Case Else
                Throw New System.ArgumentException("Model Number " & modelNumber.ToString() & " is not supported!", "modelNumber")

        End Select
    End Function

    ' =========================================================================
    ''' <summary>
    ''' Get the Rendalor HandHeld Spectrum Analyzer instance
    ''' </summary>
    ''' <param name="modelNumber">Model Series</param>
    ''' <param name="interfaceType">Hardware Interface Type</param>
    ''' <param name="address">Hardware Interface address</param>
    ''' <returns>Rendalor HH Spectrum Analyzer Interface object</returns>
    ''' <exception cref="ArgumentException">Invalid model number parameter</exception>
    ' =========================================================================
    Public Overloads Shared Function CreateRendalorHHSPA(ByVal modelNumber As ModelNumber, _
                                            ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                            ByVal address As String) As IRendalorHandheldSpectrumAnalyzer
        ' Return the appropriate Base instance
        Select Case modelNumber
            Case ModelNumber.Rendalor_HandHeld
                Return New Rendalor_Handheld(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld_Raptor
                Return New Rendalor_Handheld_Raptor(interfaceType, address)

            Case ModelNumber.Rendalor_UltraPortable
                Return New Rendalor_UltraPortable(interfaceType, address)

            ' Only the three series that IsHHSPAModelNumberValid accepts are built here. Every
            ' other member, including Rendalor_HandHeld_SH, throws.
            Case Else
                Throw New System.ArgumentException("Model Number " & modelNumber.ToString() & " is not supported!", "modelNumber")

        End Select
    End Function

    ' =========================================================================
    ''' <summary>
    ''' Determines whether a specific model number is valid.
    ''' </summary>
    ''' <param name="modelNum">Model Number</param>
    ''' <returns>True when the model number is valid; otherwise, False.</returns>
    ' =========================================================================
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean

        Dim seriesNum As ModelNumber
        Return IsModelNumberValid(modelNum, seriesNum)

    End Function

    ' =========================================================================
    ''' <summary>
    ''' Determines whether a specific model number is valid.
    ''' </summary>
    ''' <param name="modelNum">Model Number</param>
    ''' <param name="seriesNum">Model Series</param>
    ''' <returns>True when the model number is valid; otherwise, False.</returns>
    ' =========================================================================
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, _
                                              ByRef seriesNum As ModelNumber) As Boolean

        ' Set before matching, so seriesNum holds Rendalor_HandHeld_SH even when False is
        ' returned. Callers must check the return value before using it.
        seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_SH
        ' Upper-casing lets lower-case input match the upper-case patterns. modelNum must not be
        ' Nothing, because ToUpper is called on it.
        Dim modelNumber As String = modelNum.ToUpper()

        ' Select Case True takes the first Case whose test is True, so a string that matches
        ' patterns in two groups lands in the earlier group. Patterns with a leading "*" match the
        ' number anywhere in the string. Patterns without a trailing "*" must match the whole
        ' string: "MS2717B" passes, "MS2717B-01" does not.
        Select Case True
            Case modelNumber Like "MS271[7-9]B", modelNumber Like "MS272[1,3-4]B",
                 modelNumber Like "MS272[2-6]C", modelNumber Like "MS2720T*",
                 modelNumber Like "MS203[4-5]B*",
                 modelNumber Like "MS203[6-8]*",
                 modelNumber Like "MS8911*",
                 modelNumber Like "MW82119*",
                 modelNumber Like "MT822[1-2]*", modelNumber Like "MT8220T*",
                 modelNumber Like "*67198-*",
                 modelNumber Like "*69593-*",
                 modelNumber = "T3664",
                 modelNumber Like "*72816-*",
                 modelNumber Like "*72817-*",
                 modelNumber Like "*76230-*",
                 modelNumber Like "*76502-*",
                 modelNumber Like "*80737-*",
                 modelNumber Like "*84847-*",
                 modelNumber Like "*84848-*"
                ' MS271x/272x Series - Handheld Spectrum Analyzer
                ' MS2034x, MS2035x - Handheld Vector Modulation Analysis
                ' MS2036x, MS2037x, MS2038x - Handheld Vector Signal Analyzer, VMA
                ' MS8911 Handheld Spectrum Analyzer
                ' MW82119 Handheld Cable and Antenna Analyzer
                ' MT8221A/B/C/T - Handheld Base Station Analyzer 
                ' MT8222 - Handheld Base Station Analyzer 
                ' T3664 - Access 3000 Master
                ' 72816 - Sunset Transmitter Tester
                ' 72817 - Sunset Cable/Antenna Analyzer
                ' 76230 - Sunset Spectrum Analyzer
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_SH

            Case modelNumber Like "MS266#C"
                ' Rack mountable Spectrum Analyzer
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_MS266xx

            ' "#" stands for exactly one digit, so "3-74200-5" matches but "3-74200-15" does not.
            Case modelNumber Like "MS271[1-3]E*", modelNumber Like "MT821[2-3]E*",
                 modelNumber Like "S3[36][1-2]E*", modelNumber Like "S412E*",
                 modelNumber Like "3-74200-#",
                 modelNumber Like "3-84321-#"
                ' MS2712E/2713E/2711E
                ' MT8212E/8213E - Handheld Cable and Antenna Analyzer
                ' S331E/332E/361E/362E/412E - Handheld Site Master
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_Diet

            Case modelNumber Like "MS2710[0-3]*",
                 modelNumber Like "*80351-*",
                 modelNumber Like "*81672-*",
                 modelNumber Like "T443[59]",
                 modelNumber Like "MA245##A"
                ' MS20103A - Handheld RF Ingress Monitor
                ' MS20104A - Handheld RF Ingress Monitor
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld

            Case modelNumber Like "MS2830*"
                ' Benchtop VSA/EVM
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_MS2830x

            ' "N9912A" matches, but "N9912AB" and "N991A" do not.
            Case modelNumber Like "N99##A"
                ' Keysight Handheld Spectrum Analyzer
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Keysight_Handheld

            Case modelNumber Like "RAPTOR",
                 modelNumber Like "MS2090*",
                 modelNumber Like "*83003-*",
                 modelNumber Like "*83932*",
                 modelNumber Like "*82844-*",
                 modelNumber Like "*85321-*",
                 modelNumber Like "MS2720[0-3]*",
                 modelNumber Like "MS2080*",
                 modelNumber Like "*85657-*",
                 modelNumber Like "*85471*",
                 modelNumber Like "*86735*",
                 modelNumber Like "MS2070*",
                 modelNumber Like "*8722[4-5]*",
                 modelNumber Like "MS2085*",
                 modelNumber Like "MS2089*"
                ' Handheld SAs adding the RAPTOR model
                ' MS2090A - MS2090A VSA
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_Raptor

            Case modelNumber Like "MS276*"
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_UltraPortable

            Case Else
                Return False

        End Select

        Return True

    End Function

    ' =========================================================================
    ''' <summary>
    '''  Indicates whether the specified Spectrum analyzer is member of the HHSPA Series
    ''' </summary>
    ''' <param name="modelNum">Model Number</param>
    ''' <param name="seriesNum">Model Series</param>
    ''' <returns>True when the HHSPA Model number is valid; otherwise, False.</returns>
    ' =========================================================================
    Public Shared Function IsHHSPAModelNumberValid(ByVal modelNum As String, _
                                              ByRef seriesNum As ModelNumber) As Boolean

        ' As in IsModelNumberValid, this default is kept on a False return, and it is a series
        ' that CreateRendalorHHSPA rejects.
        seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_SH
        Dim modelNumber As String = modelNum.ToUpper()

        ' These three groups repeat the last three groups of IsModelNumberValid. A pattern added
        ' to one must be added to the other, or the two factories disagree about that model.
        Select Case True
            Case modelNumber Like "MS2710[0-3]*",
                 modelNumber Like "*80351-*",
                 modelNumber Like "*81672-*",
                 modelNumber Like "T443[59]",
                 modelNumber Like "MA245##A"
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld

            Case modelNumber Like "RAPTOR",
                 modelNumber Like "MS2090*",
                 modelNumber Like "*83003-*",
                 modelNumber Like "*83932*",
                 modelNumber Like "*82844-*",
                 modelNumber Like "*85321-*",
                 modelNumber Like "MS2720[0-3]*",
                 modelNumber Like "MS2080*",
                 modelNumber Like "*85657-*",
                 modelNumber Like "*85471*",
                 modelNumber Like "*86735*",
                 modelNumber Like "MS2070*",
                 modelNumber Like "*8722[4-5]*",
                 modelNumber Like "MS2085*",
                 modelNumber Like "MS2089*"
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_HandHeld_Raptor

            Case modelNumber Like "MS276*"
                seriesNum = SpectrumAnalyzerFactory.ModelNumber.Rendalor_UltraPortable

            Case Else
                Return False

        End Select

        Return True

    End Function

    ' =========================================================================
    ''' <summary>
    ''' Get a list of Spectrum Analyzer objects available with the specified Model tyep 
    ''' </summary>
    ''' <param name="equipment">List of equipment</param>
    ''' <param name="requiredEquipment">Number of required equipment</param>
    ''' <returns>A list of Spectrum Analyzers objects</returns>
    ''' <exception cref="InstrumentException">Failed to find the specified equipment(s)</exception>
    ' =========================================================================
    Public Shared Function GetSpectrumAnalyzers(ByVal equipment As List(Of List(Of Object)), _
                                                Optional ByVal requiredEquipment As Integer = 1) _
                                                As List(Of ISpectrumAnalyzer)

        ' Checked before the loop, so a count below one throws without touching any equipment.
        If (requiredEquipment < 1) Then
            Throw New InstrumentException("Invalid number of required Spectrum Analyzers", _
                                          New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If

        Dim foundList As New List(Of ISpectrumAnalyzer)

        Try

            ' Each entry holds the model number at index 0, the interface type name at 1 (parsed
            ' ignoring case) and the address at 2. Entries with an unrecognised model are skipped
            ' without error.
            For Each eq As List(Of Object) In equipment

                Dim seriesNum As ModelNumber

                If (IsModelNumberValid(eq(0).ToString(), seriesNum)) Then
                    Dim interfaceType As InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), eq(1).ToString, True), InstrumentObject.HWInterfaceType)
                    Dim address As String = eq(2).ToString
                    ' Creating SH and Diet models connects to the instrument, so building this
                    ' list can talk to hardware.
                    foundList.Add(SpectrumAnalyzerFactory.Create(seriesNum, interfaceType, address))
                End If

            Next

        Catch ex As Exception
            ' Any failure discards the whole list and raises one InstrumentException. Examples are
            ' a short entry, a Nothing value, an unknown interface name or a driver that fails to
            ' construct.
            Throw New InstrumentException("Failed to find and create Spectrum Analyzer list", ex)
        End Try


        ' Every analyser found is returned, even beyond the required count. With requiredEquipment
        ' 2 and three matches, the list holds three.
        If (requiredEquipment > foundList.Count) Then
            Throw New InstrumentException("Required number (" & requiredEquipment & ") of Spectrum Analyzer unavailable")
        End If

        Return foundList
    End Function

    ' =========================================================================
    ''' <summary>
    ''' Get a list of Rendalor HandHeld SPectrum Analyzer objects available with the specified Model tyep 
    ''' </summary>
    ''' <param name="equipment">List of equipment</param>
    ''' <param name="requiredEquipment">Number of required equipment</param>
    ''' <returns>A list of Rendalor HH Spectrum Analyzers objects</returns>
    ''' <exception cref="InstrumentException">Failed to find the specified equipment(s)</exception>
    ' =========================================================================
    Public Shared Function GetRendalorHandheldSpectrumAnalyzers(ByVal equipment As List(Of List(Of Object)), _
                                                               Optional ByVal requiredEquipment As Integer = 1) _
                                                               As List(Of IRendalorHandheldSpectrumAnalyzer)

        If (requiredEquipment < 1) Then
            Throw New InstrumentException("Invalid number of required Rendalor HH Spectrum Analyzers", _
                                          New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If

        Dim foundList As New List(Of IRendalorHandheldSpectrumAnalyzer)

        Try

            For Each eq As List(Of Object) In equipment

                Dim seriesNum As ModelNumber

                ' Only HandHeld, Raptor and UltraPortable models are kept. Other recognised
                ' analysers in the equipment list are skipped.
                If (IsHHSPAModelNumberValid(eq(0).ToString(), seriesNum)) Then
                    Dim interfaceType As InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), eq(1).ToString, True), InstrumentObject.HWInterfaceType)
                    Dim address As String = eq(2).ToString
                    foundList.Add(SpectrumAnalyzerFactory.CreateRendalorHHSPA(seriesNum, interfaceType, address))
                End If

            Next

        Catch ex As Exception
            Throw New InstrumentException("Failed to find and create Rendalor HH Spectrum Analyzer list", ex)
        End Try


        If (requiredEquipment > foundList.Count) Then
            Throw New InstrumentException("Required number (" & requiredEquipment & ") of Rendalor HH Spectrum Analyzer unavailable")
        End If

        Return foundList
    End Function

    ' =========================================================================
    ''' <summary>
    '''  Connect to the instrument and get the Model and Firmware version
    ''' </summary>
    ''' <param name="interfaceType">Instrument interface type</param>
    ''' <param name="address">Instrument interface address</param>
    ''' <param name="modelNumber">instrument model number</param>
    ''' <param name="fwVersion">instrument firmware version</param>
    ''' <returns>
    ''' <c>true</c> if successfully retrieve the model and firmware version. Otherwise, return <c>false</c>
    ''' </returns>
    ' =========================================================================
    Private Shared Function GetModelAndFWVersion(ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                                 ByVal address As String, _
                                                 ByRef modelNumber As String, _
                                                 ByRef fwVersion As String) As Boolean

        Dim instrument As InstrumentObject = Nothing

        Try

            instrument = New InstrumentObject(interfaceType, address)

            instrument.OpenSession(60000, False, True, True)
            ' ModelNumber and Version are read after CloseSession, so they must stay set on the
            ' object once the session is closed.
            instrument.CloseSession()

            ' An empty value, or the text "NONE" or "NULL" in any case, counts as not reported.
            If (String.IsNullOrEmpty(instrument.ModelNumber) OrElse _
                instrument.ModelNumber.ToUpper() = "NONE" OrElse _
                instrument.ModelNumber.ToUpper() = "NULL") Then
                modelNumber = Nothing
            Else
                modelNumber = instrument.ModelNumber
            End If

            If (String.IsNullOrEmpty(instrument.Version) OrElse _
                instrument.Version.ToUpper() = "NONE" OrElse _
                instrument.Version.ToUpper() = "NULL") Then
                fwVersion = Nothing
            Else
                ' Remove a leading non-numeric character and keep only the first two parts of the version
                Dim versionStr() As String = instrument.Version.Split("."c)
                ' Drops one leading non-digit and keeps the first two parts, so "V1.53.2" becomes
                ' "1.53" and "2" stays "2". A version starting with "." leaves an empty first
                ' part, and Substring(1) on it throws. False is then returned with modelNumber
                ' already set and fwVersion unchanged.
                If Not IsNumeric(Left(versionStr(0), 1)) Then
                    versionStr(0) = versionStr(0).Substring(1)
                End If
                If versionStr.Length = 1 Then
                    fwVersion = versionStr(0)
                Else
                    fwVersion = versionStr(0) & "." & versionStr(1)
                End If
            End If

            Return True

        Catch ex As Exception
            ' Any exception ends here, and outputs not yet assigned keep the caller's values.
            Return False
        Finally
            If (Not IsNothing(instrument)) Then
                instrument = Nothing
            End If
        End Try

    End Function

#End Region

End Class
