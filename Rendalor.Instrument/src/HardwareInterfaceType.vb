''' <summary>
''' Hardware bus kinds an instrument can be reached over, stored as Short codes.
''' </summary>
Public Enum HardwareInterfaceType As Short
    Gpib = 1
    Serial = 4
    Tcpip = 6
    Usb = 7
End Enum
