' Serializable data contract for the two modes GetTestingMode returns.
Imports System.Runtime.Serialization

Namespace Services
<DataContract()>
Public Enum ProductionTestModeEnum
    <EnumMember()>
    TestProduction
    <EnumMember()>
    TestReturn
End Enum
End Namespace
