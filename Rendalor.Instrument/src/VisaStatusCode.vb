''' <summary>
''' Status codes from VISA operations; error codes are negative Integers, success codes zero or
''' positive.
''' </summary>
Public Enum VisaStatusCode
    ErrorNonsupportedAttribute = &HBFFF001D
    ErrorNonsupportedAttributeState = &HBFFF001E
    ErrorSystemError = &HBFFF0000
    ErrorTimeout = &HBFFF0015
    Success = 0
    SuccessTerminationCharacterRead = &H3FFF0005
    SuccessMaxCountRead = &H3FFF0006
End Enum
