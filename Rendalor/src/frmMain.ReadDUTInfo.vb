' Opens an instrument session for a DUT address, optionally confirms it with an identity query,
' and hands the instrument object back through the ByRef device argument. The interface type
' decides how the object is built: USB objects are resolved from the address alone, a None type is
' rejected, and other types are built from the enum and address. Any open session is closed in the
' Finally block, including the one on the object that is handed back.
Imports RendalorInstruments.Instruments
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Read DUT Info Function"
    ''' <summary>
    ''' Reads DUT info from instruments configured in current profile.
    ''' </summary>
    ''' <param name="interfaceType">Interface Type to send to instrument</param>
    ''' <param name="address">Address to send to instrument</param>
    ''' <param name="device">Instrument Object to read DUT Info from.</param>
    ''' <returns>True if the instrument was opened, False otherwise</returns>
    Friend Function ReadDUTInfo(ByVal interfaceType As System.Enum, ByVal address As String, ByRef device As Object) As Boolean
        Dim instrumentObject As Object = Nothing
        Try
            ' USB objects get their interface type and address set explicitly after construction,
            ' unlike the other branch.
            If [Enum].Equals(interfaceType, GetInterfaceType("Usb")) Then
                instrumentObject = InstrumentAdapter.GetInstrumentObjectFromString(address)

                instrumentObject.InterfaceType = GetInterfaceType("Usb")
                instrumentObject.Address = address
            ElseIf [Enum].Equals(interfaceType, GetInterfaceType("None")) Then
                WriteLog("ReadDut is not applicable to (Type: " + interfaceType.ToString() + ", Address: " + address + ")", TraceEventType.Error)
                Return False
            Else
                Dim errorMsg As String = ""
                ' A Tcpip address that also passes TcpipSocket validation is promoted to
                ' TcpipSocket before the object is built; errorMsg is discarded.
                If [Enum].Equals(interfaceType, GetInterfaceType("Tcpip")) AndAlso IsAddressValid(GetInterfaceType("TcpipSocket"), address, errorMsg) Then
                    'Initialize the device with the TcpipSocket interface type when the address is valid for it.
                    interfaceType = GetInterfaceType("TcpipSocket")
                End If
                instrumentObject = InstrumentAdapter.GetInstrumentObjectFromEnumString(interfaceType, address)
            End If

            If appMode = Services.ApplicationModeEnum.Simulation Then
                instrumentObject.OpenSession(10000, True)
            Else
                instrumentObject.OpenSession(10000, , False)
            End If


            ' The identity query runs only for addresses that StationManager has not marked as
            ' non-IDN, and an empty reply counts as failure.
            If StationManager.DoesEquipmentReturnIDN(address) Then
                Dim idnString As String = String.Empty

                instrumentObject.IdentityQuery(idnString)
                WriteLog("Reading DUT Info: " + idnString, TraceEventType.Information)

                If String.IsNullOrEmpty(idnString) Then
                    Return False
                End If
            End If

            ' device is assigned only on full success, so it keeps its prior value on any False
            ' return.
            device = instrumentObject

        Catch ex As Exception
            If ex.Message.Contains("No listeners condition is detected") Then
                WriteLog("Instrument not found (Type: " + interfaceType.ToString() + ", Address: " + address + ")", TraceEventType.Error)
            ElseIf ex.Message.Contains("*IDN?") Then

                ' An error mentioning *IDN? counts as success: the address is registered as
                ' non-IDN equipment and True is returned.
                WriteLog("Unable to communicate with instrument (Type: " + interfaceType.ToString() + ", Address: " + address + ")", TraceEventType.Information)

                StationManager.AddNonIDNEquipment(address)

                Return True
            Else
                WriteLog("An exception occurred: " + ex.Message, TraceEventType.Error)
            End If

            Return False

        Finally
            ' Runs on every exit path, including the early Return statements above.
            If Not instrumentObject Is Nothing AndAlso instrumentObject.IsSessionOpen Then
                instrumentObject.CloseSession()
            End If
        End Try
        Return True
    End Function


#End Region

End Class
