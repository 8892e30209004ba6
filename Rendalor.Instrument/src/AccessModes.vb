''' <summary>
''' Lock and configuration modes for a resource session, each member a distinct value.
''' </summary>
Public Enum AccessModes
    NoLock = 0
    SharedLock = 2
    LoadConfig = 4
End Enum
