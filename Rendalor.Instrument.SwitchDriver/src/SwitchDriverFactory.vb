Imports System.Collections.Generic
Imports Rendalor.Instrument
''' <summary>
''' Factory to create switch driver list (Agilent 11713x, MN63A) according to input parameters
''' </summary>
Public Class SwitchDriverFactory
    Implements IInstrumentFactory
    ''' <summary>
    ''' Each member maps to exactly one driver class in Create. A new member needs a matching Case
    ''' there and a model string in IsModelNumberValid.
    ''' </summary>
    Public Enum ModelNumber
        Agilent_11713x
        Rendalor_MN63A
    End Enum

    ''' <summary>
    ''' Returns Nothing instead of throwing when the model string is not recognised, so callers must
    ''' check the result for Nothing.
    ''' </summary>
    Function CreateIInstrument(ByVal modelNum As String, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As IInstrument Implements IInstrumentFactory.CreateIInstrument

        Dim seriesNum As SwitchDriverFactory.ModelNumber

        If (IsModelNumberValid(modelNum, seriesNum)) Then
            ' Return switch driver instance
            Return Create(seriesNum, interfaceType, address)
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Create switch driver instance according to the model number
    ''' </summary>
    ''' <returns>Valid Switch driver instance</returns>
    Public Shared Function Create(ByVal modelNumber As SwitchDriverFactory.ModelNumber, ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String) As ISwitchDriver
        ' Case Else is reached only for a ModelNumber value cast from an integer outside the
        ' declared members.
        Select Case modelNumber
            Case SwitchDriverFactory.ModelNumber.Agilent_11713x
                Return New Agilent_11713x(interfaceType, address)
            Case SwitchDriverFactory.ModelNumber.Rendalor_MN63A
                Return New Rendalor_MN63A(interfaceType, address)
            Case Else
                Throw New System.ArgumentException("Model Number " + modelNumber.ToString() + " is not supported!", "modelNumber")
        End Select
    End Function
    ''' <summary>
    ''' Check if input model number is valid
    ''' </summary>
    ''' <returns>True if the model number is valid and supported. Otherwise false</returns>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String) As Boolean
        ' The parsed series number is discarded; only the Boolean result is used.
        Dim seriesNum As SwitchDriverFactory.ModelNumber

        Return IsModelNumberValid(modelNum, seriesNum)

    End Function
    ''' <summary>
    ''' Check if input model number is valid and return the model number
    ''' </summary>
    ''' <returns>True if the model number is valid and supported. Otherwise false</returns>
    Public Shared Function IsModelNumberValid(ByVal modelNum As String, ByRef seriesNum As SwitchDriverFactory.ModelNumber) As Boolean

        ' Initialize seriesNumber 
        seriesNum = SwitchDriverFactory.ModelNumber.Agilent_11713x

        ' Matching ignores case, so "mn63a" is accepted. Both 11713A and 11713B map to one driver.
        ' A Nothing modelNum throws here instead of returning False. On False, seriesNum keeps the
        ' first member and must not be used.
        Select Case modelNum.ToUpper()
            Case "11713A", "11713B"
                seriesNum = SwitchDriverFactory.ModelNumber.Agilent_11713x
            Case "MN63A"
                seriesNum = SwitchDriverFactory.ModelNumber.Rendalor_MN63A
            Case Else   ' Unsupported model series number
                Return False
        End Select

        ' Return supported
        Return True

    End Function
    ''' <summary>
    ''' Each row is read by position: model string, interface type name, address. Rows with an
    ''' unknown model are skipped without error. A row with fewer than three items makes the whole
    ''' call fail.
    ''' </summary>
    Public Shared Function GetSwitchDrivers(ByVal equipment As List(Of List(Of Object)), Optional ByVal requiredEquipment As Integer = 1) As List(Of ISwitchDriver)

        If requiredEquipment < 1 Then
            Throw New InstrumentException("Invalid number of required Switch Drivers", New ArgumentException("Required equipment must be at least one", "requiredEquipment"))
        End If

        Dim switchDrivers As List(Of ISwitchDriver) = New List(Of ISwitchDriver)

        Try
            For Each equip As List(Of Object) In equipment
                Dim seriesNum As SwitchDriverFactory.ModelNumber
                ' Check instrument model number validation
                If IsModelNumberValid(equip(0).ToString(), seriesNum) Then
                    ' The interface name is matched against HWInterfaceType ignoring case. A name
                    ' not in the enum makes Enum.Parse throw, which fails the whole list.
                    Dim ifType As InstrumentObject.HWInterfaceType = CType([Enum].Parse(GetType(InstrumentObject.HWInterfaceType), equip(1).ToString(), True), InstrumentObject.HWInterfaceType)
                    Dim address As String = equip(2).ToString()
                    ' Create new instance according to the series number
                    switchDrivers.Add(Create(seriesNum, ifType, address))
                End If
            Next

        Catch ex As Exception
            ' Every failure in the loop, including a Nothing table, surfaces as
            ' InstrumentException with the original as inner exception. Drivers already created
            ' are not returned.
            Throw New InstrumentException("Failed to find and create switch driver list", ex)
        End Try

        ' Only a lower bound is checked. With 3 valid rows and requiredEquipment 2, all 3 drivers
        ' are returned.
        If requiredEquipment > switchDrivers.Count Then
            Throw New InstrumentException("Required number(" & requiredEquipment & ") of equipment unavailable")
        End If

        Return switchDrivers
    End Function

End Class
