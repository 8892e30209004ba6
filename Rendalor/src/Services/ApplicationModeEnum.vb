' Serializable data contract listing the five modes the application can run in.
Imports System.Runtime.Serialization

Namespace Services
<DataContract()>
Public Enum ApplicationModeEnum
    <EnumMember()>
    Normal
    <EnumMember()>
    Troubleshooting
    <EnumMember()>
    Simulation
    <EnumMember()>
    Engineering
    <EnumMember()>
    Service
End Enum
End Namespace
