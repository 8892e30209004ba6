''' <summary>
''' Holds one attribute identifier as its raw numeric code.
''' </summary>
Public Enum AttributeType
    SuppresEndEn = &H3FFF0036
End Enum
