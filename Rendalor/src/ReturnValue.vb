''' <summary>
''' Return codes of a test method (the test libraries' GenericTestClass.ReturnCode). InvokeTest adds
''' -2 for a missing method and -3 when the adapter failed.
''' </summary>
Public Enum ReturnValue As Integer
    PASSED = -1
    FAILED = 0
    ABORTED = -2
    ADAPTER_FAILED = -3
End Enum
