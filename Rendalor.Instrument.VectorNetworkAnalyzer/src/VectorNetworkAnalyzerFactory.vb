' Turns a model-number string into a ModelNumber category and builds the matching concrete
' analyzer class. CreateIInstrument and GetVectorNetworkAnalyzers both run the same two steps:
' IsModelNumberValid sorts the string into a category, then Create constructs the analyzer. For
' the Rendalor_HandHeld_SH category, Create first briefly contacts the instrument through
' GetModelAndFWVersion, so it can choose a subclass for the S331L's firmware version.
' GetVectorNetworkAnalyzers reads rows of model, interface type name and address, and silently
' skips models that are not recognized.
Option Strict On
Option Explicit On
Option Infer On

Imports Rendalor.Instrument

''' <summary>
''' A factory that will create derived classes of IVectoryNetworkAnalyzer based on 
''' the specific model number.
''' </summary>
Public Class VectorNetworkAnalyzerFactory
    Implements IInstrumentFactory

    ''' <summary>
    ''' Defines a list of Model Numbers supported by the 
    ''' Vector Network Analyzer Factory.
    ''' </summary>
    Public Enum ModelNumber
        ''' <summary>
        ''' Hand held VNAs (S330/S331/S332/S820), which have the instrument serial number of ?30B/?40B and ?10T).
        ''' </summary>
        Rendalor_HandHeld_SH

        ''' <summary>
        ''' Rendalor_37169, Rendalor_37275, Rendalor_37285
        ''' </summary>
        Rendalor_37000x

        ''' <summary>
        ''' Rendalor A/B/C models
        ''' </summary>
        Rendalor_MS4640x

        ''' <summary>
        ''' 3600 series VNAs in the Rendalor Recert Program (37xx0C---and 37xx0D---).
        ''' </summary>
        Rendalor_nornelia

        ''' <summary>
        ''' Diet of the Rendalor S series where instrument serial number is ?20E/?21E
        ''' </summary>
        Rendalor_HandHeld_Diet

        ''' <summary>
        ''' MS46121/MS46122, MS46322 and MS46522/MS46524 VNAs
        ''' </summary>
        Rendalor_MS46000x

        ''' <summary>
        ''' Defines a list of hand held VNA not included in above
        ''' </summary>
        Rendalor_HandHeld

        ''' <summary>
        ''' Defines Rendalor MS46131A VNA not included in above
        ''' </summary>
        Rendalor_MS46131A
    End Enum


    ''' <summary>
    ''' Creates the appropriate Vector Network Analyzer for the IInstrument
    ''' </summary>
    Public Function CreateIInstrument(ByVal modelNum As String, _
                                ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument
        Dim seriesNum As ModelNumber
        ' An unrecognized model yields Nothing here rather than an exception, so callers of the
        ' IInstrumentFactory path must check for Nothing.
        If IsModelNumberValid(modelNum, seriesNum) = True Then
            Return Create(seriesNum, interfaceType, address)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the appropriate Vector Network Analyzer.
    ''' </summary>
    Public Shared Function Create(ByVal modelNumber As ModelNumber, _
                                ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                ByVal address As String) As IVectorNetworkAnalyzer
        Select Case modelNumber
            Case ModelNumber.Rendalor_HandHeld_SH
                Dim vnaModel As String
                Dim vnaFirmWare As String

                vnaModel = Nothing
                vnaFirmWare = Nothing
                ' Any failure while talking to the instrument makes isSuccess False, and the code
                ' then falls back to the generic Rendalor_HandHeld_SH class.
                Dim isSuccess As Boolean = GetModelAndFWVersion(interfaceType, _
                                                                address, _
                                                                vnaModel, _
                                                                vnaFirmWare)

                If (isSuccess = True) Then
                    ' A firmware version that is missing or reads NONE/NULL gives no way to tell
                    ' versions apart, so the generic class is used.
                    If (String.IsNullOrEmpty(vnaFirmWare) = True) Then
                        Return New Rendalor_HandHeld_SH(interfaceType, address)
                    ElseIf (vnaModel = "S331L") AndAlso (Val(vnaFirmWare) < 1.04) Then
                        Return New Rendalor_HandHeld_L_Pre1_04(interfaceType, address)
                    ElseIf (vnaModel = "S331L") AndAlso (Val(vnaFirmWare) < 1.1) Then '1.09 or less
                        Return New Rendalor_HandHeld_L_Pre1_10(interfaceType, address)
                    Else
                        Return New Rendalor_HandHeld_SH(interfaceType, address)
                    End If
                Else
                    Return New Rendalor_HandHeld_SH(interfaceType, address)
                End If

            Case ModelNumber.Rendalor_37000x
                Return New Rendalor_37000x(interfaceType, address)

            Case ModelNumber.Rendalor_MS4640x
                ' Unlike the other models, this constructor takes a single resource name built
                ' from the interface type and the address.
                Dim address1 As String = InstrumentObject.ConstructResourceName(interfaceType, address)
                Return New Rendalor_MS4640x(address1)

            Case ModelNumber.Rendalor_nornelia
                Return New Rendalor_nornelia(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld_Diet
                Return New Rendalor_HandHeld_Diet(interfaceType, address)

            Case ModelNumber.Rendalor_MS46000x
                Return New Rendalor_MS46000x(interfaceType, address)

            Case ModelNumber.Rendalor_HandHeld
                Return New Rendalor_Handheld(interfaceType, address)
            Case ModelNumber.Rendalor_MS46131A
                Return New Rendalor_MS46131A(interfaceType, address)

            ' Every defined ModelNumber member has a case above, so this branch is reached only by
            ' integer values cast to the enum.
            Case Else
                Throw New ArgumentException("Model Number " + _
                        modelNumber.ToString + _
                        " is not supported!", _
                        "modelNumber")
        End Select
    End Function

    ''' <summary>
    ''' Checks if the given model number is valid.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        Dim numType As ModelNumber
        Return IsModelNumberValid(modelNum, numType)
    End Function

    ''' <summary>
    ''' Checks if the given model number is valid.
    ''' </summary>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, _
                                        ByRef seriesNum As ModelNumber) As Boolean
        ' The default is set before matching, so after a False return seriesNum still reads
        ' HandHeld_SH; callers must check the Boolean result, not the category.
        seriesNum = ModelNumber.Rendalor_HandHeld_SH
        ' Upper-casing makes the Like patterns case-insensitive. A Nothing modelNum throws a
        ' NullReferenceException here.
        Dim numCheck As String = modelNum.ToUpper

        ' Select Case True tries each case in order, and the first case with any matching pattern
        ' wins. In Like, * matches any run of characters, # matches one digit, and [..] matches
        ' one character from the set. For example, "ms2026b" becomes "MS2026B", which matches
        ' "MS20[2-3][6-8]*". Patterns without *, such as "T3664", need an exact match.
        Select Case (True)
            Case _
                numCheck Like "MS20[2-3][6-8]*", _
                numCheck Like "MT822[1-2]*", _
                numCheck Like "MS20[2-3][4-5]B*", _
                numCheck Like "MT8220T*", _
                numCheck Like "T3664", _
                numCheck Like "S331L*", _
                numCheck Like "MW82119*"

                seriesNum = ModelNumber.Rendalor_HandHeld_SH
            Case _
                numCheck Like "37169*", _
                numCheck Like "37[23]47*", _
                numCheck Like "37[2-3]69*", _
                numCheck Like "37[2-3]97*", _
                numCheck Like "T1591", _
                numCheck Like "37211A"

                seriesNum = ModelNumber.Rendalor_37000x
            Case _
                numCheck Like "MS464[2457]*", _
                numCheck Like "SM6441*"

                seriesNum = ModelNumber.Rendalor_MS4640x
            Case _
                numCheck Like "S3[36][1-2]E*", _
                numCheck Like "S412E*", _
                numCheck Like "MT821[2-3]E*", _
                numCheck Like "S820E*", _
                numCheck Like "3-74200-#", _
                numCheck Like "3-84321-#"

                seriesNum = ModelNumber.Rendalor_HandHeld_Diet
            ' The leading-* patterns match anywhere in the string, and this case comes before the
            ' MS46131A case. So "2000-82134" is classed as MS46000x even though it also fits
            ' "2000-*".
            Case _
                numCheck Like "MS4612[1-2]*", _
                numCheck Like "MS46322*", _
                numCheck Like "MS4652[24]*", _
                numCheck Like "*-82134*", _
                numCheck Like "*-83194*", _
                numCheck Like "*-84197*", _
                numCheck Like "*-86042*", _
                numCheck Like "*-80127*"
                seriesNum = ModelNumber.Rendalor_MS46000x
            Case _
                numCheck Like "MS46131A*", _
                numCheck Like "ME7868*", _
                numCheck Like "2000-*", _
                numCheck Like "ME7869*"
                seriesNum = ModelNumber.Rendalor_MS46131A
            Case _
                numCheck Like "MS2090A*", _
                numCheck Like "MS2095A*", _
                numCheck Like "MS2085*", _
                numCheck Like "MS2089*", _
                numCheck Like "*86735*", _
                numCheck Like "ICN51*"
                seriesNum = ModelNumber.Rendalor_HandHeld
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Creates a List of Vector Network Analyzers for the historical AutoTest program.
    ''' </summary>
    Public Shared Function GetVectorNetworkAnalyzers(ByVal equipment As List(Of List(Of Object)), _
                                                     Optional ByVal requiredEquipment As Integer = 1) _
                                                     As List(Of IVectorNetworkAnalyzer)
        ' The count is checked before any instrument is contacted or created.
        If (requiredEquipment < 1) Then
            Throw New InstrumentException("Invalid number of required Vector " + _
                                            "Network Analyzers", _
                                            New ArgumentException("Required equipment must " + _
                                                "be at least one", _
                                                "requiredEquipment"))
        End If
        Dim vnaList As List(Of IVectorNetworkAnalyzer) = New List(Of IVectorNetworkAnalyzer)
        Try
            ' Each row must hold at least three items: model, interface type name and address. An
            ' index or parse failure in any row is caught below and aborts the whole list.
            For Each row As List(Of Object) In equipment
                Dim seriesNum As ModelNumber
                If (IsModelNumberValid(row(0).ToString, seriesNum) = True) Then
                    ' Enum.Parse matches the member name without regard to case; text that names
                    ' no member throws.
                    Dim interType As InstrumentObject.HWInterfaceType _
                        = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), _
                                             row(1).ToString, True), InstrumentObject.HWInterfaceType)
                    Dim address As String = row(2).ToString
                    vnaList.Add(Create(seriesNum, interType, address))
                End If
            Next
        Catch ex As Exception
            ' Exceptions from parsing and from Create, including the handheld firmware probe, are
            ' wrapped, with the original kept as the inner exception.
            Throw New InstrumentException("Failed to find and create vector network " + _
                                            "analyzer list", ex)
        End Try
        ' Only recognized rows are counted. For example, a required count of 2 with one valid row
        ' throws here.
        If (requiredEquipment > vnaList.Count) Then
            Throw New InstrumentException("Required number(" + _
                CStr(requiredEquipment) + ") of equipment unavailable")
        End If
        Return vnaList
    End Function
    ''' <summary>
    ''' Returns True when the session opens and closes without an exception. Either ByRef output can
    ''' still be Nothing, when the instrument reports an empty, NONE or NULL value.
    ''' </summary>
    Private Shared Function GetModelAndFWVersion(ByVal interfaceType As InstrumentObject.HWInterfaceType, _
                                                 ByVal address As String, _
                                                 ByRef modelNumber As String, _
                                                 ByRef fwVersion As String _
                                                 ) As Boolean
        Dim oInst As InstrumentObject = Nothing
        Try
            oInst = New InstrumentObject(interfaceType, address)
            oInst.OpenSession(60000, False, True, True)
            ' ModelNumber and Version are read after the session closes, so they depend on values
            ' the object captured while the session was open.
            oInst.CloseSession()
            If String.IsNullOrEmpty(oInst.ModelNumber) OrElse _
                oInst.ModelNumber.ToUpper = "NONE" OrElse _
                oInst.ModelNumber.ToUpper = "NULL" Then
                modelNumber = Nothing
            Else
                modelNumber = oInst.ModelNumber
            End If

            If String.IsNullOrEmpty(oInst.Version) OrElse _
                oInst.Version.ToUpper = "NONE" OrElse _
                oInst.Version.ToUpper = "NULL" Then
                fwVersion = Nothing
            Else
                ' Keeps at most the first two dot-separated parts and strips one leading non-digit
                ' character. For example, "V1.09.2" splits into "V1", "09" and "2", then becomes
                ' "1.09", which Val in Create reads as 1.09.
                Dim fwStrArr() As String = oInst.Version.Split("."c)
                If Not IsNumeric(Left(fwStrArr(0), 1)) Then
                    ' An empty first segment, as in ".5", makes Substring throw, and the Catch
                    ' then returns False.
                    fwStrArr(0) = fwStrArr(0).Substring(1)
                End If

                If (fwStrArr.Length = 1) Then
                    fwVersion = fwStrArr(0)
                Else
                    fwVersion = fwStrArr(0) + "." + fwStrArr(1)
                End If

            End If

            Return True
        Catch ex As Exception
            ' A False result sends Create to the generic handheld class instead of surfacing the
            ' error.
            Return False
        Finally
            If (IsNothing(oInst) = False) Then
                oInst = Nothing
            End If
        End Try
    End Function
End Class
