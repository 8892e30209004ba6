Imports Rendalor.Instrument.SCPI_Commands

<Serializable()> _
Public Class SwitchDriver_Base
    Inherits InstrumentObject
    Implements ISwitchDriver
    ''' <summary>
    ''' Returned by IdentityQuery in simulation mode for both derived drivers, since neither
    ''' overrides IdentityQuery.
    ''' </summary>
    Protected Const SIMULATION_DEFAULT_IDN_RESPONSE As String = "Agilent,11713B,12345678,V0.00"
    ''' <summary>
    ''' In the command strings, Atten_PortX uses digits 1-4 and Atten_PortY uses digits 5-8.
    ''' </summary>
    Public Enum Atten_Port
        Atten_PortX
        Atten_PortY
    End Enum
    ''' <summary>
    ''' Member values are ordinal, not dB: _10DB is 1 and _41DB is 5. Do not cast these to get a dB
    ''' figure.
    ''' </summary>
    Public Enum Atten_Value
        _0DB
        _10DB
        _20DB
        _30DB
        _40DB
        _41DB
        _50DB
        _60DB
        _70DB
        _80DB
        _90DB
        _100DB
        _110DB
    End Enum
    ''' <summary>
    ''' Section n is digit n on port X and digit n+4 on port Y; Section_1_3 on port Y sends
    ''' "A57B68".
    ''' </summary>
    Public Enum Atten_Section
        ALL_OFF
        Section_1
        Section_2
        Section_3
        Section_4
        Section_1_2
        Section_1_3
        Section_1_4
        Section_2_3
        Section_2_4
        Section_3_4
        Section_1_2_3
        Section_1_2_4
        Section_1_3_4
        Section_2_3_4
        Section_1_2_3_4
    End Enum

    Public Sub New(ByVal interfaceType As InstrumentObject.HWInterfaceType, ByVal address As String)

        ' Call base class constructor
        MyBase.New(interfaceType, address)

    End Sub

    Public Sub New(ByVal resourceName As String)

        ' Call base class constructor
        MyBase.New(resourceName)

    End Sub

    ''' <summary>
    ''' In simulation no I/O takes place and the fixed string is returned.
    ''' </summary>
    Public Overrides Sub IdentityQuery(ByRef response As String)
        If SimulationMode Then
            response = SIMULATION_DEFAULT_IDN_RESPONSE
        Else
            MyBase.IdentityQuery(response)
        End If
    End Sub

    ''' <summary>
    ''' Any port other than Atten_PortX uses the port Y table. A value outside Atten_Value leaves
    ''' atten empty, and that is still passed to Write.
    ''' </summary>
    Public Sub SetAttenuationLevel(ByVal attenPort As SwitchDriver_Base.Atten_Port, ByVal attenValue As SwitchDriver_Base.Atten_Value) Implements ISwitchDriver.SetAttenuationLevel
        Dim atten As String = ""

        ' Digits after A are the sections turned on and digits after B those turned off, matching
        ' the ALL_OFF and Section_1 strings below.
        If attenPort = Atten_Port.Atten_PortX Then
            Select Case attenValue
                ' Every string names all four sections of the port, so one write sets the full
                ' state whatever the previous state was.
                Case Atten_Value._0DB           ' Connect Path 
                    atten = "B1234"
                Case Atten_Value._10DB          ' 10 db atten
                    atten = "A1B234"
                Case Atten_Value._20DB          ' 20 db atten
                    atten = "A2B134"
                Case Atten_Value._30DB          ' 30 db atten
                    atten = "A12B34"
                Case Atten_Value._40DB          ' 40 db atten
                    atten = "A3B124"
                Case Atten_Value._41DB          ' 41 db atten
                    ' _41DB engages section 4 alone and sends the same string as
                    ' Atten_Section.Section_4.
                    atten = "A4B123"
                Case Atten_Value._50DB          ' 50 db atten
                    atten = "A13B24"
                Case Atten_Value._60DB          ' 60 db atten
                    atten = "A23B14"
                Case Atten_Value._70DB          ' 70 db atten
                    atten = "A123B4"
                Case Atten_Value._80DB          ' 80 db atten
                    atten = "A34B12"
                Case Atten_Value._90DB          ' 90 db atten
                    atten = "A134B2"
                Case Atten_Value._100DB         ' 100 db atten
                    atten = "A234B1"
                Case Atten_Value._110DB         ' 110 db atten
                    ' Every level string also appears in SetAttenuationSection. For example, _50DB
                    ' sends "A13B24", the same as Section_1_3.
                    atten = "A1234"
            End Select
        Else
            ' This table mirrors port X with each digit shifted by 4 (1→5 … 4→8). Edit both tables
            ' together.
            Select Case attenValue
                Case Atten_Value._0DB          ' Connect Path 
                    atten = "B5678"
                Case Atten_Value._10DB          ' 10 db atten
                    atten = "A5B678"
                Case Atten_Value._20DB          ' 20 db atten
                    atten = "A6B578"
                Case Atten_Value._30DB          ' 30 db atten
                    atten = "A56B78"
                Case Atten_Value._40DB          ' 40 db atten
                    atten = "A7B568"
                Case Atten_Value._41DB          ' 41 db atten
                    atten = "A8B567"
                Case Atten_Value._50DB          ' 50 db atten
                    atten = "A57B68"
                Case Atten_Value._60DB          ' 60 db atten
                    atten = "A67B58"
                Case Atten_Value._70DB          ' 70 db atten
                    atten = "A567B8"
                Case Atten_Value._80DB          ' 80 db atten
                    atten = "A78B56"
                Case Atten_Value._90DB          ' 90 db atten
                    atten = "A578B6"
                Case Atten_Value._100DB         ' 100 db atten
                    atten = "A678B5"
                Case Atten_Value._110DB         ' 110 db atten
                    atten = "A5678"
            End Select
        End If

        Write(atten)
    End Sub
    ''' <summary>
    ''' Covers all 16 on/off combinations of the four sections. This includes Section_1_4,
    ''' Section_2_4 and Section_1_2_4, which SetAttenuationLevel cannot produce.
    ''' </summary>
    Public Sub SetAttenuationSection(ByVal attenPort As SwitchDriver_Base.Atten_Port, ByVal attenSection As SwitchDriver_Base.Atten_Section) Implements ISwitchDriver.SetAttenuationSection
        Dim atten As String = ""

        If attenPort = Atten_Port.Atten_PortX Then
            Select Case attenSection
                Case Atten_Section.ALL_OFF           ' all sections off
                    atten = "B1234"
                Case Atten_Section.Section_1          ' 1st section
                    atten = "A1B234"
                Case Atten_Section.Section_2          ' 2nd section
                    atten = "A2B134"
                Case Atten_Section.Section_3          ' 3rd section
                    atten = "A3B124"
                Case Atten_Section.Section_4          ' 4th section
                    atten = "A4B123"
                Case Atten_Section.Section_1_2          ' 1st 2nd section
                    atten = "A12B34"
                Case Atten_Section.Section_1_3          ' 1st 3rd section
                    atten = "A13B24"
                Case Atten_Section.Section_1_4          ' 1st 4th section
                    atten = "A14B23"
                Case Atten_Section.Section_2_3          ' 2nd 3rd section
                    atten = "A23B14"
                Case Atten_Section.Section_2_4          ' 2nd 4th section
                    atten = "A24B13"
                Case Atten_Section.Section_3_4          ' 3rd 4th section
                    atten = "A34B12"
                Case Atten_Section.Section_1_2_3          ' 1st 2nd 3rd section
                    atten = "A123B4"
                Case Atten_Section.Section_1_2_4          ' 1st 2nd 4th section
                    atten = "A124B3"
                Case Atten_Section.Section_1_3_4          ' 1st 3rd 4th section
                    atten = "A134B2"
                Case Atten_Section.Section_2_3_4          ' 2nd 3rd 4th section
                    atten = "A234B1"
                Case Atten_Section.Section_1_2_3_4         ' 1st 2nd 3rd 4th section
                    atten = "A1234"
            End Select
        Else
            ' Same shift-by-4 mirror of the port X table as in SetAttenuationLevel. A value
            ' outside Atten_Section leaves atten empty, and that is still passed to Write.
            Select Case attenSection
                Case Atten_Section.ALL_OFF          ' all sections off
                    atten = "B5678"
                Case Atten_Section.Section_1          ' 1st section
                    atten = "A5B678"
                Case Atten_Section.Section_2          ' 2nd section
                    atten = "A6B578"
                Case Atten_Section.Section_3          ' 3rd section
                    atten = "A7B568"
                Case Atten_Section.Section_4          ' 4th section
                    atten = "A8B567"
                Case Atten_Section.Section_1_2          ' 1st 2nd section
                    atten = "A56B78"
                Case Atten_Section.Section_1_3          ' 1st 3rd section
                    atten = "A57B68"
                Case Atten_Section.Section_1_4          ' 1st 4th section
                    atten = "A58B67"
                Case Atten_Section.Section_2_3          ' 2nd 3rd section
                    atten = "A67B58"
                Case Atten_Section.Section_2_4          ' 2nd 4th section
                    atten = "A68B57"
                Case Atten_Section.Section_3_4          ' 3rd 4th section
                    atten = "A78B56"
                Case Atten_Section.Section_1_2_3          ' 1st 2nd 3rd section
                    atten = "A567B8"
                Case Atten_Section.Section_1_2_4          ' 1st 2nd 4th section
                    atten = "A568B7"
                Case Atten_Section.Section_1_3_4          ' 1st 3rd 4th section
                    atten = "A578B6"
                Case Atten_Section.Section_2_3_4          ' 2nd 3rd 4th section
                    atten = "A678B5"
                Case Atten_Section.Section_1_2_3_4         ' 1st 2nd 3rd 4th section
                    atten = "A5678"
            End Select
        End If

        Write(atten)
    End Sub

End Class
