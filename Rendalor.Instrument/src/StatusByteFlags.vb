''' <summary>
''' Flag bits of an instrument status byte; members can be combined with Or.
''' </summary>
<Flags()> _
Public Enum StatusByteFlags As Short
    MessageAvailable = &H10
    EventStatusRegister = &H20
    RequestingService = &H40
End Enum
