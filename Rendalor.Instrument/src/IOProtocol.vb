''' <summary>
''' I/O protocol setting for an instrument, stored as Short; only Normal is defined.
''' </summary>
Public Enum IOProtocol As Short
    Normal = 1
End Enum
